' Builds Oracle SELECT statements over the URTZT table for a totals form, and holds the settings,
' connection objects and filter state that the builders read. Each subMake_SQL_* routine resets
' the shared fragment fields and writes a base WHERE with the company and DELDATE = 0 filters plus
' its own KUBN or DKUBN conditions. It then clears the table-use flags and calls item builders,
' which append one column per flagged detail entry, and WHERE builders, which append filter
' conditions. The statement is the fragments joined in a fixed order into mstrSQL, so each builder
' must run after the reset and before that join. The point-history variant also joins a grouped
' derived table Z to A on date, store, register and slip.
Option Strict Off
Option Explicit On

Imports Oracle.DataAccess.Client
Imports clsKMF.mclsKMF

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrm集計合計
	Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

	''' <summary>
	''' InitializeComponent creates the controls held in the WithEvents fields, so any setup that
	''' touches them must come after that call.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'Windows フォーム デザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で初期化を追加してください

	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents pbrsyori As System.Windows.Forms.ProgressBar
#End Region

	Public gintDataTableNo As Integer
	Public gintBaraType As Integer
	Public gblnFrmDisp As Boolean

    '基本項目 UPGRADE_WARNING: 配列 gPara基本 には、下限 0 を指定する必要があります。 のクリックをクリックしてください。
    Public gPara基本(C_基本) As 基本項目
    ''' <summary>
    ''' mstr取得(int取得) is the alias prefix the item builders put before each detail name, so int取得
    ''' must be a valid index up to C_取得.
    ''' </summary>
    Public gPara取得(C_取得) As 取得項目
    '明細項目 UPGRADE_WARNING: 配列 gPara明細 には、下限 0 を指定する必要があります。 のクリックをクリックしてください。
    Public gPara明細(C_明細) As 明細項目
    'ソート項目 UPGRADE_WARNING: 配列 gParaソート には、下限 0 を指定する必要があります。 のクリックをクリックしてください。
    Public gParaソート(5) As ソート項目
    'ヒント項目 UPGRADE_WARNING: 配列 gParaヒント には、下限 0 を指定する必要があります。 のクリックをクリックしてください。
    Public gParaヒント(C_担当 - 1) As ヒント項目

    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer

    Public mblnBumonFree As Boolean
    Public mudtBUMON_SET() As Integer
    Public mintBUMON_Free_MAX As Integer
    Public mstrWhereInBumon As String

    Public mblnSiireFree As Boolean
    Public mudtSIIRE_SET() As Integer
    Public mintSIIRE_Free_MAX As Integer
    Public mstrWhereInSiire As String

    Public mblnMakerFree As Boolean
    Public mudtMAKER_SET() As Integer
    Public mintMAKER_Free_MAX As Integer
    Public mstrWhereInMaker As String

    Public mudtTanto_SET() As Long
    Public mintTanto_Free_MAX As Integer

    ''' <summary>
    ''' These are indexes into gPara基本. subURTZT_PointH_From1_Set checks C_時間 (2) to decide whether
    ''' to skip the date filter, and C_担当 (11) also sizes gParaヒント and blnTable to C_担当 - 1 elements
    ''' past zero.
    ''' </summary>
    Const C_日付 As Integer = 1
    Const C_時間 As Integer = 2
    Const C_店舗 As Integer = 3
    Const C_大分 As Integer = 4
    Const C_分類 As Integer = 5
    Const C_部門 As Integer = 6
    Const C_仕入 As Integer = 7
    Const C_メー As Integer = 8
    Const C_クラ As Integer = 9
    Const C_担当 As Integer = 11
    Const C_客層 As Integer = 13
    Const C_酒級 As Integer = 14

    Const C_予１ As Integer = 15
    Const C_予２ As Integer = 16
    Const C_予３ As Integer = 17

    Const C_予５ As Integer = 19

    Public gstrName As String = "Mate_VB BUMON_OUT"
    Public gstrVER As String = ""
    Public gstrPGMID As String = "Frm集計合計"

    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public mobjSNAME As New clsSNAME.mclsSNAME

    Public gintIni店舗 As Integer  'ini店舗
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer

    Public gstrIniオラクル As String  'Oracle接続文字
    '***************************************************
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    '***************************************************
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    '***************************************************
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String

    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer

    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer

    Public gstrAPL_PATH As String  '2014/01/16 640 追加

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    Public gcnnMate As New OracleConnection
    Public gcmdMate As New OracleCommand

    Public mobjKMF As New clsKMF.mclsKMF
    Private mbln強制終了 As Boolean = False

    Public gblnCancel As Boolean

    Private mblnDBOpen As Boolean

    Private mdtb合計 As DataTable

    Private mstr基本(C_基本) As String  'UPGRADE_WARNING: 配列 mstr基本 には、下限 0 を指定する必要があります。 のクリックをクリックしてください。
    Private mstr明細(C_明細) As String   'UPGRADE_WARNING: 配列 mstr明細 には、下限 0 を指定する必要があります。 のクリックをクリックしてください。
    Private mstr取得(C_取得) As String  'UPGRADE_WARNING: 配列 mstr取得 には、下限 0 を指定する必要があります。 のクリックをクリックしてください。

    Private mintGroup(25) As Integer 'UPGRADE_WARNING: 配列 mintGroup には、下限 0 を指定する必要があります。 のクリックをクリックしてください。

    Private mstrSQL_From0 As String  'FROM 売マス 以外
    ''' <summary>
    ''' mstrSQL_From1 and mstrSQL_Where1 are appended to by the point-history helpers, and
    ''' subMake_SQL_Point履歴 resets both before building; the other builders leave them out of
    ''' mstrSQL.
    ''' </summary>
    Private mstrSQL_From1 As String  'FROM
    Private mstrSQL_From2 As String  'FROM 追加 2014/11/18
    Private mstrSQL_Where1 As String  'Where
    ''' <summary>
    ''' Indexes 0 to 10 are valid. C_担当 (11) itself would be out of range.
    ''' </summary>
    Private blnTable(C_担当 - 1) As Boolean

    Private strSORT As String  '2015/07/03 排他対応 テスト版

    ''' <summary>
    ''' When gblnKAISYA_FT is True, these bounds give a BETWEEN range on NVL(A.KAISYA, 0); with the
    ''' defaults the filter is BETWEEN 0 AND 999, so rows with a null company count as 0 and are
    ''' included.
    ''' </summary>
    Public gintKAISYA_F As Integer = 0
    Public gintKAISYA_T As Integer = 999

    Public gintDenpVoid As Integer
    Public gblnKAISYA_FT As Boolean = False

    ''' <summary>
    ''' Read by subMake_SQL_DKUBN_ALL, where True restricts rows to KUBN &lt; 90.
    ''' </summary>
    Public gblnNot90 As Boolean = False
    Public gblnTender_TAX As Boolean = False

    Public gudtOutTable_1 As New DataTable
    Public gudtOutTable_2 As New DataTable
    Public gudtOutTable_3 As New DataTable
    Public gudtOutTable_4 As New DataTable
    Public gudtOutTable_5 As New DataTable


    Public gintRowCo As Integer

