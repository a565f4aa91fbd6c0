' Runs one summary aggregation behind a small progress dialog and publishes the sorted result to a
' global output table. On Load it starts the shared common-DB object. It either opens its own
' connection or adopts the caller's, then reads the XML settings into globals and looks up two
' option values. Shown does the work, unless Load flagged a forced exit: it sets up names, calls
' subMain_Syori, sorts mdtb合計 by strSORT and copies it into the slot chosen by gintDataTableNo.
' subLabel_Where turns the range settings in gPara基本 into AND conditions on mstrSQL_Where.
' FormClosed ends common processing, and gblnCancel tells the caller whether the run was cancelled
' or aborted.
Option Explicit On

Imports clsKMF
Imports clsSNAME
Imports clsCommDB
Imports Oracle.DataAccess.Client
Imports Oracle.DataAccess.Types

Partial Public Class mFrm集計合計
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------------- 
    ' subLabel_Where()
    ' 機能      : 基本項目の範囲指定から抽出条件を作成する 
    '
    ' 返り値    : なし 
    '--------------------------------------------------------------------------------------- 
    Private Sub subLabel_Where()
        ' Walks basic items 1 to 25 of gPara基本; only items with a Case below add a range
        ' condition, and the rest are ignored here.
        Dim intCnt As Integer

        ' Each clause is appended and begins with "  AND", so mstrSQL_Where must already hold a
        ' condition an AND can follow and must not be rebuilt twice in one query.
        For intCnt = 1 To 25
            ' The two date-time bounds are only filled and used by item 2.
            Dim lngDateFrom As Long
            Dim lngDateTo As Long

            With gPara基本(intCnt)
                ' Not binds to the comparison, so this reads "group is not 99 and this is the
                ' time-zone item"; the join to F's EVALUE1..EVALUE2 band is added even when no
                ' range is set for the item.
                If Not .intGroup = 99 And intCnt = C_時間帯 Then
                    mstrSQL_Where = mstrSQL_Where & "  AND  A.UTIME  BETWEEN F.EVALUE1 AND F.EVALUE2 "
                    ' subTimeZone_Add is called only while blnTable(4) is off.
                    If Not blnTable(4) Then
                        subTimeZone_Add()
                    End If
                End If

                If .blnWhereFlag Then
                    Select Case intCnt
                        Case 1
                            ' When the time item also has a range, item 2 builds one combined
                            ' date-time condition instead, so the date alone is skipped here.
                            If Not gPara基本(C_時間).blnWhereFlag Then
                                ' Equal bounds give an equality test; 0 to 99999999 or above means
                                ' "all" and adds nothing, and any other pair becomes BETWEEN.
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE = " & .lngFrom
                                ElseIf Not (.lngFrom = 0 And .lngTo >= 99999999) Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 2
                            ' The time range is only applied together with a date range; with no
                            ' date flag, item 2 adds no condition at all.
                            If gPara基本(C_日付).blnWhereFlag Then
                                ' Date and time are packed into one number so the range can span
                                ' days; date 7 with time 93000 gives 7*1000000+93000 = 7093000,
                                ' which works only while UTIME stays below 1000000.
                                lngDateFrom = gPara基本(C_日付).lngFrom * 1000000 + .lngFrom
                                lngDateTo = gPara基本(C_日付).lngTo * 1000000 + .lngTo
                                mstrSQL_Where = mstrSQL_Where & "  AND  (A.S_DATE * 1000000) + A.UTIME  BETWEEN " & lngDateFrom & " AND " & lngDateTo
                            End If

                        Case 3
                            ' In free-selection mode mstrWhereInTenpo is pasted right after
                            ' "A.TENPO ", so it must carry its own operator and list.
                            If mblnTenpoFree Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 99999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 11
                            ' In free-selection mode mstrWhereInTanto is appended directly after
                            ' the column, as with the store list above.
                            If mblnTantoFree Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO " & mstrWhereInTanto
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 12
                            ' Customer uses the same equality / BETWEEN / "all" rule with the
                            ' 13-digit upper bound.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 13
                            ' Customer tier treats 0 to 999 or above as "all".
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 15
                            ' REGNO treats 0 to 9999 or above as "all".
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 19
                            ' DATA5 treats 0 to 99999999 or above as "all".
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA5 = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 99999999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA5 BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 20
                            ' Unlike the earlier items, the "all" test comes first, so the G join
                            ' is only requested when a real filter is needed.
                            If Not (.lngFrom = 0 And .lngTo >= 99999) Then
                                ' subKMF_Add is called only while blnTable(5) is off.
                                If Not blnTable(5) Then
                                    subKMF_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' NVL turns a missing G.CHIKU into 0, so unmatched rows pass
                                    ' only when the range includes 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 22
                            If .lngFrom = .lngTo Then
                                ' DKUBN treats 0 to 11 or above as "all".
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 11) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 23
                            If .lngFrom = .lngTo Then
                                ' DATA3 treats 0 to 9999 or above as "all".
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA3 = " & .lngFrom
                            ElseIf Not (.lngFrom = 0 And .lngTo >= 9999) Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA3 BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 24
                            If Not (.lngFrom = 0 And .lngTo >= 999) Then
                                If Not blnTable(7) Then
                                    subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' As with CHIKU, NVL maps a missing group to 0, so unmatched
                                    ' rows pass only when 0 is in range.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 25
                            ' Same pattern as item 24, filtering on I.GYOUTAICD with 0 to 999 or
                            ' above as "all".
                            If Not (.lngFrom = 0 And .lngTo >= 999) Then
                                If Not blnTable(7) Then
                                    subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                    End Select
                End If
            End With
        Next
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。 
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases designer components only on an explicit dispose, then lets the base form
        ' finish.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。 
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.pbrsyori = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(64, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(140, 32)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "中　止"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 32)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "集計中です。しばらくお待ちください。"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbrsyori
        '
        Me.pbrsyori.Location = New System.Drawing.Point(21, 62)
        Me.pbrsyori.Name = "pbrsyori"
        Me.pbrsyori.Size = New System.Drawing.Size(224, 24)
        Me.pbrsyori.TabIndex = 9
        '
        'mFrm集計合計
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(275, 161)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pbrsyori)
        Me.Name = "mFrm集計合計"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "集計処理"
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Prepares the shared objects and settings; any failure sets mbln強制終了 and returns early, and
    ''' Shown then closes the form without running the aggregation.
    ''' </summary>
    Private Sub mFrm集計_Load ( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
    Handles MyBase.Load
        'バージョン情報取得 
        gstrVER = "Ver " & ProductVersion
        ' The title shows the product version so the running build is visible.
        Text = "合計集計" & "(" & ProductVersion & ")"

        ' The startup folder is handed to the common-DB object before pfc共通開始 runs.
        gstrAPL_PATH = Application.StartupPath      'システムパスとして初期設定のパスを使用する 
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' When common start-up fails, nothing after this point is initialised.
        If gobjCommDB.pfc共通開始(True) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            mbln強制終了 = True
            Return
        End If

        ' If the shared connection is closed, this form opens one and sets mblnDBOpen so
        ' FormClosed closes it later. If the connection is already open, it is reused and left
        ' open for its owner.
        If gcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                mbln強制終了 = True
                Return

            End If
            gcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True

        Else
            gobjCommDB.mcnnMate = gcnnMate
            mblnDBOpen = False
        End If

        ' The KMF and SNAME helpers get the connection only after it is settled above, so they
        ' share the same session as gobjCommDB.
        mobjKMF.mcnnMate = gobjCommDB.mcnnMate
        mobjKMF.mobjcommDB = gobjCommDB

        mobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        mobjSNAME.mobjcommDB = gobjCommDB
        ' The database system date and time become the run's start stamp.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE           '開始年月日 
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time          '開始時刻 

        '初期設定の読み込み 
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Copies every XML setting into globals for the later processing routines.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索

        ' Both values default to 0 and keep that value if the lookup below finds nothing.
        gintDenpVoid = 0
        gintHenpin_Kyaku = 0
        With mobjSNAME
            ' Looks up the other-name record for the configured company with main 999 and sub 317;
            ' VALUE1 and VALUE2 are narrowed into the two globals.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 317

            If .fncその他名_get Then
                gintDenpVoid = .mudtSNAME(0).mdecVALUE1
                gintHenpin_Kyaku = .mudtSNAME(0).mdecVALUE2
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the whole job once the form is visible, then closes the form, so the caller's
    ''' ShowDialog returns only after the output table is set.
    ''' </summary>
    Private Sub mFrm集計_Shown ( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
    Handles Me.Shown

        ' Hiding the form still lets the aggregation below run; only the dialog is suppressed.
        If gblnFrmDisp = False Then
            Me.Visible = False      'frmを表示しない場合はここで非表示にする 
        End If


        If mbln強制終了 Then
            Me.Close()
        Else
            'frmSyuukeiSyoriで設定された個数指定の場所名を置換するTape情報をセットする 
            SubWhereIn_TBSM_Set()
            ' Cleared before processing so that only the cancel button or a forced exit during
            ' this run can set it.
            gblnCancel = False

            ' mdtb合計 is recreated for each run and filled by subMain_Syori.
            mdtb合計 = New DataTable

            '基本、明細の項目名称を設定する 
            subTableName_SET()

            'Mo_KYAKUを顧客名称に変換する 
            sub顧客CCD_TO_CD()


            '外部データの取得,集計処理を行う 
            subMain_Syori()

            ' The row count is published before sorting; the sorted copy has the same number of
            ' rows.
            gintRowCo = mdtb合計.Rows.Count

            Dim dtb出力 As DataTable
            Dim dvw集計 As DataView
            Dim drvw集計 As DataRowView
            ' Clone copies only the schema; importing rows in DefaultView order sorted by strSORT
            ' yields a physically sorted table.
            dtb出力 = mdtb合計.Clone()
            dvw集計 = mdtb合計.DefaultView
            dvw集計.Sort = strSORT
            For Each drvw集計 In dvw集計
                dtb出力.ImportRow(drvw集計.Row)
            Next

            ' gintDataTableNo picks one of five global slots; any other value drops the result.
            Select Case gintDataTableNo
                Case 1
                    gudtOutTable_1 = dtb出力
                Case 2
                    gudtOutTable_2 = dtb出力
                Case 3
                    gudtOutTable_3 = dtb出力
                Case 4
                    gudtOutTable_4 = dtb出力
                Case 5
                    gudtOutTable_5 = dtb出力
            End Select

            ' The source table is released once its rows have been copied.
            mdtb合計.Dispose()
        End If
        ' Closing here fires FormClosed, which finishes common processing.
        Me.Close()
    End Sub

    '--------------------------------------------------------------------------------------- 
    ' mFrm集計_FormClosed( Delegate sub FormClosed()
    ' 機能      : FrmClosinフォーム閉じる前処理ルーチン 
    '
    ' 返り値    : なし 
    '
    ' 機能説明  : ログアウト情報の書き込み、モジュール内のクラスのアンロードを行う。 
    '
    ' 備考  : ログアウト処理をFormClosing、クラスのアンロードをFormClosedイベントに 
    '           分けないとアンロードが中断される。 
    '--------------------------------------------------------------------------------------- 
    Private Sub mFrm集計_FormClosed ( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) _
    Handles Me.FormClosed
        ' After a forced exit the caller sees gblnCancel True and common shutdown is skipped,
        ' since start-up did not complete.
        If mbln強制終了 Then
            gblnCancel = True
            Return
        End If

        ' The connection is closed only if Load opened it; a connection reused from the caller
        ' stays open.
        gobjCommDB.psb共通終了()
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If
    End Sub

    '--------------------------------------------------------------------------------------- 
    ' SubTableName_SET()
    ' 機能      : データ取得表の各項目は数字指定であるので、出力表示名を設定 
    '
    ' 返り値    : なし 
    '--------------------------------------------------------------------------------------- 
    Private Sub subTableName_SET()
        ' Maps each basic item number to its output column name; blank entries mean that item has
        ' no column, and the trailing notes give the source field.
        mstr基本(1) = "GDATE"                '_SDATE
        mstr基本(2) = "GTIME"                '_UTIME          
        mstr基本(3) = "GTENPO"               '_TENPO
        mstr基本(4) = "GREGNO"               '_REGNO          
        mstr基本(5) = "GKAISYA"              '_VOID
        mstr基本(6) = "      "               '_PRINT
        mstr基本(7) = "GSIIRE"               '_SIIRE          
        mstr基本(8) = "      "
        mstr基本(9) = "      "
        mstr基本(C_商品) = "      "            '_SYOCD          
        mstr基本(C_担当) = "GTANTO"               '_TANTO
        mstr基本(C_顧客) = "GKAYKU"               '_KYAKUCD        
        mstr基本(C_客層) = "GKYKSO"               '_KYKSO
        mstr基本(C_酒級) = "      "
        mstr基本(C_予１) = "GREG"         '_SOURYO   
        mstr基本(16) = "GDENP"               '_DENP
        mstr基本(C_予３) = "      "
        mstr基本(C_時間帯) = "GTZONE"               '_TZONE
        mstr基本(C_予５) = "GSASIME"               '_POINT1         
        mstr基本(C_予６) = "GCHIKU"               '_POINT2
        mstr基本(21) = "      "
        mstr基本(22) = "GDKUBN"              '_DKUBN
        mstr基本(23) = "GDATA3"              '_DATA3
        mstr基本(24) = "GTENGRP"
        mstr基本(25) = "GTENGYO"
        mstr基本(26) = "GDATA08"
        mstr基本(27) = "GDATA09"
        mstr基本(28) = "GDATA10"
        mstr基本(29) = "GDATA11"
        mstr基本(30) = "GSETDATE"
        mstr基本(C_基本) = "GDATA02"


        ' Suffixes for the detail amount and customer columns, indexed by detail item number up to
        ' C_明細.
        mstr明細(1) = "_KSUU"
        mstr明細(2) = "_KOSU"
        mstr明細(3) = "_DKEI"
        mstr明細(4) = "_DKEIS"
        mstr明細(5) = "_URKEI"
        mstr明細(6) = "_NEBKM"
        mstr明細(7) = "_NEBKS"
        mstr明細(8) = "_OTAXT"
        mstr明細(9) = "_ITAXT"
        mstr明細(10) = "_HTAXT"
        mstr明細(11) = "_OTAX"
        mstr明細(12) = "_ITAX"
        mstr明細(13) = "_DKEIN"
        mstr明細(14) = "_SNEBK"
        mstr明細(15) = "_SOURYO"
        mstr明細(16) = "_ZPOINT"
        mstr明細(17) = "_APOINT"
        mstr明細(18) = "_TPOINT"
        mstr明細(19) = "_KPOINT"
        mstr明細(20) = "_RPOINT"
        mstr明細(21) = "_UDATE"
        mstr明細(22) = "_KYAKU"
        mstr明細(23) = "_NAME"
        mstr明細(24) = "_KANA"
        mstr明細(25) = "_ZIP"
        mstr明細(26) = "_TEL"
        mstr明細(27) = "_ADDR1"
        mstr明細(28) = "_ADDR2"
        mstr明細(29) = "_ADDR3"
        mstr明細(30) = "_MAIL1"
        mstr明細(31) = "_SKUBN1"
        mstr明細(32) = "_SKUBN2"
        mstr明細(33) = "_SKUBN3"
        mstr明細(34) = "_YUKODATE"
        mstr明細(35) = "_BUBIKI"
        mstr明細(36) = "       "
        mstr明細(37) = "       "
        mstr明細(38) = "       "
        mstr明細(39) = "       "
        mstr明細(C_明細) = "       "

        ' Names of the data sources by number; entries of spaces are unused numbers, and index 61
        ' is never set.
        mstr取得(1) = "URI"
        mstr取得(2) = "URI_H"
        mstr取得(3) = "URI_ALL"
        mstr取得(4) = "     "
        mstr取得(5) = "URI_T1"
        mstr取得(6) = "URI_T2"
        mstr取得(7) = "URI_T3"
        mstr取得(8) = "URI_T4"
        mstr取得(9) = "URI_T5"
        mstr取得(10) = "URI_T6"
        mstr取得(11) = "URI_T7"
        mstr取得(12) = "URI_T8"
        mstr取得(13) = "URI_T9"
        mstr取得(14) = "URI_T10"
        mstr取得(15) = "URI_POINT"
        mstr取得(16) = "URI_P"
        mstr取得(17) = "URI_KYAKU"
        mstr取得(18) = "URI_DKUBN"
        mstr取得(19) = "URI_LP"
        mstr取得(20) = "URI_PH"
        mstr取得(21) = "SIR"
        mstr取得(22) = "SIR_H"
        mstr取得(23) = "SIR_N"
        mstr取得(24) = "SIR_B"
        mstr取得(25) = "     "
        mstr取得(26) = "NYU"
        mstr取得(27) = "HARAI"
        mstr取得(28) = "     "
        mstr取得(29) = "IRKYAKU"
        mstr取得(30) = "KEIHI_51"
        mstr取得(31) = "KEIHI_52"
        mstr取得(32) = "KEIHI_53"
        mstr取得(33) = "     "
        mstr取得(34) = "URI_HT"
        mstr取得(35) = "BUBIKI_ALL"
        mstr取得(36) = "KSUU"
        mstr取得(37) = "LABEL"
        mstr取得(38) = "DKUBN_ALL"
        mstr取得(39) = "     "
        mstr取得(40) = "     "
        mstr取得(41) = "TOT1"
        mstr取得(42) = "TOT2"
        mstr取得(43) = "TOT3"
        mstr取得(44) = "TOT4"
        mstr取得(45) = "TOT5"
        mstr取得(46) = "TOT6"
        mstr取得(47) = "TOT7"
        mstr取得(48) = "TOT8"
        mstr取得(49) = "TOT9"
        mstr取得(50) = "    "
        mstr取得(51) = "URI_T11"
        mstr取得(52) = "URI_T12"
        mstr取得(53) = "URI_T13"
        mstr取得(54) = "URI_T14"
        mstr取得(55) = "URI_T15"
        mstr取得(56) = "URI_T16"
        mstr取得(57) = "URI_T17"
        mstr取得(58) = "URI_T18"
        mstr取得(59) = "URI_T19"
        mstr取得(60) = "URI_T20"
        mstr取得(62) = "URI_T100"
        mstr取得(63) = "URI_T200"

        mstr取得(C_取得) = "MTAX"
    End Sub

    ''' <summary>
    ''' Logs the user's cancel and sets gblnCancel so the caller can tell the run was stopped. The
    ''' flag is set before Close, and FormClosed still performs the normal common shutdown.
    ''' </summary>
    Private Sub btnCancel_Click ( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
    Handles btnCancel.Click
        MsgBox("処理中断が宣言されました.")
        gobjCommDB.psbログ出力("ユーザーキャンセルされました。")
        gblnCancel = True
        Me.Close()

    End Sub
End Class
