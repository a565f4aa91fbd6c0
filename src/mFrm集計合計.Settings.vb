' Resets the report parameters, builds one aggregating SQL statement over table URTZT from them,
' and defines the keyed DataTable that receives its totals. subPara_new and SubFree_new clear the
' shared global and module state. SubWhereIn_TBSM_Set turns the free-selection code sets into IN
' lists. subMake_SQL_BUBIKI then rebuilds the module fields mstrSQL_Head, mstrSQL_Item,
' mstrSQL_Where and mstrSQL_Group through subBUBIKI_基本, subBUBIKI_Item and subBUBIKI_Where, and
' joins them into mstrSQL. SubWhereIn_TBSM_Set must run before subBUBIKI_Where for the IN filters
' to reflect the current sets, and subDtb_Key names its columns with the same mstr基本 aliases the
' SELECT uses.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports clsSNAME
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports clsKMF

Partial Public Class mFrm集計合計
    Inherits System.Windows.Forms.Form

#Region "【グローバル定数】"
    ''' <summary>
    ''' Upper bound of the gPara取得 reset loop in subPara_new, so entries 1 through 64 are cleared.
    ''' </summary>
    Private Const C_取得 As Integer = 64
#End Region
#Region "【基本】"
#End Region
    ''' <summary>
    ''' Loop bound for clearing gParaヒント and mintGroup in subPara_new.
    ''' </summary>
    Private Const C_商品 As Integer = 10
    ''' <summary>
    ''' Index into gPara基本 of the customer range that sub顧客CCD_TO_CD converts.
    ''' </summary>
    Private Const C_顧客 As Integer = 12
#Region "【ローカル変数】"
#End Region

    ''' <summary>
    ''' Returns every parameter array to its blank state, starting each loop at index 1. intGroup 99
    ''' is the value subBUBIKI_Where reads as "not grouped", and From/To of 0 with the where flag
    ''' off means no filter for that item.
    ''' </summary>
    Public Sub subPara_new() ' パラメータの設定を白紙にする
        Dim i As Integer

        For i = 1 To C_基本
            gPara基本(i).intGroup = 99
            gPara基本(i).blnWhereFlag = False
            gPara基本(i).lngFrom = 0
            gPara基本(i).lngTo = 0
        Next

        ' Bounded by Length - 1, the same range subItemBUBIKI_通常 walks, so every detail column it
        ' could emit is switched off.
        For i = 1 To gPara明細.Length - 1
            gPara明細(i).blnGetFlag = False
        Next

        ' Only blnGetFlag and the nine intTotal fields are reset; any other members of these
        ' entries keep their values.
        For i = 1 To C_取得
            gPara取得(i).blnGetFlag = False
            gPara取得(i).intTotal41 = 0
            gPara取得(i).intTotal42 = 0
            gPara取得(i).intTotal43 = 0
            gPara取得(i).intTotal44 = 0
            gPara取得(i).intTotal45 = 0
            gPara取得(i).intTotal46 = 0
            gPara取得(i).intTotal47 = 0
            gPara取得(i).intTotal48 = 0
            gPara取得(i).intTotal49 = 0
        Next

        ' Five slots match the 1 To 5 loop in subDtb_Key; with every blnSort_Flag False,
        ' subDtb_Key falls back to ordering by the group columns.
        For i = 1 To 5
            gParaソート(i).blnSort_Flag = False       '★チェックボックス
            gParaソート(i).strSort_Name = ""           '★項目名称
            gParaソート(i).intSort_Type = 0           '★昇順・降順
        Next

        For i = 1 To C_商品
            gParaヒント(i).strHinto = ""
        Next

        For i = 1 To C_商品
            mintGroup(i) = 0
        Next
        ' With -1, the loops For 0 To mintGROUP_Max in subBUBIKI_基本 and subDtb_Key run zero times,
        ' so no GROUP BY and no key columns are produced until groups are set again.
        mintGROUP_Max = -1

        ' Clears the table flags and the free-selection sets before resetting the send flags and
        ' the tax flag.
        subTable_Chk_Clear()
        SubFree_new()
        gblnSendFlag_U = False
        gintSendFlag_U = 0
        gblnTender_TAX = False
    End Sub

    ''' <summary>
    ''' Replaces the customer From/To bounds with the codes that mobjKMF returns when looked up by
    ''' those bounds. For example, From 1001 becomes whatever mlngCD the lookup of 1001 yields, or
    ''' stays 1001 when that mlngCD is 0. Nothing happens when the customer filter is off.
    ''' </summary>
    Private Sub sub顧客CCD_TO_CD()
        With gPara基本(C_顧客)
            If .blnWhereFlag = False Then Exit Sub
            Dim lng顧客From As Long = .lngFrom
            Dim lng顧客To As Long = .lngTo
            With mobjKMF
                .mintKaisya = gintIni会社
                ' Clearing before each lookup keeps the result of one lookup from being read as
                ' the result of the next.
                .sub顧客_Clear_All()
                .fncGetByCCD(lng顧客From)
                lng顧客From = .mudtKMF(0).mlngCD
                ' A zero code falls back to the bound as entered, so the filter still has a usable
                ' value.
                If lng顧客From = 0 Then lng顧客From = gPara基本(C_顧客).lngFrom

                .sub顧客_Clear_All()
                .fncGetByCCD(lng顧客To)
                lng顧客To = .mudtKMF(0).mlngCD
                If lng顧客To = 0 Then lng顧客To = gPara基本(C_顧客).lngTo
            End With
            ' The converted values overwrite the stored bounds, so calling this again would feed
            ' the converted codes back into fncGetByCCD.
            .lngFrom = lng顧客From
            .lngTo = lng顧客To
        End With
    End Sub

    ''' <summary>
    ''' Switches off all five free-selection modes. ReDim to -1 leaves zero-length arrays, and with
    ''' each *_Free_MAX at 0 the loops in SubWhereIn_TBSM_Set add no codes.
    ''' </summary>
    Public Sub SubFree_new()
        mblnTenpoFree = False
        ReDim mudtTENPO_SET(-1)
        mintTENPO_Free_MAX = 0

        mblnBumonFree = False
        ReDim mudtBUMON_SET(-1)
        mintBUMON_Free_MAX = 0

        mblnSiireFree = False
        ReDim mudtSIIRE_SET(-1)
        mintSIIRE_Free_MAX = 0

        mblnMakerFree = False
        ReDim mudtMAKER_SET(-1)
        mintMAKER_Free_MAX = 0

        mblnTantoFree = False
        ReDim mudtTanto_SET(-1)
        mintTanto_Free_MAX = 0
    End Sub

    ''' <summary>
    ''' Builds an IN list for each free-selection mode that is on, from the first *_Free_MAX entries
    ''' of its array. The list always starts with 0, so it is never empty SQL. For example, TENPO
    ''' codes 3 and 12 with MAX 2 give " IN ( 0 ,3,12 ) ", which also matches rows whose code is 0.
    ''' Modes that are off keep an empty string.
    ''' </summary>
    Private Sub SubWhereIn_TBSM_Set()
        Dim i As Integer

        mstrWhereInTenpo = ""
        mstrWhereInBumon = ""
        mstrWhereInSiire = ""
        mstrWhereInMaker = ""

        If mblnTenpoFree = True Then
            mstrWhereInTenpo = " IN ( 0 "
            For i = 0 To mintTENPO_Free_MAX - 1
                mstrWhereInTenpo = mstrWhereInTenpo & "," & _
                            Format(mudtTENPO_SET(i), "####0")
            Next i
            mstrWhereInTenpo = mstrWhereInTenpo & " ) "
        End If

        If mblnBumonFree = True Then
            mstrWhereInBumon = " IN ( 0 "
            For i = 0 To mintBUMON_Free_MAX - 1
                mstrWhereInBumon = mstrWhereInBumon & "," & _
                            Format(mudtBUMON_SET(i), "####0")
            Next i
            mstrWhereInBumon = mstrWhereInBumon & " ) "
        End If

        If mblnSiireFree = True Then
            mstrWhereInSiire = " IN ( 0 "
            For i = 0 To mintSIIRE_Free_MAX - 1
                mstrWhereInSiire = mstrWhereInSiire & "," & _
                            Format(mudtSIIRE_SET(i), "######0")
            Next i
            mstrWhereInSiire = mstrWhereInSiire & " ) "
        End If

        If mblnMakerFree = True Then
            mstrWhereInMaker = " IN ( 0 "
            For i = 0 To mintMAKER_Free_MAX - 1
                mstrWhereInMaker = mstrWhereInMaker & "," & _
                            Format(mudtMAKER_SET(i), "########0")
            Next i
            mstrWhereInMaker = mstrWhereInMaker & " ) "
        End If

        If mblnTantoFree = True Then
            mstrWhereInTanto = " IN ( 0 "
            For i = 0 To mintTanto_Free_MAX - 1
                mstrWhereInTanto = mstrWhereInTanto & "," & _
                            Format(mudtTanto_SET(i), "0")
            Next i
            mstrWhereInTanto = mstrWhereInTanto & " ) "
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the whole statement for one 取得 code. The company filter is either a single company
    ''' or the gintKAISYA_F..gintKAISYA_T range, and only rows with DELDATE 0 are read.
    ''' subTable_Chk_Clear runs before the helpers because they consult blnTable before calling the
    ''' *_Add routines. The helpers must run in this order: 基本 starts the SELECT and GROUP BY lists,
    ''' Item appends comma-led aggregate columns and KUBN filters, and Where appends the remaining
    ''' filters.
    ''' </summary>
    Private Sub subMake_SQL_BUBIKI(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "
        mstrSQL_Group = ""

        subTable_Chk_Clear()
        subBUBIKI_基本()
        subBUBIKI_Item(int取得)
        subBUBIKI_Where()

        ' Pieces are joined as Head, Item, From, Where, Group. For example, groups TENPO then
        ' S_DATE with item 6 give "SELECT NVL(A.TENPO,0) AS …, NVL(A.S_DATE,0) AS …
        ' ,SUM(NVL(A.DATA4,0)) AS … FROM URTZT A WHERE … GROUP BY A.TENPO, A.S_DATE".
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Walks mintGroup(0..mintGROUP_Max) in order. For each group item it adds a NVL column aliased
    ''' with mstr基本(item) to the SELECT and the matching expression to GROUP BY. Items with empty
    ''' cases (6–10, 14, 17, 19, 21) add nothing.
    ''' </summary>
    Private Sub subBUBIKI_基本()
        Dim int順番 As Integer
        Dim int基本項目 As Integer

        For int順番 = 0 To mintGROUP_Max
            int基本項目 = mintGroup(int順番)
            ' The first entry opens GROUP BY with no separator. Later entries get a comma in both
            ' lists only when their item is one that emits a column, so empty items leave no stray
            ' commas.
            If int順番 = 0 Then
                mstrSQL_Group = mstrSQL_Group & " GROUP BY  "
            Else
                Select Case int基本項目
                    Case 1, 2, 3, 4, 5, _
                    11, 12, 13, 15, 16, _
                    18, 20, 22, 23, 24, 25
                        mstrSQL_Head = mstrSQL_Head & " , "
                        mstrSQL_Group = mstrSQL_Group & " , "
                End Select

            End If

            Select Case int基本項目
                Case 1
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.S_DATE,  0 ) AS  " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.S_DATE "
                Case 2
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.UTIME,  0 ) AS  " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.UTIME "
                Case 3
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "
                Case 4
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.REGNO,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.REGNO "
                Case 5
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA, 0 ) AS " & mstr基本(int基本項目)
                    ' Company is grouped by the same NVL expression it selects, whereas most other
                    ' cases group by the raw column.
                    mstrSQL_Group = mstrSQL_Group & " NVL(A.KAISYA, 0 ) "
                Case 6
                Case 7
                Case 8
                Case 9
                Case 10
                Case 11
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TANTO,  0 )  " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.TANTO "
                Case 12
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KYAKU,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.KYAKU "
                Case 13
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KYKSO,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.KYKSO "
                Case 14  '支払コード
                Case 15
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.REGNO,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.REGNO "
                Case 16
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.DENP,   0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.DENP "
                Case 17
                Case 18 '単位時間ｸﾞﾙｰﾌﾟ 
                    mstrSQL_Head = mstrSQL_Head & " NVL(F.ESUB,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " NVL(F.ESUB ,0) "
                    ' Shares blnTable(4) with the time-band condition in subBUBIKI_Where, so
                    ' either path may be the one that calls subTimeZone_Add.
                    If blnTable(4) = False Then Call subTimeZone_Add()
                Case 19  '消費税グループ
                Case 20
                    mstrSQL_Head = mstrSQL_Head & " NVL(G.CHIKU, 0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " G.CHIKU "
                    If blnTable(5) = False Then Call subKMF_Add()
                Case 21
                Case 22
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.DKUBN,   0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.DKUBN "
                Case 23
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA3,   0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " A.DATA3 "
                Case 24
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
                    ' Cases 24 and 25, and the matching filters in subBUBIKI_Where, all check
                    ' blnTable(7) before calling subTENPO_ADD.
                    If blnTable(7) = False Then Call subTENPO_ADD()

                Case 25
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int基本項目)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then Call subTENPO_ADD()
                Case Else
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Every statement is limited to DKUBN 80. KUBN is then limited by 取得: 1 gives (1), 2 gives
    ''' (2), and 3 and 35 give (1, 2). Any other value adds no KUBN filter and no aggregate columns,
    ''' leaving only the group columns.
    ''' </summary>
    Private Sub subBUBIKI_Item(ByVal int取得 As Integer)
        mstrSQL_Where = mstrSQL_Where & "  AND A.DKUBN  = 80 "
        Select Case int取得
            Case 1
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 ) "
                Call subItemBUBIKI_通常(int取得)
            Case 2
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 2 ) "
                Call subItemBUBIKI_通常(int取得)
            Case 3
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1, 2 ) "
                Call subItemBUBIKI_通常(int取得)
            Case 35
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1, 2 ) "
                Call subItemBUBIKI_通常(int取得)
        End Select
    End Sub

    ''' <summary>
    ''' For each detail entry whose blnGetFlag is set, appends one aggregate column named mstr取得(取得)
    ''' &amp; mstr明細(entry), so a column name carries both the 取得 and the detail. Every fragment
    ''' begins with a comma because it follows the group columns already in the SELECT. Entries with
    ''' empty cases emit nothing.
    ''' </summary>
    Private Sub subItemBUBIKI_通常(ByVal int取得 As Integer)
        Dim int順番 As Integer
        Dim str As String
        Dim str取得 As String
        str取得 = mstr取得(int取得)

        ' Case 35 is reached only when gPara明細 has at least 36 elements, because the loop stops at
        ' Length - 1.
        For int順番 = 1 To gPara明細.Length - 1
            If gPara明細(int順番).blnGetFlag = True Then
                str = str取得 & mstr明細(int順番)

                Select Case int順番
                    Case 1 ' 売上金額
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & str
                    Case 2 ' フリーカウント
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA2  ,0 )) AS " & str
                    Case 3 ' 客数１
                    Case 4 ' 客数２
                    Case 5 ' 客数Ｓ値
                        ' A single column computed as SUM(DATA3) minus SUM(DATA10) minus
                        ' SUM(DATA11); for example, 50, 4 and 6 give 40.
                        mstrSQL_Item = mstrSQL_Item & " ,+SUM(NVL(A.DATA3  ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DATA10 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DATA11 ,0 )) AS " & str
                    Case 6 ' 売上数量
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA4  ,0 )) AS " & str
                    Case 7 ' セル売値
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA6  ,0 )) AS " & str
                    Case 8 '　荒利額
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA7  ,0 )) AS " & str
                    Case 9 ' 荒利高
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA8  ,0 )) AS " & str
                    Case 10 ' 　　 値引額
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA9  ,0 )) AS " & str
                    Case 11 ' 客数２
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA10 ,0 )) AS " & str
                    Case 12 ' 客数３
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA11 ,0 )) AS " & str
                    Case 13 ' 　　　 違算額
                    Case 14 ' 　値引区分０１
                    Case 15 ' 　値引区分０２
                    Case 16 ' 　値引区分０３
                    Case 17 ' 　値引区分０４
                    Case 18 ' 　値引区分０５
                    Case 19 ' 　値引区分０６
                    Case 20 ' 　値引区分０７
                    Case 21 ' 　値引区分０８
                    Case 22 ' 　値引区分０９
                    Case 23 ' 　値引区分１０
                    Case 24 ' 　値引区分１１
                    Case 25 ' 　値引区分１２
                    Case 26 ' 　現売数量
                    Case 27 ' 　上代額
                    Case 28 ' 　下代額
                    Case 29 ' 　一品値引額
                    Case 30
                    Case 35 ' 合計
                        ' Adds the sums of DATA1 through DATA13 into one column.
                        mstrSQL_Item = mstrSQL_Item & "  ,SUM(NVL(A.DATA1 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA2 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA3 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA4 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA5 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA6 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA7 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA8 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA9 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA10 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA11 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA12 ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & " + SUM(NVL(A.DATA13 ,0 )) AS " & str
                    Case Else
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends filters for gPara基本 items 1–25. For most filtered items, equal From and To give an
    ''' equality test. From 0 with To at or above that item's ceiling gives no filter; the ceilings
    ''' are 99999999, 99999, 9999999999999, 999, 9999 or 11. Any other range gives BETWEEN.
    ''' </summary>
    Private Sub subBUBIKI_Where()
        Dim int項目No As Integer

        For int項目No = 1 To 25
            With gPara基本(int項目No)
                ' The time-band join condition is added whenever the C_時間帯 item is grouped
                ' (intGroup not 99), even if its where flag is off.
                If .intGroup <> 99 And int項目No = C_時間帯 Then
                    mstrSQL_Where = mstrSQL_Where & "  AND  A.UTIME  BETWEEN F.EVALUE1 AND F.EVALUE2 "
                    If blnTable(4) = False Then Call subTimeZone_Add()
                End If
                If .blnWhereFlag = True Then
                    Select Case int項目No
                        Case 1
                            ' When the C_時間 filter is on, the plain date filter is skipped; case 2
                            ' then filters on date and time combined.
                            If gPara基本(C_時間).blnWhereFlag = True Then
                                GoTo Next_Line
                            End If
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                    'ALL
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE BETWEEN " _
                                                        & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 2
                            If gPara基本(C_日付).blnWhereFlag = False Then
                                GoTo Next_Line
                            End If
                            ' Date and time are packed as date * 1000000 + time, on both the
                            ' bounds and the columns. For example, date 3 and time 93000 give
                            ' 3093000. Long holds the 14-digit result of an eight-digit date.
                            Dim lng始 As Long = gPara基本(C_日付).lngFrom * 1000000 + .lngFrom
                            Dim lng終 As Long = gPara基本(C_日付).lngTo * 1000000 + .lngTo
                            mstrSQL_Where = mstrSQL_Where & "  AND  (A.S_DATE * 1000000) + A.UTIME  BETWEEN " _
                                                & lng始 & " AND " & lng終
                        Case 3
                            ' A free TENPO selection takes precedence over the From/To range and
                            ' relies on mstrWhereInTenpo from SubWhereIn_TBSM_Set.
                            If mblnTenpoFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & _
                                                mstrWhereInTenpo
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999 Then
                                    'ALL
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " _
                                                    & .lngFrom & " AND " & .lngTo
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
                            ' Same precedence for the person code: the IN list from
                            ' mstrWhereInTanto replaces the range when that free mode is on.
                            If mblnTantoFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO " & _
                                                mstrWhereInTanto
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                    '全て
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " _
                                                        & .lngFrom & " AND " _
                                                        & .lngTo
                                End If
                            End If
                        Case 12
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                    '全て
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU BETWEEN " _
                                                        & .lngFrom & " AND " _
                                                        & .lngTo
                                End If
                            End If
                        Case 13
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 999 Then
                                    '全て
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO BETWEEN " _
                                                        & .lngFrom & " AND " _
                                                        & .lngTo
                                End If
                            End If
                        Case 14
                        Case 15
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                    '全て
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO BETWEEN " _
                                                        & .lngFrom & " AND " _
                                                        & .lngTo
                                End If
                            End If
                        Case 16
                        Case 17
                        Case 18
                        Case 19
                        Case 20
                            ' Unlike most items, the all-range test comes first, so subKMF_Add is
                            ' called only when a G.CHIKU filter is actually written.
                            If .lngFrom = 0 And .lngTo >= 99999 Then
                            Else
                                If blnTable(5) = False Then Call subKMF_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0) = " _
                                                    & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                                    "  AND  NVL(G.CHIKU , 0 ) BETWEEN " _
                                                    & .lngFrom & " AND " _
                                                    & .lngTo
                                End If
                            End If
                        Case 21
                        Case 22
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN = " & .lngFrom
                            Else
                                ' For DKUBN the ceiling is 11.
                                If .lngFrom = 0 And .lngTo >= 11 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN BETWEEN " _
                                                    & .lngFrom & " AND " _
                                                    & .lngTo
                                End If
                            End If
                        Case 23
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA3 = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA3 BETWEEN " _
                                                    & .lngFrom & " AND " _
                                                    & .lngTo
                                End If
                            End If
                        Case 24
                            ' As with case 20, subTENPO_ADD is requested only when a GRUP filter
                            ' is actually added.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                                '全て
                            Else
                                If blnTable(7) = False Then Call subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " _
                                                    & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                                    "  AND  NVL(I.GRUP, 0 ) BETWEEN " _
                                                    & .lngFrom & " AND " _
                                                    & .lngTo
                                End If
                            End If
                        Case 25
                            ' Same pattern for GYOUTAICD; it shares blnTable(7) with GRUP, so one
                            ' table check covers both.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                                '全て
                            Else
                                If blnTable(7) = False Then Call subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " _
                                                    & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                                    "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " _
                                                    & .lngFrom & " AND " _
                                                    & .lngTo
                                End If
                            End If

                    End Select
                End If
            End With