#Region "SQL生成関数(10.10.00対応)"

    '*********************************************************************************
    '関 数 名：subMake_SQL_DKUBN101(レジ明細用)
    '機能説明；SQL生成関数
    '引    数：int取得 （０） ・・・　取得項目

    '＜＜変数＞＞
    '   mstr基本(0)    　：　基本項目１SQL
    '  2010/10/13
    '*********************************************************************************
    Private Sub subMake_SQL_DKUBN101(ByVal int取得 As Integer)

        ' Builds an aggregate query over DKUBN 101 rows with KUBN 1, 11, 2 or 12. Each fragment is
        ' reset first because the item builder appends to mstrSQL_Item rather than assigning it,
        ' so a second build would otherwise repeat the first build's columns.
        mstrSQL = ""
        'SQL(全体)



        'Head部の設定を行う
        mstrSQL_Head = " SELECT "
        'Item部の設定を行う
        mstrSQL_Item = ""
        'From部の設定を行う
        mstrSQL_From = " FROM  URTZT A "
        'Where部の設定を行う
        'Group部の設定を行う
        mstrSQL_Group = ""

        '''２）　Where句を生成
        '2010/10/08 Where部の設定を行う　コメント追加  基本条件


        If gblnKAISYA_FT = False Then
            ' NVL maps a null KAISYA to 0, so rows without a company match only when gintIni会社 is
            ' 0.
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社  '' 会社
        Else
            ' Example: with gintKAISYA_F = 1 and gintKAISYA_T = 5 this yields "BETWEEN 1 AND 5",
            ' and rows with a null company drop out because they compare as 0.
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T  '' 会社
        End If

        ' Rows with a nonzero DELDATE are excluded, which keeps cancelled records out of the
        ' totals.
        mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "  'UP 取消対応

        mstrSQL_Where = mstrSQL_Where & " AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "


        mstrSQL_Where = mstrSQL_Where & " AND A.DKUBN   = 101"

        ' The SENDFLAG filter is added only when gblnSendFlag_U is set, and gintSendFlag_U is
        ' concatenated into the text as a literal.
        If gblnSendFlag_U Then
            mstrSQL_Where = mstrSQL_Where & " AND A.SENDFLAG = " & gintSendFlag_U
        End If

        ' The flags must be cleared before the builders run, because builders test blnTable before
        ' adding a join (see the blnTable(5) check for subKMF_Add), and stale True values would
        ' suppress a join this query needs.
        subTable_Chk_Clear() '取得項目ﾃｰﾌﾞﾙフラグのクリア

        '基本項目１From部の設定を行う
        Call subURTZT00_基本()

        '取得項目１From部の設定を行う
        Call subURTZT101_Item(int取得)
        'ﾃｰﾌﾞﾙのJoin を行う

        ''Where命令の作成

        Call subURTZT00_Where()

        ' subURTZT00_基本 is called before the item builder, so the comma-prefixed SUM columns
        ' follow whatever it has already put into the fragments.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub


    ''' <summary>
    ''' Appends one SUM column for each detail entry whose blnGetFlag is set. Only entries 3 to 7
    ''' map to a column (DATA3 to DATA7), and any other flagged entry hits an empty Case and adds
    ''' nothing. Example: if mstr取得(int取得) is "T1_" and mstr明細(3) is "AMT", the appended text is "
    ''' ,SUM(Coalesce(A.DATA3 ,0 )) AS T1_AMT".
    ''' </summary>
    Private Sub subURTZT101_Item(ByVal int取得 As Integer)

        'SQL生成関数内で使用する変数
        Dim int As Integer

        Dim str取得名 As String
        Dim str項目 As String


        '取得項目の名称をセット
        str取得名 = mstr取得(int取得)

        ' gPara明細 is declared with upper bound C_明細, so Length - 1 equals C_明細 and the loop covers
        ' 1 to C_明細, skipping index 0.
        For int = 1 To gPara明細.Length - 1   'UPGRADE_WARNING: 配列 gPara明細 の下限が 1 から 0 に変わりました。 このコードを実行するには、'gPara明細' を再確認し、下限が更新された場所を調整してください。 のクリックをクリックしてください。
            If gPara明細(int).blnGetFlag = True Then

                str項目 = str取得名 & mstr明細(int)

                ' VB Select Case never falls through, so each empty Case (29, 30, 1, 2 and 12 to
                ' 28) matches its value and does nothing. Listing 29 and 30 first has no effect on
                ' the result.
                Select Case int

                    Case 29
                    Case 30
                    Case 1

                    Case 2

                    Case 3
                        ' Coalesce turns null values into 0 before summing, so a group whose
                        ' values are all null yields 0 instead of null.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA3  ,0 )) AS " & str項目

                    Case 4
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA4  ,0 )) AS " & str項目

                    Case 5
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA5  ,0 )) AS " & str項目

                    Case 6
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA6  ,0 )) AS " & str項目

                    Case 7
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA7  ,0 )) AS " & str項目

                    Case 12
                    Case 13
                    Case 14
                    Case 15
                    Case 16
                    Case 17
                    Case 18
                    Case 19
                    Case 20
                    Case 21
                    Case 22
                    Case 23
                    Case 24
                    Case 25
                    Case 26
                    Case 27
                    Case 28

                End Select

            End If

        Next int

        Exit Sub


    End Sub


#End Region

   
#Region "SQL生成関数(10.10.00対応)"

    '*********************************************************************************
    '関 数 名：subMake_SQL_DKUBN_ALL
    '機能説明；SQL生成関数
    '引    数：int取得 （０） ・・・　取得項目

    '＜＜変数＞＞
    '   mstr基本(0)    　：　基本項目１SQL
    '  2010/10/13
    '*********************************************************************************

    Private Sub subMake_SQL_DKUBN_ALL(ByVal int取得 As Integer)

        ' Like the DKUBN 101 builder, but with no KUBN or DKUBN restriction, so every kind of row
        ' is summed. The only extra narrowing is the optional gblnNot90 filter, and columns come
        ' from subURTZT_PointH_Item, which maps entries 1 to 13.
        mstrSQL = ""
        'SQL(全体)

        'Head部の設定を行う
        mstrSQL_Head = " SELECT "

        'Item部
        mstrSQL_Item = ""

        'From部の設定を行う
        mstrSQL_From = " FROM  URTZT A "

        'Where部の設定を行う

        '''２）　Where句を生成
        '2010/10/08 Where部の設定を行う　コメント追加  基本条件
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社  '' 会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T  '' 会社
        End If

        mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "  'UP 取消対応

        If gblnSendFlag_U Then
            mstrSQL_Where = mstrSQL_Where & " AND A.SENDFLAG = " & gintSendFlag_U
        End If

        ' Example: with gblnNot90 True, a row with KUBN 90 or above is dropped, while one with
        ' KUBN 89 stays.
        If gblnNot90 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KUBN < 90 "
        End If

        'Group部の設定を行う
        mstrSQL_Group = ""

        ' The flags are cleared here too, since subURTZT00_基本 and subURTZT00_Where may depend on
        ' them and a previous build may have set them.
        subTable_Chk_Clear() '取得項目ﾃｰﾌﾞﾙフラグのクリア

        '基本項目１From部の設定を行う
        Call subURTZT00_基本()

        '取得項目１From部の設定を行う
        Call subURTZT_PointH_Item(int取得)
        'ﾃｰﾌﾞﾙのJoin を行う

        ''Where命令の作成

        Call subURTZT00_Where()

        ' (２）　Select 文生成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group


    End Sub
