' Plays the calling program: example.exe 取得 keys 明細 [key:from:to ...]
' e.g. example.exe 1,21 3 5,3 1:20260101:20260131 prints the sales (取得 1) and supplier slips
' (取得 21) of January per store (key 3), with details 5 and 3, as CSV.
Imports Frm集計合計

Module Program

    <STAThread>
    Sub Main(args() As String)
        Dim frm As New mFrm集計合計
        frm.subPara_new()
        For Each str取得 In args(0).Split(","c)
            frm.gPara取得(CInt(str取得)).blnGetFlag = True
        Next
        Dim intGroup As Integer = 0
        For Each strKey In args(1).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            frm.gPara基本(CInt(strKey)).intGroup = intGroup
            intGroup += 1
        Next
        For Each str明細 In args(2).Split(","c)
            frm.gPara明細(CInt(str明細)).blnGetFlag = True
        Next
        For Each strRange In args.Skip(3)
            Dim strPart() As String = strRange.Split(":"c)
            With frm.gPara基本(CInt(strPart(0)))
                .blnWhereFlag = True
                .lngFrom = CLng(strPart(1))
                .lngTo = CLng(strPart(2))
            End With
        Next
        frm.gintDataTableNo = 1
        frm.gblnFrmDisp = True
        frm.ShowDialog()

        Console.WriteLine("gblnCancel=" & frm.gblnCancel & " gintRowCo=" & frm.gintRowCo)
        Dim dtb As DataTable = frm.gudtOutTable_1
        Console.WriteLine(String.Join(",", dtb.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        For Each row As DataRow In dtb.Rows
            Console.WriteLine(String.Join(",", row.ItemArray))
        Next
    End Sub

End Module