' Target of the GoTo statements in cases 1 and 2; it jumps over the remaining filter code for that
' item to the next one.
Next_Line:
        Next

    End Sub

    ''' <summary>
    ''' The order of these calls sets the column order of mdtb合計: key columns first, then item
    ''' columns, then total columns.
    ''' </summary>
    Private Sub subDataTable_Name()
        Call subDtb_Key()
        Call subDtb_Item()
        Call subDtb_Total()
    End Sub

    ''' <summary>
    ''' Adds one Long column, default 0, for each group item, named with the same mstr基本 text used
    ''' as the SQL alias, so query columns and table columns share names. Adding the same group item
    ''' twice would throw a DuplicateNameException. strSORT defaults to the group names in group
    ''' order.
    ''' </summary>
    Private Sub subDtb_Key()
        Dim int順 As Integer
        Dim int基本項目 As Integer
        Dim adccKey(mintGROUP_Max) As DataColumn

        strSORT = ""
        For int順 = 0 To mintGROUP_Max
            int基本項目 = mintGroup(int順)
            ' Columns.Add returns the new DataColumn, which is kept so it can become part of the
            ' primary key.
            adccKey(int順) = mdtb合計.Columns.Add(mstr基本(int基本項目), GetType(Long))
            mdtb合計.Columns(mstr基本(int基本項目)).DefaultValue = 0
            If int順 = 0 Then
                strSORT = strSORT & mstr基本(int基本項目)
            Else
                strSORT = strSORT & "," & mstr基本(int基本項目)
            End If
        Next
        ' Where the caller has set sort entries, they replace the default order.
        If Array.Exists(gParaソート, Function(udtソート) udtソート.blnSort_Flag) Then
            strSORT = ""
            For int順 = 1 To 5
                If gParaソート(int順).blnSort_Flag Then
                    strSORT = strSORT & gParaソート(int順).strSort_Name
                    If gParaソート(int順).intSort_Type = 1 Then
                        strSORT = strSORT & " DESC "
                    End If
                    strSORT = strSORT & " ,  "
                End If
            Next
            ' With slots 1 ("A", descending) and 3 ("B") flagged, the loop gives "A DESC  ,  B ,
            ' ", and TrimEnd removes the trailing separator to give "A DESC  ,  B".
            strSORT = strSORT.TrimEnd(" "c, ","c)
        End If
        ' The key spans every group column, so each group combination is one row; adding a second
        ' row with the same combination raises a ConstraintException.
        mdtb合計.PrimaryKey = adccKey
    End Sub
End Class