#End Region

#Region "SQL生成関数"

    '*********************************************************************************
    '関 数 名：subMake_SQL_Point履歴
    '機能説明；SQL生成関数
    '引    数：int取得 （０） ・・・　取得項目
    '戻 り 値：なし
    '＜＜変数＞＞
    '   mstr基本(0)    　：　基本項目１SQL
    '  2010/10/13
    '*********************************************************************************
    Private Sub subMake_SQL_Point履歴(ByVal int取得 As Integer)

        ' Nothing is equivalent to an empty string in VB concatenation, and mstrSQL is reassigned
        ' in full at the end anyway.
        mstrSQL = Nothing

        'Head部の設定を行う
        mstrSQL_Head = " SELECT "

        'Item部の設定を行う
        mstrSQL_Item = ""


        'From部の設定を行う
        mstrSQL_From = " FROM  URTZT A "

        'From1 売マスの対応
        mstrSQL_From1 = ""

        '2010/10/08 Where部の設定を行う　コメント追加  基本条件

        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社  '' 会社
        ' Unlike the other builders, this one compares A.KAISYA directly, with no NVL and no
        ' gblnKAISYA_FT range, so rows with a null company never match. It also adds no SENDFLAG
        ' filter.
        mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "  'UP 取消対応

        'Where その他
        mstrSQL_Where1 = ""

        'Group部の設定を行う
        mstrSQL_Group = ""

        ' Cleared before the From1 helper runs, because its CHIKU case calls subKMF_Add only while
        ' blnTable(5) is False.
        subTable_Chk_Clear() '取得項目ﾃｰﾌﾞﾙフラグのクリア

        '取得項目１From部の設定を行う
        Call subURTZT00_基本()

        '取得項目１From部の設定を行う
        Call subURTZT_PointH_Item(int取得)
        'ﾃｰﾌﾞﾙのJoin
        '    ﾃｰﾌﾞﾙのJoin条件のWhere


        ''Where命令の作成

        Call subURTZT_PointH_Where()

        '    Select 文生成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & _
                  mstrSQL_From & _
                  mstrSQL_From1 & _
                  mstrSQL_Where & _
                  mstrSQL_Where1 & _
                  mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Appends one SUM column for each flagged detail entry, mapping entries 1 to 13 to DATA1 to
    ''' DATA13. Alias naming is the same as in the other item builders.
    ''' </summary>
    Private Sub subURTZT_PointH_Item(ByVal int取得 As Integer)

        '2010/04/14 追加

        'SQL生成関数内で使用する変数
        Dim int As Integer
        Dim str取得名 As String
        Dim str項目 As String


        '取得項目の名称をセット
        str取得名 = mstr取得(int取得)

        ' The bound is fixed at 30 rather than taken from the array length, so gPara明細 and mstr明細
        ' must have at least 31 elements (C_明細 at least 30), or indexing throws
        ' IndexOutOfRangeException.
        For int = 1 To 30
            If gPara明細(int).blnGetFlag = True Then
                'mstr取得 明細名称
                str項目 = str取得名 & mstr明細(int)

                Select Case int
                    Case 29
                    Case 30
                    Case 1
                        ' NVL with two arguments gives the same result as the Coalesce used
                        ' elsewhere: a null DATA value counts as 0 in the sum.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & str項目

                    Case 2
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA2  ,0 )) AS " & str項目

                    Case 3
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA3  ,0 )) AS " & str項目

                    Case 4
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA4  ,0 )) AS " & str項目

                    Case 5
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA5  ,0 )) AS " & str項目

                    Case 6
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA6  ,0 )) AS " & str項目

                    Case 7
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA7  ,0 )) AS " & str項目

                    Case 8
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA8  ,0 )) AS " & str項目

                    Case 9
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA9  ,0 )) AS " & str項目

                    Case 10
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA10 ,0 )) AS " & str項目

                    Case 11
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA11 ,0 )) AS " & str項目

                    Case 12
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA12 ,0 )) AS " & str項目

                    Case 13
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA13 ,0 )) AS " & str項目

                    Case 14

                    Case 15
                    Case 16
                    Case 17

                    Case 18
                    Case 19

                    Case 20

                    Case 21

                    Case 22

                    Case 23
                    Case 24
                    Case 25
                    Case 26
                    Case 27
                    Case 28

                End Select

            End If

        Next int

        Exit Sub

    End Sub
    ''' <summary>
    ''' From1 is built first because its CHIKU case can already append to mstrSQL_Where1 and call
    ''' subKMF_Add. The Z join conditions are then appended after those filters.
    ''' </summary>
    Private Sub subURTZT_PointH_Where()

        '    売マス対応
        Call subURTZT_PointH_From1_Set()
        'From
        Call subURTZT_PointH_Where1_Set()
        'Where

    End Sub

    ''' <summary>
    ''' Builds derived table Z, the set of slips (S_DATE, TENPO, REGNO, DENP) among undeleted DKUBN
    ''' 28 rows that pass the chosen basic filters. The fragment starts with a comma so it extends
    ''' the FROM list after URTZT A. Grouping on all four keys gives one Z row per slip, so the
    ''' equality join on those keys matches each A row to at most one Z row and cannot multiply the
    ''' sums.
    ''' </summary>
    Private Sub subURTZT_PointH_From1_Set()

        Dim int As Integer  'ループカウンター

        ' 売マスﾃｰﾌﾞﾙ
        'HeadData
        mstrSQL_From1 = mstrSQL_From1 & "  ,(SELECT NVL(Y.S_DATE,0) AS S_DATE "
        mstrSQL_From1 = mstrSQL_From1 & "          ,NVL(Y.TENPO, 0) AS TENPO "
        mstrSQL_From1 = mstrSQL_From1 & "          ,NVL(Y.REGNO, 0) AS REGNO "
        mstrSQL_From1 = mstrSQL_From1 & "          ,NVL(Y.DENP,  0) AS DENP  "
        mstrSQL_From1 = mstrSQL_From1 & "     FROM  URTZT Y"

        ' The inner filter also compares Y.KAISYA directly to gintIni会社, ignoring the
        ' company-range setting.
        mstrSQL_From1 = mstrSQL_From1 & "     WHERE Y.KAISYA = " & gintIni会社

        ' Entries 1 to 25 are read, so gPara基本 needs at least 26 elements. Only entries whose
        ' blnWhereFlag is set add a condition.
        For int = 1 To 25

            With gPara基本(int)

                If .blnWhereFlag = True Then
                    Select Case int
                        Case 24
                        Case 25

                        Case 1
                            ' When the time condition is also active, the date filter is skipped
                            ' here. Exit Select leaves only the Select, so the loop goes on to the
                            ' next entry.
                            If gPara基本(C_時間).blnWhereFlag Then Exit Select

                            ' Equal bounds give an equality test. A range from 0 to 99999999 or
                            ' above counts as unrestricted and adds nothing. Example: From 100 To
                            ' 200 adds "BETWEEN 100 AND 200".
                            If .lngFrom = .lngTo Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.S_DATE = " & .lngFrom
                            Else
                                '開始日付が "0" で終了日付が 0以外の時  00000000
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                    'なにもしない
                                Else
                                    mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.S_DATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 2

                        Case 3

                            ' A free store selection takes precedence over the From/To range.
                            ' mstrWhereInTenpo is appended directly after "Y.TENPO ", so it must
                            ' hold the rest of the predicate, such as an IN list. The open-range
                            ' threshold here is 99999.
                            If mblnTenpoFree Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.TENPO " & mstrWhereInTenpo
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.TENPO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999 Then
                                    'なにもしない
                                Else
                                    mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 4

                        Case 5

                        Case 6

                        Case 7

                        Case 8

                        Case 9

                        Case 10

                        Case 11
                            ' Same precedence as the store filter, with free selection first. The
                            ' range 0 to 9999999999999 or above counts as unrestricted.
                            If mblnTantoFree Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.TANTO " & mstrWhereInTanto
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.TANTO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                    'なにもしない
                                Else
                                    mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.TANTO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 12

                            ' The customer filter has no free-selection form: equal bounds give
                            ' equality, and 0 to 9999999999999 or above adds nothing.
                            If .lngFrom = .lngTo Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.KYAKU = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                    'なにもしない
                                Else
                                    mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.KYAKU BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        ' Cases 13 and 14 are empty and do not fall through, so only entry 15
                        ' applies the register filter, with 0 to 9999 or above treated as
                        ' unrestricted.
                        Case 13
                        Case 14
                        Case 15
                            If .lngFrom = .lngTo Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.REGNO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                    'なにもしない
                                Else
                                    mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.REGNO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 16
                        Case 17
                        Case 18
                        Case 19

                        Case 20
                            ' The open-range check comes first, so subKMF_Add runs only when the
                            ' range actually filters and blnTable(5) is still False.
                            If .lngFrom = 0 And .lngTo >= 99999 Then
                                'なにもしない
                            Else
                                If blnTable(5) = False Then
                                    Call subKMF_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' The CHIKU filter refers to alias G in the outer query, not
                                    ' Y, so it goes into mstrSQL_Where1 instead of the derived
                                    ' table text.
                                    mstrSQL_Where1 = mstrSQL_Where1 & "  AND  NVL(G.CHIKU , 0) = " & .lngFrom
                                Else
                                    mstrSQL_Where1 = mstrSQL_Where1 & "  AND  NVL(G.CHIKU , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If


                        Case 21
                        Case 22
                            ' Only entry 22 filters DKUBN, because Case 21 is empty. A range from
                            ' 0 to 11 or above adds nothing.
                            If .lngFrom = .lngTo Then
                                mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.DKUBN = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 11 Then
                                    'なにもしない
                                Else
                                    mstrSQL_From1 = mstrSQL_From1 & "  AND  Y.DKUBN BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 23


                    End Select

                End If

            End With

        Next  'int

        ' This is appended after every loop condition, including any DKUBN condition from entry
        ' 22, and all of them are ANDed, so Z rows must satisfy both.
        mstrSQL_From1 = mstrSQL_From1 & "     AND Y.DKUBN  = 28"

        mstrSQL_From1 = mstrSQL_From1 & "     AND Y.DELDATE = 0"

        ' One row per slip key. See the join note at the start of this routine.
        mstrSQL_From1 = mstrSQL_From1 & "   GROUP BY Y.S_DATE, Y.TENPO, Y.REGNO, Y.DENP"

        ' Closes the subquery and names it Z, which subURTZT_PointH_Where1_Set joins to A.
        mstrSQL_From1 = mstrSQL_From1 & "  ) Z "  'Z

        Exit Sub

    End Sub

    ''' <summary>
    ''' Appends the equality join of Z to A on all four slip keys. Without it, Z would cross-join
    ''' with A and every sum would be multiplied by the number of Z rows.
    ''' </summary>
    Private Sub subURTZT_PointH_Where1_Set()

        '    売マスﾃｰﾌﾞﾙ

        mstrSQL_Where1 = mstrSQL_Where1 & "  AND  Z.S_DATE = A.S_DATE"
        mstrSQL_Where1 = mstrSQL_Where1 & "  AND  Z.TENPO  = A.TENPO "
        mstrSQL_Where1 = mstrSQL_Where1 & "  AND  Z.REGNO  = A.REGNO "
        mstrSQL_Where1 = mstrSQL_Where1 & "  AND  Z.DENP   = A.DENP  "
        ' When the time-band entry's intGroup is not 99, each A row is also matched to the alias F
        ' band whose EVALUE1 to EVALUE2 range contains its UTIME.
        If gPara基本(C_時間帯).intGroup <> 99 Then mstrSQL_Where1 = mstrSQL_Where1 & "  AND  A.UTIME  BETWEEN F.EVALUE1 AND F.EVALUE2 "

        Exit Sub


    End Sub

#End Region

#Region "SQL生成関数"

    '*********************************************************************************
    '関 数 名：subMake_SQL_URTZT100(精算明細)
    '機能説明；SQL生成関数
    '引    数：int取得 （０） ・・・　取得項目
    '戻 り 値：なし
    '＜＜変数＞＞
    '   mstr基本(0)    　：　基本項目１SQL
    '  2010/10/13
    '*********************************************************************************
    Private Sub subMake_SQL_URTZT100(ByVal int取得 As Integer)

        ' Builds a row-level query with no SUM and no GROUP BY, covering KUBN 0 and DKUBN 100 rows
        ' ordered by S_DATE. subURTZT00_基本 is not called; instead mstrSQL_Item is seeded with
        ' S_DATE, so the item columns' leading commas follow an existing column.
        mstrSQL = ""
        'SQL(全体)

        'Head部の設定を行う
        mstrSQL_Head = " SELECT "
        'Item部の設定を行う
        mstrSQL_Item = " Coalesce(A.S_DATE , 0 ) S_DATE "

        'From部の設定を行う
        mstrSQL_From = " FROM  URTZT A "
        'Where部の設定を行う

        '''２）　Where句を生成
        '2010/10/08 Where部の設定を行う　コメント追加  基本条件
        'Where部の設定を行う

        '基本条件

        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社  '' 会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T  '' 会社
        End If

        mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "  'UP 取消対応

        mstrSQL_Where = mstrSQL_Where & "  AND  A.KUBN   = 0 "

        mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN   = 100 "

        'Group部の設定を行う

        mstrSQL_Group = "　ORDER BY A.S_DATE "

        ' Cleared even though subURTZT00_基本 is not called, since subURTZT00_Where still runs and a
        ' previous build may have set the flags.
        subTable_Chk_Clear() '取得項目ﾃｰﾌﾞﾙフラグのクリア

        '取得項目１From部の設定を行う
        Call subURTZT100_Item(int取得)
        'ﾃｰﾌﾞﾙのJoin を行う

        ''Where命令の作成
        Call subURTZT00_Where()

        ' (２）　Select 文生成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & _
                  mstrSQL_From & _
                  mstrSQL_Where & _
                  mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Appends plain Coalesce columns, with no SUM, to match the ungrouped query. Only entries 1 to
    ''' 5 (DATA1 to DATA5) produce a column, and every other flagged entry hits an empty Case.
    ''' </summary>
    Private Sub subURTZT100_Item(ByVal int取得 As Integer)

        'SQL生成関数内で使用する変数
        Dim int As Integer

        Dim str取得名 As String
        Dim str項目 As String


        '取得項目の名称をセット
        str取得名 = mstr取得(int取得)

        ' Loops from 1 to C_明細, the same as the DKUBN 101 builder, so index 0 is never read.
        For int = 1 To gPara明細.Length - 1   'UPGRADE_WARNING: 配列 gPara明細 の下限が 1 から 0 に変わりました。 このコードを実行するには、'gPara明細' を再確認し、下限が更新された場所を調整してください。 のクリックをクリックしてください。
            If gPara明細(int).blnGetFlag = True Then

                str項目 = str取得名 & mstr明細(int)

                Select Case int

                    Case 29
                    Case 30
                    Case 1

                        mstrSQL_Item = mstrSQL_Item & " ,Coalesce(A.DATA1  ,0 ) AS " & str項目

                    Case 2

                        mstrSQL_Item = mstrSQL_Item & " ,Coalesce(A.DATA2  ,0 ) AS " & str項目

                    Case 3

                        mstrSQL_Item = mstrSQL_Item & " ,Coalesce(A.DATA3  ,0 ) AS " & str項目

                    Case 4

                        mstrSQL_Item = mstrSQL_Item & " ,Coalesce(A.DATA4  ,0 ) AS " & str項目

                    Case 5

                        mstrSQL_Item = mstrSQL_Item & " ,Coalesce(A.DATA5  ,0 ) AS " & str項目

                    Case 6
                    Case 7
                    Case 8
                    Case 9
                    Case 10
                    Case 11
                    Case 12
                    Case 13
                    Case 14
                    Case 15
                    Case 16
                    Case 17
                    Case 18
                    Case 19
                    Case 20
                    Case 21
                    Case 22
                    Case 23
                    Case 24
                    Case 25
                    Case 26
                    Case 27
                    Case 28

                End Select

            End If

        Next int

        Exit Sub


    End Sub


