' Builds aggregate SQL SELECT statements over table URTZT (alias A) for the totals form, one
' builder per kind of data. Each builder fills the shared string fragments mstrSQL_Head,
' mstrSQL_Item, mstrSQL_From, mstrSQL_Where and mstrSQL_Group, then joins them into mstrSQL. The
' call order matters: filters are set first, then subTable_Chk_Clear, then a 基本 routine that adds
' group columns, then an _Item routine that adds summed columns, then a Where routine. Every _Item
' routine walks the detail flags in gPara明細 and names each column by joining mstr取得(int取得) with
' mstr明細(i).
Option Strict Off
Option Explicit On

Imports clsCommDB
Imports clsKMF
Imports clsSNAME

Partial Public Class mFrm集計合計
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one SUM column for each flagged detail index 1 to 11, summing A.DATA1 to A.DATA11 in
    ''' step with the index. Coalesce turns NULL into 0, so groups whose values are all NULL give 0.
    ''' Indexes 12 to 30 add nothing even when flagged.
    ''' </summary>
    Private Sub subURTZT200_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        ' Prefix shared by every column alias in this pass; an alias is this prefix followed by
        ' the detail name from mstr明細(i).
        strTable = mstr取得(int取得)

        ' Index 0 of gPara明細 is never read. The upper bound comes from gPara明細, so mstr明細 must
        ' have at least as many entries.
        For i = 1 To gPara明細.Length - 1

            If gPara明細(i).blnGetFlag Then

                ' Built only for flagged rows, so unflagged details leave no column in the SELECT.
                strFLD = strTable & mstr明細(i)

                Select Case i

                    Case 1      '本社繰入
                        ' Each fragment starts with a comma, so it relies on the head already
                        ' ending in a column. The alias keeps the query's columns in line with the
                        ' detail list.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA1  ,0 )) AS " & strFLD

                    Case 2      '地区繰入
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA2  ,0 )) AS " & strFLD

                    Case 3      '売上部門費
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA3  ,0 )) AS " & strFLD

                    Case 4      '専管店売上
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA4  ,0 )) AS " & strFLD

                    Case 5      '他科売上
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA5  ,0 )) AS " & strFLD

                    Case 6      '地区間移動品計  /B
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA6  ,0 )) AS " & strFLD

                    Case 7      '配還置・他科・除外品  /C
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA7  ,0 )) AS " & strFLD

                    Case 8      '在庫入庫（−）
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA8  ,0 )) AS " & strFLD

                    Case 9      '在庫出庫（＋）
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA9  ,0 )) AS " & strFLD

                    Case 10     '棚卸調整売上計        /F
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA10 ,0 )) AS " & strFLD

                    Case 11     '年間売上計            /G
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(Coalesce(A.DATA11 ,0 )) AS " & strFLD

                    ' From here down the cases are empty, so flagging these details produces no
                    ' column.
                    Case 12     'ＡＤ正＿決　推定在庫残

                    Case 13     'ＡＤ負＿決　商品原価消費額

                    Case 14     'ＡＤ正＿決　商品原價振替額

                    Case 15     'ＡＤ負＿決　棚卸差額

                    Case 16     'ＡＤ正＿決　商品原價計上額

                    Case 17     'ＡＤ負＿決　売上原價

                    Case 18     '（参）商品ロス額計

                    Case 19     '（参）正＿決ロス額

                    Case 20     '（参）負＿決ロス額

                    Case 21      '（参）売上原価額計

                    Case 22      '国店単価　（A－E)÷B

                    Case 23     '副資材販売部門

                    Case 24     '副資材手数料賄返戻金

                    Case 25     '売上　　　　　（参考）

                    Case 26     '仕入値引　　　（参考）

                    Case 27     '棚卸値引　　　（参考）

                    Case 28     '売上返品＿　　（参考）

                    Case 29     '仕入返品＿　　　　（参考）

                    Case 30     '棚卸返品　　　（参考）
                End Select
            End If
        Next

    End Sub

#Region " 売上取込 URTZT23  SQL文の作成"

    ''' <summary>
    ''' Resets every fragment before building, because the builders share the same module-level
    ''' strings and would otherwise carry text over from the previous query.
    ''' </summary>
    Private Sub subMake_SQL_URTZT23(int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        ' With the range flag off, only the single configured company matches. NVL maps a NULL
        ' company to 0, so such rows match company 0.
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            ' BETWEEN is inclusive: a range of 1 to 3 selects companies 1, 2 and 3.
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        ' Only rows whose DELDATE is 0 are totalled.
        mstrSQL_Where += " AND A.DELDATE = 0 "
        mstrSQL_Where += "  AND  A.KUBN   = 23 "
        mstrSQL_Group = ""

        '   どこのテーブルを、初期処理&フラグをクリアしているか
        subTable_Chk_Clear()

        '   どこのテーブルを使うかチェックしている
        Call subURTZT00_基本()
        ' Must run after the 基本 call, because each item fragment begins with a comma that follows
        ' the columns the 基本 step has already placed.
        Call subURTZT23_Item(int取得)
        Call subURTZT00_Where()

        ' Fragments are joined in fixed SELECT … FROM … WHERE … GROUP BY order; the group fragment
        ' is empty unless the 基本 step filled it.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Only index 5 emits a column. VB Select Case never falls through, so the empty cases 1 to 4
    ''' above it add nothing. For example, flagging details 1 and 5 yields just
    ''' ",SUM(NVL(A.DATA1,0)) AS" plus the prefix and name of detail 5.
    ''' </summary>
    Private Sub subURTZT23_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        strTable = mstr取得(int取得)

        For i = 1 To gPara明細.Length - 1

            If gPara明細(i).blnGetFlag Then

                strFLD = strTable & mstr明細(i)

                ' The listed cases are placeholders; every case except 5 is empty.
                Select Case i
                    Case 1          '売上高（税込）
                    Case 2          '値引額（税込）
                    Case 3          '外税額
                    Case 4          '内税額
                    Case 5          '総売上高（税抜）
                        ' Detail 5 is fed from A.DATA1, not A.DATA5.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & strFLD

                    Case 6          '値引額（税抜）
                    Case 7
                    Case 8          '仕入値引額（参考）
                    Case 9          '売上返品額
                    Case 10         '棚卸値引額（参考）
                    Case 11

                    Case 12     '消費税（５％）
                    Case 13     '内消費税（５％）
                    Case 14     '売上　標準（軽減）  '201904
                    Case 15     '返品　標準（軽減）  '201904
                    Case 16     '値引　標準（軽減）  '201904
                    Case 17     '売上　非課税知は不課税
                    Case 18     '返品　非　　非課税は不課税
                    Case 19     '値引き　　　　非　　
                    Case 20     '内消費税　標準（軽減）'201904
                    Case 21
                    Case 22
                    Case 23
                    Case 24
                    Case 25
                    Case 26
                    Case 27
                    Case 28
                    Case 29
                    Case 30
                End Select
            End If
        Next

    End Sub

