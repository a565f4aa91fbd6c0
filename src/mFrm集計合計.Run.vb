' Builds one Oracle SELECT per selected aggregation source, runs it, and loads the result rows
' into the shared DataTable mdtb合計. subDtb_Item first creates a column for every flagged source
' and item pair, and subDtb_Total turns the columns of sources 41–49 into expressions over the
' other sources' columns. For each source, subMain_Syori picks a builder that fills the shared
' parts mstrSQL_Head, mstrSQL_Item, mstrSQL_From, mstrSQL_Where and mstrSQL_Group, and then
' fncDATA_Get runs the joined mstrSQL. The blnTable flags record which extra tables are already
' joined, so each join is added once per statement. mintGroup, filled by subGROUP_Get, sets the
' GROUP BY order.
Imports Oracle.DataAccess.Client

Partial Public Class mFrm集計合計
    Inherits System.Windows.Forms.Form

    Private Const C_明細 As Integer = 40 '明細項目数
    '---------------------------------------------
    ''' <summary>
    ''' C_予６ is key 20 of 基本.
    ''' </summary>
    Private Const C_予６ As Integer = 20

    '------------------------
    'データテーブルから該当項目を探す配列

    'Group 保存数
    'SQL文用

    Private Sub subDtb_Item()
        '------------------------------------------------------------------------------------
        'DataTable項目作成処理
        '------------------------------------------------------------------------------------
        Dim intLoopTable As Integer  '集計テーブルループカウンタ
        Dim intLoopItem As Integer  '項目ループカウンタ
        Dim strItemName As String  '項目名
        '●項目
        For intLoopTable = 1 To C_取得
            If gPara取得(intLoopTable).blnGetFlag Then
                For intLoopItem = 1 To gPara明細.Length - 1
                    If gPara明細(intLoopItem).blnGetFlag Then
                        Select Case intLoopItem
                            ' Items 23–30 become String columns that default to "", and every
                            ' other item becomes a Long column that defaults to 0. A flagged
                            ' column that a query does not return keeps this default in the loaded
                            ' rows.
                            Case 23 To 30
                                strItemName = mstr取得(intLoopTable) + mstr明細(intLoopItem)
                                mdtb合計.Columns.Add(strItemName, GetType(String))
                                mdtb合計.Columns(strItemName).DefaultValue = ""
                            Case Else
                                strItemName = mstr取得(intLoopTable) + mstr明細(intLoopItem)
                                mdtb合計.Columns.Add(strItemName, GetType(Long))
                                mdtb合計.Columns(strItemName).DefaultValue = 0
                                ' Long columns for sources 41–49 start with an empty Expression.
                                ' subDtb_Total then reads this value and builds the real formula
                                ' on top of it.
                                If intLoopTable > 40 And intLoopTable < 50 Then
                                    mdtb合計.Columns(strItemName).Expression = ""
                                End If
                        End Select
                    End If
                Next intLoopItem
            End If
        Next intLoopTable
    End Sub
    ''' <summary>
    ''' Builds DataColumn expressions for sources 41–49. Each column (source n, item i) adds or
    ''' subtracts column (s, i) of every other source s, with the sign taken from
    ''' gPara取得(s).intTotal&lt;n&gt;: 0 skips s, 1 adds it, and any other value subtracts it. Every
    ''' referenced column must already exist, so this must run after subDtb_Item.
    ''' </summary>
    Private Sub subDtb_Total()
        '------------------------------------------------------------------------------------
        'DataTableに計算式をセット（Integer to String）
        '------------------------------------------------------------------------------------
        Dim intLoopTable As Integer  '集計テーブルループカウンタ
        Dim intLoopItem As Integer   '項目ループカウンタ
        Dim intLoopItem_sum As Integer '合計対象ループカウンタ
        Dim strBase As String        '基本計算式
        Dim strCal As String         '個々計算式
        Dim strItemName As String    '項目名
        '●項目
        For intLoopTable = 41 To 49
            ' Only combined sources that are themselves flagged get a formula. Their column exists
            ' only when subDtb_Item created it for the same flag.
            If gPara取得(intLoopTable).blnGetFlag Then
                For intLoopItem = 1 To gPara明細.Length - 1
                    If gPara明細(intLoopItem).blnGetFlag Then
                        strItemName = mstr取得(intLoopTable) + mstr明細(intLoopItem)
                        ' strBase starts from whatever Expression the column already holds, which
                        ' is empty right after subDtb_Item. A second call would therefore append
                        ' the same terms again.
                        strBase = mdtb合計.Columns(strItemName).Expression
                        For intLoopItem_sum = 1 To C_取得
                            ' Sources 40 through 49 are left out, so one combined column never
                            ' refers to another combined column or to source 40.
                            If intLoopItem_sum < 40 OrElse intLoopItem_sum > 49 Then
                                Select Case intLoopTable
                                    ' Each Case block differs only in which intTotal field it
                                    ' reads. For example, with intTotal41 = 1 on source 5 and
                                    ' intTotal41 = 2 on source 7, the expression becomes
                                    ' "+<col5>-<col7>". Here <colN> is mstr取得(N) + mstr明細(i).
                                    Case 41
                                        If gPara取得(intLoopItem_sum).intTotal41 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal41 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        ' The Expression is reassigned after every term. If a term
                                        ' names a column that does not exist, the assignment fails
                                        ' for that term.
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 42
                                        If gPara取得(intLoopItem_sum).intTotal42 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal42 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 43
                                        If gPara取得(intLoopItem_sum).intTotal43 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal43 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 44
                                        If gPara取得(intLoopItem_sum).intTotal44 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal44 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 45
                                        If gPara取得(intLoopItem_sum).intTotal45 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal45 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 46
                                        If gPara取得(intLoopItem_sum).intTotal46 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal46 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 47
                                        If gPara取得(intLoopItem_sum).intTotal47 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal47 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 48
                                        If gPara取得(intLoopItem_sum).intTotal48 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal48 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                    Case 49
                                        If gPara取得(intLoopItem_sum).intTotal49 = 0 Then
                                            Continue For
                                        End If
                                        strCal = mstr取得(intLoopItem_sum) + mstr明細(intLoopItem)
                                        If gPara取得(intLoopItem_sum).intTotal49 = 1 Then
                                            strBase = strBase + "+" + strCal
                                        Else
                                            strBase = strBase + "-" + strCal
                                        End If
                                        mdtb合計.Columns(strItemName).Expression = strBase
                                End Select
                            End If
                        Next
                    End If
                Next intLoopItem
            End If
        Next intLoopTable
    End Sub
    ''' <summary>
    ''' Builds the statement for source 36, which reads URTZT. The fixed FROM and WHERE parts are
    ''' set here, and the SELECT columns, GROUP BY and the remaining filters come from the helper
    ''' calls that follow. The table flags are cleared before any helper can add a join, so joins
    ''' from the previous statement are not counted as already present.
    ''' </summary>
    Private Sub subMake_SQL_KSUU(int取得 As Integer)
        '---------------------------------------------------------------------------
        '   機能：SQL文（共通部　Part01）作成処理（Select,From,Where句）__稼働数
        '　戻値：なし
        '---------------------------------------------------------------------------
        '初期化
        mstrSQL = ""
        ' Every SQL part is reset here, because the builders share these fields and would
        ' otherwise carry text over from the previous source.
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZT A "

        '会社の指定
        If gblnKAISYA_FT = False Then
            ' gblnKAISYA_FT chooses between a single company (gintIni会社) and the inclusive range
            ' gintKAISYA_F..gintKAISYA_T. A NULL KAISYA is treated as 0.
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If

        '伝票ﾃﾞｰﾀの取得条件
        Select Case gintDenpVoid
            ' gintDenpVoid chooses which slip kinds are counted. 0 takes live KUBN 1 and 2 rows, 1
            ' adds KUBN 93 and 94, 2 takes live KUBN 1 only, and 3 takes live KUBN 1 plus KUBN 93.
            ' Any other value adds no KUBN filter at all.
            Case 0
                mstrSQL_Where = mstrSQL_Where + "  AND ( ( A.DELDATE = 0 AND A.KUBN = 1 ) "
                mstrSQL_Where = mstrSQL_Where + "     OR ( A.DELDATE = 0 AND A.KUBN = 2 ) ) "
            Case 1
                mstrSQL_Where = mstrSQL_Where + "  AND ( ( A.DELDATE = 0 AND A.KUBN = 1 ) "
                mstrSQL_Where = mstrSQL_Where + "     OR ( A.DELDATE = 0 AND A.KUBN = 2 ) "
                ' KUBN 93 and 94 rows are taken without the DELDATE = 0 check that applies to KUBN
                ' 1 and 2.
                mstrSQL_Where = mstrSQL_Where + "     OR ( A.KUBN IN( 93, 94 )) ) "
            Case 2
                mstrSQL_Where = mstrSQL_Where + "  AND ( ( A.DELDATE = 0 AND A.KUBN = 1 ) ) "
            Case 3
                mstrSQL_Where = mstrSQL_Where + "  AND ( ( A.DELDATE = 0 AND A.KUBN = 1 ) "
                mstrSQL_Where = mstrSQL_Where + "   OR   ( A.KUBN = 93 ) ) "
        End Select
        'Group
        mstrSQL_Group = ""
        'Table使用許可
        subTable_Chk_Clear()
        '基本集計項目
        subURTZT00_基本()
        '明細集計項目
        subKSUU_Item(int取得)
        'Where
        subURTZT00_Where()
        'SQL文 作成
        mstrSQL = mstrSQL_Head + mstrSQL_Item + mstrSQL_From + mstrSQL_Where + mstrSQL_Group
    End Sub
    ''' <summary>
    ''' Restricts source 36 to DKUBN = 0 rows and then adds its item columns. This runs after the
    ''' head part is built, because the item text relies on an earlier SELECT column.
    ''' </summary>
    Private Sub subKSUU_Item(int取得 As Integer)
        '---------------------------------------------------------------------------
        '   機能：SQL文（共通部　Part01）作成処理（Select,From,Where句）
        '　戻値：なし
        '---------------------------------------------------------------------------
        'Where
        mstrSQL_Where += "  AND A.DKUBN  = 0 "
        '通常項目
        subKSUU_通常(int取得)
    End Sub
    ''' <summary>
    ''' Adds the SELECT expressions for source 36. Only item 1 produces SQL; every other flagged
    ''' item gets no column in the query.
    ''' </summary>
    Private Sub subKSUU_通常(int取得 As Integer)
        '------------------------------------------------------------------------------------
        'DataTable項目に計算式をセット（Integer to String）
        '------------------------------------------------------------------------------------
        Dim intLoopItem As Integer  '項目ループカウンタ
        Dim strItemName As String   '項目名
        Dim strItem As String       '項目文字
        ' The source label is the prefix of every alias, so the aliases match the DataTable column
        ' names built in subDtb_Item.
        strItem = mstr取得(int取得)
        '●項目
        For intLoopItem = 1 To gPara明細.Length - 1
            If gPara明細(intLoopItem).blnGetFlag Then
                '項目名（基本文字＋機能文字）
                strItemName = strItem + mstr明細(intLoopItem)
                Select Case intLoopItem
                    ' Cases with no body deliberately emit nothing. Their DataTable columns stay
                    ' at their default values.
                    Case 29 '行追加した場合の余裕
                    Case 30 '行追加した場合の余裕
                    Case 1 '客数
                        ' gintHenpin_Kyaku sets how KUBN 2 and KUBN 94 rows count. Any value other
                        ' than 0 or 1 emits no column for item 1.
                        Select Case gintHenpin_Kyaku
                            Case 0
                                ' Mode 0 example, with DATA1 sums of KUBN1 = 10, KUBN2 = 3, KUBN93
                                ' = 1 and KUBN94 = 2. The result is 10 + 3 − 1×2 − 2×2 = 7.
                                mstrSQL_Item += " ,     + NVL(SUM(DECODE(A.KUBN,1,(NVL(A.DATA1,0)),0)),0)      "
                                mstrSQL_Item += "       + NVL(SUM(DECODE(A.KUBN,2,(NVL(A.DATA1,0)),0)),0)      "
                                mstrSQL_Item += "       - NVL(SUM(DECODE(A.KUBN,93,(NVL(A.DATA1,0)) * 2,0)),0) "
                                mstrSQL_Item += "       - NVL(SUM(DECODE(A.KUBN,94,(NVL(A.DATA1,0)) * 2,0)),0) "
                                ' Every item fragment begins with a comma, so at least one
                                ' grouping column must already be in the head part for the SELECT
                                ' to be valid.
                                mstrSQL_Item += "  AS " + strItemName
                            Case 1
                                ' Mode 1 on the same sums gives 10 − 3 − 2 − (2×−2) = 9. KUBN 2
                                ' becomes negative, and KUBN 94 ends up added twice.
                                mstrSQL_Item += " ,     + NVL(SUM(DECODE(A.KUBN, 1,(NVL(A.DATA1,0)),0)),0)      "
                                mstrSQL_Item += "       + NVL(SUM(DECODE(A.KUBN, 2,(NVL(A.DATA1,0)) * -1,0)),0) "
                                mstrSQL_Item += "       - NVL(SUM(DECODE(A.KUBN,93,(NVL(A.DATA1,0)) *  2,0)),0) "
                                mstrSQL_Item += "       - NVL(SUM(DECODE(A.KUBN,94,(NVL(A.DATA1,0)) * -2,0)),0) "
                                mstrSQL_Item += "  AS " + strItemName
                        End Select
                    Case 2 '売上点数
                    Case 3 '買上客数（売上=0も含む）
                    Case 4 '買上客数（売上<>0のみ）
                    Case 5 '粗利益額
                    Case 6 '客単価
                    Case 7 '買上（売上）単価
                    Case 8 '相殺課税対象額
                    Case 9 '売上税抜額
                    Case 10 '非課税売上額
                    Case 11 '課税消費計額
                    Case 12 '課税消費額
                    Case 13 '不課税売上額
                    Case 14 '課税消費在庫額
                    Case 15 '課税消費非在庫額
                    Case 16 '総売上額（含む非課税）
                    Case 17 '課税売上額（課税対象額）
                    Case 18 '売上（課税対象）消費税額
                    Case 19 '差引売上額（課税対象額－消費税）
                    Case 20 '課売27％対象額
                    Case 21 '差引売27％売上額（課税対象額－消費税）
                    Case 22 '課売45％対象額
                    Case 23 '差引売45％売上額（課税対象額－消費税）
                    Case 24 '課税売上部門数
                    Case 25 '移動仮伝NO数
                    Case 26 '移動単品数
                    Case 27 '抽出行数　計
                    Case 28 '(総売上)床面積
                End Select
            End If
        Next intLoopItem
    End Sub
    ''' <summary>
    ''' Drives the whole run. It first sets the group order and the DataTable names, then visits
    ''' sources 1..C_取得 in order. For each flagged source it builds that source's SQL and loads the
    ''' rows through fncDATA_Get. The progress bar and the cancel button caption report the current
    ''' source.
    ''' </summary>
    Private Sub subMain_Syori()
        '------------------------------------------------------------------------------------
        'SQL作成しデータ取得
        '------------------------------------------------------------------------------------
        Dim intLoopTable As Integer  '集計テーブルループカウンタ
        'Group 集計
        subGROUP_Get()
        'DattbleName出力
        subDataTable_Name()
        'プログレスバー
        pbrsyori.Maximum = C_取得 '数セット
        '集計項目
        For intLoopTable = 1 To C_取得
            ' Sources 41–49 are skipped here because they have no query; their values come from
            ' the expression columns set in subDtb_Total.
            If intLoopTable <= 40 OrElse intLoopTable >= 50 Then
                pbrsyori.Value = intLoopTable
                ' DoEvents lets the form repaint and handle pending input, such as a cancel click,
                ' between sources. This is also why the bar value is set before it.
                System.Windows.Forms.Application.DoEvents()
                '表示処理
                If gPara取得(intLoopTable).blnGetFlag Then
                    btnCancel.Text = ("中　止 " + Format(intLoopTable, "(#0)"))
                    btnCancel.Refresh()
                    'SQL作成
                    Select Case intLoopTable
                        Case 1, 2 'RUN
                            '通常
                            subMake_SQL_URTZT00(intLoopTable)
                        Case 3 'RUN
                            '通常
                            subMake_SQL_URTZT00(intLoopTable)
                        Case 4 '廃止
                        Case 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 51, 52, 53, 54, 55, 56, 57, 58, 59, 60 'RUN
                            '通常
                            subMake_SQL_URTZT01(intLoopTable)
                        Case 15 'RUN
                            '通常
                            subMake_SQL_URTZT_POINT(intLoopTable)
                        Case 16 'RUN
                            '通常
                            subMake_SQL_URTZT28(intLoopTable)
                        Case 17 'RUN
                            '通常
                            subMake_SQL_顧客数(intLoopTable)
                        Case 18 'RUN
                            '通常
                            subMake_SQL_テンダー(intLoopTable)
                        Case 19 'RUN
                            '通常
                            subMake_SQL_最終Point(intLoopTable)
                        Case 20 'RUN
                            '通常
                            subMake_SQL_Point履歴(intLoopTable)
                        Case 21, 22, 23, 24 'RUN
                            '通常
                            subMake_SQL_SITZT(intLoopTable)
                        ' Sources 25, 28, 33, 39 and 40, and the commented-out source 4, call no
                        ' builder here.
                        Case 25 'RUN
                            '後でSQL_STARTまでに処理
                        Case 26 'run
                            '通常
                            subMake_SQL_URTZT23(intLoopTable)
                        Case 27 'run
                            '通常
                            subMake_SQL_URTZT24(intLoopTable)
                        Case 28 '削除
                        Case 29 'RUN　移動仮伝Ｎｏ
                            '通常
                            subMake_SQL_URTZT60(intLoopTable)
                        Case 30, 31, 32 'RUN　移動単品
                            '通常
                            subMake_SQL_URTZT50(intLoopTable)
                        Case 33 '空き
                        Case 34 'RUN　履歴抽出
                            '通常
                            subMake_SQL_URTZTHT(intLoopTable)
                        Case 35 'RUN　分析
                            '通常
                            subMake_SQL_BUBIKI(intLoopTable)
                        Case 36 '稼働数
                            '通常
                            subMake_SQL_KSUU(intLoopTable)
                        Case 37
                            '通常
                            subMake_SQL_LABEL(intLoopTable)
                        Case 38 'RUN　全ての伝票Ｎｏ
                            '通常
                            subMake_SQL_DKUBN_ALL(intLoopTable)
                        Case 39
                        Case 40
                        Case 62
                            '通常
                            subMake_SQL_URTZT100(intLoopTable)
                        Case 63
                            '特殊
                            subMake_SQL_URTZT200(intLoopTable)
                        Case 64
                            '通常（連動関連の仮伝票を分ける）
                            subMake_SQL_DKUBN101(intLoopTable)
                    End Select
                    '表示単位数分データ作成
                    fncDATA_Get()
                End If
                ' gblnCancel is also set by fncDATA_Get when a query fails, so the first failure
                ' ends the loop after that source.
                If gblnCancel = True Then Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Left-outer-joins the KMF table as G on company and CCD, and sets blnTable(5) so a caller can
    ''' check it before adding the join again.
    ''' </summary>
    Private Sub subKMF_Add()
        '科目マスター情報取得用
        mstrSQL_From += " , KMF G "
        ' Oracle's (+) marks G as the optional side, so A rows with no match still appear and the
        ' G columns come back NULL.
        mstrSQL_Where += "  AND A.KAISYA = G.KAISYA(+) "
        mstrSQL_Where += "  AND A.CCD = G.CCD(+) "
        'Table使用許可
        blnTable(5) = True
    End Sub
    Private Sub subTENPO_ADD()
        'Group 店舗マスター
        mstrSQL_From += " , TENPO I "
        mstrSQL_Where += "  AND  A.KAISYA = I.KAISYA(+) "
        mstrSQL_Where += "  AND  A.TENPO  = I.CD(+) "
        'Table使用許可
        blnTable(7) = True
    End Sub
    ''' <summary>
    ''' Adds an inline view F of SNAME rows with MAIN = 5, with NULLs turned into 0. It adds no
    ''' WHERE predicate linking F to A, so that link is left to the caller. blnTable(4) marks the
    ''' view as present.
    ''' </summary>
    Private Sub subTimeZone_Add()
        mstrSQL_From += " ,( SELECT  NVL(E.SUB   ,0)   AS ESUB , NVL(E.VALUE1  ,0 ) AS EVALUE1 "
        mstrSQL_From += "           ,NVL(E.VALUE2  ,0) AS EVALUE2 "
        mstrSQL_From += "  FROM SNAME E "
        ' The view is always limited to gintIni会社, even when the main query uses a company range.
        mstrSQL_From += " WHERE E.KAISYA = " & gintIni会社 & " AND E.MAIN = 5 ) F "
        'Table使用許可
        blnTable(4) = True
    End Sub
    ''' <summary>
    ''' Marks every optional join as absent. This must run at the start of each statement build so
    ''' that the join helpers add their tables again.
    ''' </summary>
    Private Sub subTable_Chk_Clear()
        '------------------------------------------------------------------------------------
        'Table使用許可チェーションクリア
        '------------------------------------------------------------------------------------
        Dim intCnt As Integer
        ' Only indices 1..C_商品 are cleared; index 0 is not touched.
        For intCnt = 1 To C_商品
            blnTable(intCnt) = False
        Next

    End Sub
    ''' <summary>
    ''' Fills mintGroup so that mintGroup(p) holds the 基本 index placed at GROUP BY position p, and
    ''' raises mintGROUP_Max to the highest position used.
    ''' </summary>
    Private Sub subGROUP_Get()
        '------------------------------------------------------------------------------------
        'GroupByの配列順セット
        '------------------------------------------------------------------------------------
        Dim intLoopGroup As Integer  '基本集計項目ループカウンタ
        '●
        For intLoopGroup = 1 To C_基本
            With gPara基本(intLoopGroup)
                ' An intGroup of 99 means the item is not grouped. If two items share a position,
                ' the item with the higher index overwrites the other. For example, 基本(3).intGroup
                ' = 0 and 基本(1).intGroup = 1 give mintGroup(0) = 3 and mintGroup(1) = 1.
                If .intGroup <> 99 Then
                    'mintGroupにレコード値をセット
                    mintGroup(.intGroup) = intLoopGroup
                    '集計数保存
                    If .intGroup > mintGROUP_Max Then
                        ' mintGROUP_Max is only ever raised here, never reset, so a second call
                        ' can only keep or increase it.
                        mintGROUP_Max = .intGroup
                    End If
                End If
            End With
        Next intLoopGroup
    End Sub
    ''' <summary>
    ''' Runs the current mstrSQL on the shared command and connection and appends the rows to
    ''' mdtb合計. It returns the table's total row count, or −1 after an error.
    ''' </summary>
    Private Function fncDATA_Get() As Integer
        Dim drMate As OracleDataReader = Nothing

        Try
            ' gcmdMate is shared, so this overwrites its previous CommandText and connection each
            ' time.
            With gcmdMate
                .CommandText = mstrSQL
                .Connection = gcnnMate
            End With

            drMate = gcmdMate.ExecuteReader()

            ' Load maps reader columns to DataTable columns by name. With PreserveChanges,
            ' incoming rows merge into existing rows when the table has a matching primary key;
            ' otherwise they are added as new rows.
            mdtb合計.Load(drMate, LoadOption.PreserveChanges)

            ' The count covers every row loaded so far across all sources, not only the rows of
            ' this query.
            fncDATA_Get = mdtb合計.Rows.Count

        Catch ex As Exception
            ' The reader can still be Nothing here if ExecuteReader itself failed.
            If Not drMate Is Nothing Then drMate.Close()
            gobjCommDB.psbログ出力ERR("," & gstrPGMID, mstrSQL, Nothing)
            ' Setting gblnCancel stops the source loop in subMain_Syori, and the logged entry
            ' includes the failing SQL text.
            gblnCancel = True
            gintRowCo = 0
            fncDATA_Get = -1
            Exit Function
        End Try
        ' The success path closes the reader here, because the Try block does not.
        drMate.Close()
        Exit Function
    End Function
    ''' <summary>
    ''' Builds the statement for sources 21–24, which read SITZT. It filters by company and DELDATE
    ''' = 0, and the helper calls add grouping, the per-source KUBN filter, item sums and user
    ''' filters.
    ''' </summary>
    Private Sub subMake_SQL_SITZT(int取得 As Integer)
        '---------------------------------------------------------------------------
        '   機能：SQL文（共通部　Part01）作成処理（Select,From,Where句）
        '　戻値：なし
        '欠品テーブル
        '---------------------------------------------------------------------------
        '初期化
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  SITZT A "

        '会社の指定
        If gblnKAISYA_FT = False Then
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
        Else
            mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
        End If
        '伝票取消
        mstrSQL_Where += " AND A.DELDATE = 0 "

        'Group
        mstrSQL_Group = ""
        ' Clearing the flags before the group part lets cases 24 and 25 add the TENPO join exactly
        ' once for this statement.
        subTable_Chk_Clear()
        '基本集計項目
        subSITZT_基本()
        '明細集計項目
        subSITZT_Item(int取得)
        'Where
        subSITZT_Where()
        'SQL文 作成
        mstrSQL = mstrSQL_Head + mstrSQL_Item + mstrSQL_From + mstrSQL_Where + mstrSQL_Group
    End Sub
    ''' <summary>
    ''' Appends the grouped columns to the SELECT head and the GROUP BY list, following the position
    ''' order in mintGroup.
    ''' </summary>
    Private Sub subSITZT_基本()
        '------------------------------------------------------------------------------------
        'SITZT用 GroupBy文
        '------------------------------------------------------------------------------------
        Dim intLoopGroupKey As Integer  'GroupBy配列添字
        Dim intLoopGroup As Integer     'Groupコード番号
        'GroupBy順番
        For intLoopGroupKey = 0 To mintGROUP_Max
            intLoopGroup = mintGroup(intLoopGroupKey)
            'GroupBy区切
            If intLoopGroupKey = 0 Then
                ' From position 1 onward a comma is added only for codes that emit a column, so
                ' codes with empty cases leave no extra comma.
                mstrSQL_Group += " GROUP BY  "
            Else
                Select Case intLoopGroup
                    ' Example: mintGroup(0) = 3 and mintGroup(1) = 1 give a head ending in TENPO
                    ' AS <name3>, S_DATE AS <name1> and the clause GROUP BY A.TENPO , A.S_DATE.
                    Case 1, 3, 5, 7, 11, 16, 24, 25
                        'GroupBy区切り
                        mstrSQL_Head += " , "
                        mstrSQL_Group += " , "
                End Select
            End If
            'GroupBy内容
            Select Case intLoopGroup
                Case 1 '日付
                    mstrSQL_Head += " NVL(A.S_DATE,  0 ) AS  " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " A.S_DATE "
                Case 2 '理由　
                Case 3 '店舗　
                    mstrSQL_Head += " NVL(A.TENPO,  0 ) AS " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " A.TENPO "
                Case 4 'レジ
                Case 5 '会社
                    mstrSQL_Head += " NVL(A.KAISYA, 0 ) AS " + mstr基本(intLoopGroup)
                    ' The company column is grouped on the same NVL expression it selects. The
                    ' other cases group on the raw column, which Oracle still accepts because the
                    ' selected NVL is built from that column.
                    mstrSQL_Group += " NVL(A.KAISYA, 0 ) "
                Case 6 '台帳（伝票)
                Case 7 '仕入先　コード
                    mstrSQL_Head += " NVL(A.SIIRE,  0 ) AS " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " A.SIIRE "
                Case 8 '伝票Ｎｏ（仮伝開始)
                Case 9 '　　　　　（仮伝終了)
                Case 10 '　　　　　（確伝)
                Case 11 '担当者
                    mstrSQL_Head += " NVL(A.TANTO,  0 )  " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " A.TANTO "
                Case 12 '行番号
                Case 13  'O:AG番号
                Case 14 'T:商品コード
                Case 15 'B:分類コード
                Case 16 '伝票名　　
                    mstrSQL_Head += " NVL(A.DENP,   0 ) AS " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " A.DENP "
                Case 17 'P:日計集計項目指定　
                Case 18 '集計項目名選択
                Case 19 '分析集計項目　    　
                Case 20
                Case 21
                Case 22
                Case 23
                Case 24  '大店舗コード
                    mstrSQL_Head += " NVL(I.GRUP,  0 ) AS " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " NVL(I.GRUP,0) "
                    ' I.GRUP and I.GYOUTAICD need the TENPO join, which is added only when
                    ' blnTable(7) shows it is not yet present.
                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
                Case 25 '事業部コード
                    mstrSQL_Head += " NVL(I.GYOUTAICD,  0 ) AS " + mstr基本(intLoopGroup)
                    mstrSQL_Group += " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
            End Select
        Next intLoopGroupKey
    End Sub
    ''' <summary>
    ''' Restricts SITZT rows to the slip kinds for this source and then adds the item sums. Any
    ''' int取得 outside 21–24 gets no KUBN filter.
    ''' </summary>
    Private Sub subSITZT_Item(int取得 As Integer)
        '---------------------------------------------------------------------------
        '   機能：SQL文（共通部　Part01）作成処理（Select,From,Where句）
        '　戻値：なし
        '---------------------------------------------------------------------------
        'Where         
        Select Case int取得
            ' 21 takes KUBN 1 and 11, 22 takes 2 and 12, 23 takes 3, and 24 takes 4.
            Case 21
                mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN IN ( 1 , 11 ) "
            Case 22
                mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN IN ( 2 , 12 )"
            Case 23
                mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN  = 3 "
            Case 24
                mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN  = 4 "
        End Select
        '通常項目
        subItemSITZT_通常(int取得)
    End Sub
    ''' <summary>
    ''' Maps each flagged item number to a SUM over one SITZT column, with NULL counted as 0. Items
    ''' that have no mapping add no column, so their DataTable columns keep their defaults.
    ''' </summary>
    Private Sub subItemSITZT_通常(int取得 As Integer)
        '------------------------------------------------------------------------------------
        'DataTable項目に計算式をセット（Integer to String）
        '------------------------------------------------------------------------------------
        Dim intLoopItem As Integer  '項目ループカウンタ
        Dim strItemName As String   '項目名
        Dim strItem As String       '項目文字
        strItem = mstr取得(int取得)
        '●項目
        For intLoopItem = 1 To gPara明細.Length - 1
            If gPara明細(intLoopItem).blnGetFlag Then
                '項目名（基本文字＋機能文字）
                strItemName = strItem + mstr明細(intLoopItem)
                Select Case intLoopItem
                    Case 29 '行追加した場合の余裕
                    Case 30 '行追加した場合の余裕
                    Case 1 '客数
                    Case 2 '売上点数
                        ' Each fragment begins with a comma, so the group part must already have
                        ' put at least one column into the head.
                        mstrSQL_Item += " ,SUM(NVL(A.TKOSU  ,0 )) AS " + strItemName
                    Case 3 '買上客数（売上=0も含む）
                        mstrSQL_Item += " ,SUM(NVL(A.TDKEI  ,0 )) AS " + strItemName
                    Case 4 '買上客数（売上<>0のみ）
                        mstrSQL_Item += " ,SUM(NVL(A.TDKEIS  ,0 )) AS " + strItemName
                    Case 5 '粗利益額
                    Case 6 '客単価
                    Case 7 '買上（売上）単価
                    Case 8 '相殺課税対象額
                        mstrSQL_Item += " ,SUM(NVL(A.SZEI_TAISYO_D ,0 )) AS " + strItemName
                    Case 9 '売上税抜額
                        mstrSQL_Item += " ,SUM(NVL(A.UZEI_TAISYO_D ,0 )) AS " + strItemName
                    Case 10 '非課税売上額
                        mstrSQL_Item += " ,SUM(NVL(A.HZEI_TAISYO_D ,0 )) AS " + strItemName
                    Case 11 '課税消費計額
                        mstrSQL_Item += " ,SUM(NVL(A.TAXKIN ,0 )) AS " + strItemName
                    Case 12 '課税消費額
                    Case 13 '不課税売上額
                        mstrSQL_Item += " ,SUM(NVL(A.TDKEIN ,0 )) AS " + strItemName
                    Case 14 '課税消費在庫額
                        mstrSQL_Item += " ,SUM(NVL(A.NEBIKI ,0 )) AS " + strItemName
                    Case 15 '課税消費非在庫額
                        mstrSQL_Item += " ,SUM(NVL(A.SORYO ,0 )) AS " + strItemName
                    Case 16 '総売上額（含む非課税）
                    Case 17 '課税売上額（課税対象額）
                    Case 18 '売上（課税対象）消費税額
                    Case 19 '差引売上額（課税対象額－消費税）
                    Case 20 '課売27％対象額
                    Case 21 '差引売27％売上額（課税対象額－消費税）
                    Case 22 '課売45％対象額
                    Case 23 '差引売45％売上額（課税対象額－消費税）
                    Case 24 '課税売上部門数
                    Case 25 '移動仮伝NO数
                    Case 26 '移動単品数
                    Case 27 '抽出行数　計
                    Case 28 '(総売上)床面積
                End Select
            End If
        Next intLoopItem
    End Sub
    ''' <summary>
    ''' Adds the user's filters for the 基本 items 1–25 that have blnWhereFlag set. Each filter is
    ''' either equality (From = To), an inclusive BETWEEN, or nothing when the range covers every
    ''' value.
    ''' </summary>
    Private Sub subSITZT_Where()
        '欠品Where
        Dim intLoopWhere As Integer
        For intLoopWhere = 1 To 25
            With gPara基本(intLoopWhere)
                If .blnWhereFlag Then
                    Select Case intLoopWhere
                        Case 1 '処理日付
                            ' Equal bounds give an exact match. A range such as 20 to 10 goes into
                            ' BETWEEN as is and matches no rows.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where + "  AND  A.S_DATE = " & .lngFrom
                                Continue For
                            Else
                                ' A date range from 0 to 99999999 or above counts as "all dates",
                                ' so no condition is added.
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                    Continue For
                                Else
                                    mstrSQL_Where = mstrSQL_Where + "  AND  A.S_DATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 2 '理由
                        Case 3 '店舗
                            ' When mblnTenpoFree is set, the prebuilt text mstrWhereInTenpo is
                            ' appended right after "A.TENPO ". That text must therefore start with
                            ' a comparison, and the range bounds are ignored.
                            If mblnTenpoFree = True Then
                                mstrSQL_Where += "  AND  A.TENPO " & mstrWhereInTenpo
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where + "  AND  A.TENPO = " & .lngFrom
                                Else
                                    ' The store range 0 to 9999 or above is treated as
                                    ' unrestricted and adds nothing.
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where + "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 4 'レジ
                        Case 5 '会社
                        Case 6 '登録日
                        Case 7 '仕入先
                            If mblnSiireFree = True Then
                                mstrSQL_Where += "  AND  A.SIIRE " & mstrWhereInSiire
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where + "  AND  A.SIIRE = " & .lngFrom
                                Else
                                    ' Suppliers use the same pattern as stores, but the upper
                                    ' bound that counts as "all" is 999999.
                                    If .lngFrom = 0 And .lngTo >= 999999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where + "  AND  A.SIIRE BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 8
                        Case 9
                        Case 10
                        Case 11 '担当者
                            ' Staff codes follow the same order of checks: the free-list text
                            ' first, then equality, then the full range 0 to 9999999999999 or
                            ' above, which adds nothing, and finally BETWEEN.
                            If mblnTantoFree = True Then
                                mstrSQL_Where += "  AND  A.TANTO " & mstrWhereInTanto
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where + "  AND  A.TANTO = " & .lngFrom
                                Continue For
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                    Continue For
                                Else
                                    mstrSQL_Where = mstrSQL_Where + "  AND  A.TANTO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 12
                        Case 13
                        Case 14
                        Case 15
                        Case 16 '伝票No
                        Case 17
                        Case 18
                        Case 19
                        Case 20
                        Case 21
                        Case 22
                        Case 23
                        Case 24 '大店舗コード
                            If .lngFrom = 0 And .lngTo >= 999 Then
                                Continue For
                            Else
                                ' This check also covers the case where subSITZT_基本 already added
                                ' the TENPO join for grouping.
                                If blnTable(7) = False Then
                                    subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where + "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where + "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 25 '事業部コード
                            If .lngFrom = 0 And .lngTo >= 999 Then
                                Continue For
                            Else
                                If blnTable(7) = False Then
                                    subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where + "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where + "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                    End Select
                End If
            End With
        Next intLoopWhere
    End Sub
End Class