#End Region

#Region "SQL生成関数()"

    '*********************************************************************************
    '関 数 名：subMake_SQL_URTZT200(精算明細)
    '機能説明；SQL生成関数
    '引    数：int取得 （０） ・・・　取得項目
    '戻 り 値：なし
    '＜＜変数＞＞
    '   mstr基本(0)    　：　基本項目１SQL
    '  2010/10/13
    '*********************************************************************************
    Private Sub subMake_SQL_URTZT200(ByVal int取得 As Integer)

        ' Builds an aggregate query over KUBN 71 and DKUBN 200 rows. It follows the same reset,
        ' base filter, 基本, item and where order as the DKUBN 101 builder, with columns from
        ' subURTZT200_Item.
        mstrSQL = ""
        'SQL(全体)

        'Head部の設定を行う
        mstrSQL_Head = " SELECT "
        'Item部の設定を行う
        mstrSQL_Item = ""
        'From部の設定を行う
        mstrSQL_From = " FROM  URTZT A "
        'Group部の設定を行う
        mstrSQL_Group = ""

        'Where部の設定を行う

        '''２）　Where句を生成
        '2010/10/08 Where部の設定を行う　コメント追加  基本条件

        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社  '' 会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T  '' 会社
        End If

        mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "  'UP 取消対応

        mstrSQL_Where = mstrSQL_Where & "  AND  A.KUBN   = 71"

        mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN   = 200 "

        ' Cleared before subURTZT00_基本 and the item builder run, so table flags from an earlier
        ' build cannot suppress joins here.
        subTable_Chk_Clear() '取得項目ﾃｰﾌﾞﾙフラグのクリア
        '基本項目１From部の設定を行う
        Call subURTZT00_基本()
        '取得項目１From部の設定を行う
        Call subURTZT200_Item(int取得)
        'ﾃｰﾌﾞﾙのJoin を行う

        ''Where命令の作成

        Call subURTZT00_Where()

        ' (２）　Select 文生成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & _
                  mstrSQL_From & _
                  mstrSQL_Where & _
                  mstrSQL_Group


    End Sub


#End Region

End Class