#End Region

#Region " 棚入・棚コン取込 URTZT50  SQL文の作成"

    ''' <summary>
    ''' Same layout as the KUBN 23 builder, but for rows with KUBN 50, with an optional narrowing by
    ''' DKUBN.
    ''' </summary>
    Private Sub subMake_SQL_URTZT50(int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        mstrSQL_Where += " AND A.DELDATE = 0 "
        mstrSQL_Where += "  AND  A.KUBN   = 50 "

        ' Narrows by sub-kind: int取得 30 gives DKUBN 51, 31 gives 52 and 32 gives 53. Any other
        ' value adds no DKUBN filter, so every KUBN 50 row is summed.
        Select Case int取得
            Case 30     '月間期末在庫
                mstrSQL_Where += "  AND  A.DKUBN   = 51 "
            Case 31     '有姿店売価残
                mstrSQL_Where += "  AND  A.DKUBN   = 52 "
            Case 32     '棚卸調整
                mstrSQL_Where += "  AND  A.DKUBN   = 53 "
        End Select

        mstrSQL_Group = ""

        '   どこのテーブルを、初期処理&フラグをクリアしているか
        subTable_Chk_Clear()

        '   どこのテーブルを使うかチェックしている
        Call subURTZT00_基本()
        Call subURTZT50_Item(int取得)
        Call subURTZT00_Where()

        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Emits only detail 1 as the sum of A.DATA1. Flags 2 to 30 are accepted but add no column.
    ''' </summary>
    Private Sub subURTZT50_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        strTable = mstr取得(int取得)

        For i = 1 To gPara明細.Length - 1

            If gPara明細(i).blnGetFlag Then

                strFLD = strTable & mstr明細(i)

                Select Case i
                    ' The DKUBN filter chosen in the builder decides which kind of value DATA1
                    ' holds here.
                    Case 1      '月間期末在庫
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & strFLD

                    Case 2
                    Case 3
                    Case 4
                    Case 5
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
                    Case 29
                    Case 30
                End Select
            End If
        Next

    End Sub

#End Region

#Region " 売上・粗利計画 データ取得  SQL文の作成"

    ''' <summary>
    ''' Reads rows where both KUBN and DKUBN are 60, with the same company and DELDATE filters as
    ''' the other URTZT builders.
    ''' </summary>
    Private Sub subMake_SQL_URTZT60(int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        mstrSQL_Where += " AND A.DELDATE = 0 "
        mstrSQL_Where += "  AND  A.KUBN   = 60 "
        ' The sub-kind is fixed here, unlike the KUBN 50 builder, so int取得 only affects the alias
        ' prefix.
        mstrSQL_Where += "  AND  A.DKUBN   = 60 "
        mstrSQL_Group = ""

        '   どこのテーブルを、初期処理&フラグをクリアしているか
        subTable_Chk_Clear()

        '   どこのテーブルを使うかチェックしている
        Call subURTZT00_基本()
        Call subURTZT60_Item(int取得)
        Call subURTZT00_Where()

        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Only detail 1 produces a column, the sum of A.DATA1; all other indexes up to 30 add nothing.
    ''' </summary>
    Private Sub subURTZT60_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        strTable = mstr取得(int取得)

        For i = 1 To gPara明細.Length - 1

            If gPara明細(i).blnGetFlag Then

                strFLD = strTable & mstr明細(i)

                Select Case i
                    Case 1                 '売上計画（標準）
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & strFLD

                    Case 2
                    Case 3
                    Case 4
                    Case 5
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
                    Case 29
                    Case 30
                End Select
            End If
        Next

    End Sub

#End Region

#Region " ＨＴ取込みデータ の為  SQL文の作成"

    ''' <summary>
    ''' Joins URTZT with KMF and filters on company only, with no KUBN or DKUBN condition.
    ''' </summary>
    Private Sub subMake_SQL_URTZTHT(int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        ' Oracle comma join; the join conditions are the (+) predicates added to the WHERE clause
        ' below.
        mstrSQL_From = " FROM  URTZT A , KMF B "

        ' Always uses the single configured company and ignores the range flag gblnKAISYA_FT.
        ' There is no NVL here, so rows with a NULL company never match.
        mstrSQL_Where = " WHERE A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 "

        ' (+) on the B side makes KMF optional: every A row is kept, and B columns are NULL where
        ' KAISYA and CCD find no KMF row.
        mstrSQL_Where += "  AND A.KAISYA = B.KAISYA(+) "
        mstrSQL_Where += "  AND A.CCD    = B.CCD(+) "

        mstrSQL_Group = ""

        '   どこのテーブルを、初期処理&フラグをクリアしているか
        subTable_Chk_Clear()

        '   どこのテーブルを使うかチェックしている
        Call subURTZT00_基本()
        Call subURTZTHT_Item(int取得)
        Call subURTZT00_Where()

        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Mixes sums of URTZT data with values taken from the outer-joined KMF columns. Indexes 31 to
    ''' 34 are reached only when gPara明細 has at least 35 entries, because the loop stops at Length -
    ''' 1.
    ''' </summary>
    Private Sub subURTZTHT_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        strTable = mstr取得(int取得)

        For i = 1 To gPara明細.Length - 1

            If gPara明細(i).blnGetFlag Then

                strFLD = strTable & mstr明細(i)

                ' Cases 3 and 4 are empty, so their flags add nothing; case 5 alone builds the
                ' combined figure.
                Select Case i
                    Case 1          'Ｈ：契約済件数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & strFLD

                    Case 2          'Ｈ：有効件数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA2  ,0 )) AS " & strFLD

                    Case 3          'Ｈ：解除件数
                    Case 4          'Ｈ：一時返品件数
                    Case 5          'Ｈ：営業力(計画用)
                        ' Computes DATA3 minus DATA10 minus DATA11, each summed with NULL as 0.
                        ' For example, sums of 10, 2 and 1 give 7. Only the last term carries the
                        ' alias.
                        mstrSQL_Item = mstrSQL_Item & " ,+SUM(NVL(A.DATA3  ,0 )) "  'H：紹介
                        mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DATA10 ,0 )) "  'H：解除
                        mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DATA11 ,0 )) AS " & strFLD  'H：一時

                    Case 6          'Ｈ：解約率
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA4  ,0 )) AS " & strFLD

                    Case 7          'Ｈ：退会（寿命）月数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA6  ,0 )) AS " & strFLD

                    Case 8          'Ｈ：紹介件数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA7  ,0 )) AS " & strFLD

                    Case 9          'Ｈ：解除件数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA8  ,0 )) AS " & strFLD

                    Case 10         'Ｈ：一時返品件数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA9  ,0 )) AS " & strFLD

                    Case 11         'Ｈ：短縮件数
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA10 ,0 )) AS " & strFLD

                    Case 12
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA11 ,0 )) AS " & strFLD

                    Case 13
                    Case 14
                    Case 15
                    Case 16
                    Case 17
                    Case 18
                    Case 19
                    Case 20
                    Case 21
                        ' KMF values are not summed across the group: MAX returns one value per
                        ' group, 0 or a blank when the join found nothing. Cases 13 to 20 above
                        ' are empty.
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.UDATE,0   )) AS " & strFLD
                    Case 22
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.DMFLG,0   )) AS " & strFLD
                    Case 23
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.NM   ,' ' )) AS " & strFLD
                    Case 24
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.KANA ,' ' )) AS " & strFLD
                    Case 25
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.ZIPCD,' ' )) AS " & strFLD
                    Case 26
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.TEL  ,' ' )) AS " & strFLD
                    Case 27
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.ADDR1,' ' )) AS " & strFLD
                    Case 28
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.ADDR2,' ' )) AS " & strFLD
                    Case 29
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.ADDR3,' ' )) AS " & strFLD
                    Case 30
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.MAIL1,' ' )) AS " & strFLD
                    Case 31
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.SKUBN1, 0 )) AS " & strFLD
                    Case 32
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.SKUBN2, 0 )) AS " & strFLD
                    Case 33
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.SKUBN3, 0 )) AS " & strFLD
                    Case 34
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(B.YUKODATE, 0)) AS " & strFLD
                End Select
            End If
        Next

    End Sub

#End Region


#Region " テンダー・物販ランク   SQL文の作成"

    ''' <summary>
    ''' Reads URTZT rows of four KUBN kinds and DKUBN 1 to 20, using the same company and DELDATE
    ''' filters as the other builders.
    ''' </summary>
    Private Sub subMake_SQL_テンダー(int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        mstrSQL_Where += " AND A.DELDATE = 0 "
        ' Any row whose KUBN is 1, 11, 2 or 12 is included, and the KUBN values are totalled
        ' together unless the 基本 step groups by a kind column.
        mstrSQL_Where += "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
        ' Inclusive range: DKUBN 1 and 20 both qualify.
        mstrSQL_Where += "  AND  A.DKUBN BETWEEN 1 AND 20 "
        mstrSQL_Group = ""

        '   どこのテーブルを、初期処理&フラグをクリアしているか
        subTable_Chk_Clear()

        '   どこのテーブルを使うかチェックしている
        Call subURTZT00_基本()
        Call subURTZTテンダー_Item(int取得)
        Call subURTZT00_Where()

        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Only details 2 and 5 produce columns; every other index adds nothing.
    ''' </summary>
    Private Sub subURTZTテンダー_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        strTable = mstr取得(int取得)

        ' Fixed bound of 25 instead of the array length, so gPara明細 and mstr明細 must both reach
        ' index 25 or this loop fails.
        For i = 1 To 25

            If gPara明細(i).blnGetFlag Then

                strFLD = strTable & mstr明細(i)

                Select Case i

                    Case 2
                        ' Adds 1 for each positive DATA1 and -1 for each negative one; zero and
                        ' NULL fall to the DECODE default 0. Values 500, 300, -200 and 0 give 2 +
                        ' (-1) = 1.
                        mstrSQL_Item = mstrSQL_Item & " ,+ SUM(DECODE(SIGN(A.DATA1), 1, 1,0)) "
                        mstrSQL_Item = mstrSQL_Item & "  + SUM(DECODE(SIGN(A.DATA1),-1,-1,0)) AS " & strFLD
                    Case 5
                        ' Plain total of DATA1 with NULL as 0, next to the signed count built by
                        ' detail 2.
                        mstrSQL_Item = mstrSQL_Item & " ,  SUM(NVL(A.DATA1  ,0 )) AS " & strFLD

                End Select
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Builds the query for rows where KUBN and DKUBN are both 70. It uses the Label routines for
    ''' grouping and filters instead of the URTZT00 ones, and mstrSQL is assigned only at the end.
    ''' </summary>
    Private Sub subMake_SQL_LABEL(int取得 As Integer)

        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        mstrSQL_Where += " AND A.DELDATE = 0 "
        mstrSQL_Where += " AND A.KUBN    = 70 "
        mstrSQL_Where += " AND A.DKUBN   = 70 "
        mstrSQL_Group = ""

        '   どこのテーブルを、初期処理&フラグをクリアしているか
        subTable_Chk_Clear()

        '   どこのテーブルを使うかチェックしている
        Call subLabel_基本()
        ' Runs after subLabel_基本 so that the item commas follow the group columns already in the
        ' head.
        Call subLabel_Item(int取得)
        Call subLabel_Where()

        ' mstrSQL is overwritten here, so no earlier reset is needed in this builder.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Appends each chosen grouping key to both the SELECT head and the GROUP BY fragment, in the
    ''' order given by mintGroup(0) to mintGroup(mintGROUP_Max). Because it uses +=, the caller must
    ''' reset mstrSQL_Head and mstrSQL_Group first.
    ''' </summary>
    Private Sub subLabel_基本()

        Dim i As Integer
        Dim idx As Integer

        ' Entry 0 opens GROUP BY and gets no comma. The SELECT head starts with a column too, so
        ' mintGroup(0) must be a key that emits a column; otherwise the next key would leave a
        ' leading comma.
        For i = 0 To mintGROUP_Max

            idx = mintGroup(i)

            ' For example, mintGroup = {3, 1} gives head " SELECT NVL(A.TENPO,0) AS …,
            ' NVL(A.S_DATE,0) AS …" and group " GROUP BY A.TENPO , A.S_DATE".
            If i = 0 Then
                mstrSQL_Group += " GROUP BY  "
            Else
                ' Commas go only before keys whose case adds a column, so the empty keys (6 to 10,
                ' 14, 17 and 21) leave no stray separator.
                Select Case idx
                    Case 1, 2, 3, 4, 5, 11, 12, 13, 15, 16, 18, 19, 20, 22, 23, 24, 25
                        mstrSQL_Head += " , "
                        mstrSQL_Group += " , "
                End Select
            End If

            ' Each emitting case writes the same column to both fragments, keeping every selected
            ' key in the GROUP BY.
            Select Case idx
                    Case 1      '会計月
                        mstrSQL_Head += " NVL(A.S_DATE,  0 ) AS  " & mstr基本(idx)
                        mstrSQL_Group += " A.S_DATE "

                    Case 2      '時間帯
                        mstrSQL_Head += " NVL(A.UTIME,  0 ) AS  " & mstr基本(idx)
                        mstrSQL_Group += " A.UTIME "

                    Case 3      '店舗コード
                        mstrSQL_Head += " NVL(A.TENPO,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.TENPO "

                    Case 4      '登録№
                        mstrSQL_Head += " NVL(A.REGNO,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.REGNO "

                    Case 5      '会社コード
                        mstrSQL_Head += " NVL(A.KAISYA, 0 ) AS " & mstr基本(idx)
                        ' Groups on the same NVL expression that is selected, so a NULL company
                        ' and company 0 fall into one group.
                        mstrSQL_Group += " NVL(A.KAISYA, 0 ) "

                    Case 6      '地区担当者コード

                    Case 7      '地区店舗コード

                    Case 8      '店舗統合コード

                    Case 9      '担当者コード
                    Case 10     '担当者移動区分
                    Case 11     '担当者コード
                        ' Keys 9 and 10 are empty cases, so only key 11 adds the TANTO column. Its
                        ' alias follows without AS, which SQL accepts.
                        mstrSQL_Head += " NVL(A.TANTO,  0 )  " & mstr基本(idx)
                        mstrSQL_Group += " A.TANTO "

                    Case 12      '営業所コード
                        mstrSQL_Head += " NVL(A.KYAKU,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.KYAKU "
                    Case 13      '課、所コード
                        mstrSQL_Head += " NVL(A.KYKSO,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.KYKSO "

                    Case 14     '専管店区分

                    Case 15     '登録№
                        mstrSQL_Head += " NVL(A.REGNO,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.REGNO "

                    Case 16     '伝票区分
                        mstrSQL_Head += " NVL(A.DENP,   0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.DENP "

                    Case 17     '伝票区分

                    Case 18     '科目コードコード
                        mstrSQL_Head += " NVL(F.ESUB,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " NVL(F.ESUB ,0) "
                        ' Alias F is used above, so its source must be in the query; the call is
                        ' skipped once blnTable(4) is True.
                        If blnTable(4) = False Then
                            Call subTimeZone_Add()
                        End If

                    Case 19     '区分６
                        mstrSQL_Head += " NVL(A.DATA5,   0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.DATA5 "

                    Case 20     '地区コード
                        mstrSQL_Head += " NVL(G.CHIKU, 0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " G.CHIKU "
                        ' Alias G for the district code depends on subKMF_Add, which is guarded by
                        ' blnTable(5) in the same way.
                        If blnTable(5) = False Then
                            subKMF_Add()
                        End If

                    Case 21     '組織コード

                    Case 22     '伝票区分
                        mstrSQL_Head += " NVL(A.DKUBN,   0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.DKUBN "

                    Case 23      '売上取消区分
                        mstrSQL_Head += " NVL(A.DATA3,   0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " A.DATA3 "

                    Case 24      'グループコード
                        mstrSQL_Head += " NVL(I.GRUP,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " NVL(I.GRUP,0) "
                        ' Keys 24 and 25 both read alias I, and the shared flag blnTable(7) guards
                        ' subTENPO_ADD. Whether it then runs once depends on that routine.
                        If blnTable(7) = False Then
                            subTENPO_ADD()
                        End If

                    Case 25     '業態コード
                        mstrSQL_Head += " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(idx)
                        mstrSQL_Group += " NVL(I.GYOUTAICD,0) "
                        If blnTable(7) = False Then
                            subTENPO_ADD()
                        End If

                End Select
        Next

    End Sub

    ''' <summary>
    ''' Only details 1 to 4 produce columns, as sums of A.DATA1 to A.DATA4 with NULL counted as 0.
    ''' </summary>
    Private Sub subLabel_Item(int取得 As Integer)

        Dim i As Integer
        Dim strTable As String
        Dim strFLD As String

        strTable = mstr取得(int取得)

        For i = 1 To gPara明細.Length - 1

            If gPara明細(i).blnGetFlag Then

                strFLD = strTable & mstr明細(i)

                ' The empty cases 30 to 35 come first but add nothing; VB picks the matching case
                ' regardless of order.
                Select Case i
                        '新規会社
                    Case 30
                        '割引券
                    Case 31
                        '紹介手数料
                    Case 32
                        '紹介手数料売上計
                    Case 33
                        '現給
                    Case 34
                        '新店率
                    Case 35
                        '店舗売上

                    Case 1      '当月計画
                        ' += appends to the shared item fragment, which the LABEL builder clears
                        ' before calling this routine.
                        mstrSQL_Item += " ,SUM(NVL(A.DATA1  ,0 )) AS " & strFLD
                    Case 2      '間接計画
                        mstrSQL_Item += " ,SUM(NVL(A.DATA2  ,0 )) AS " & strFLD
                    Case 3      '当月加算
                        mstrSQL_Item += " ,SUM(NVL(A.DATA3  ,0 )) AS " & strFLD
                    Case 4      '加算額
                        mstrSQL_Item += " ,SUM(NVL(A.DATA4  ,0 )) AS " & strFLD
                    ' Detail 5 and every later index fall into empty cases, so their flags have no
                    ' effect on the query.
                    Case 5      '紹介売上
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
                    Case 29
                End Select
            End If
        Next

    End Sub

End Class
