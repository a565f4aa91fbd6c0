Imports System.IO
Imports System.Xml.Linq
Imports Frm集計合計
Imports MySqlConnector
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Puts rows into the database and runs the dialog as a calling program does.
Public Module Helper
    Public ReadOnly strDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly strSettings As String = Path.Combine(strDir, "初期設定.xml")
    Public ReadOnly strLog As String = Path.Combine(strDir, "log", "Frm集計合計.log")
    ''' <summary>
    ''' Read once when the module is first used, so strConnect keeps the original connection string
    ''' even after a test rewrites or deletes the settings file.
    ''' </summary>
    Public ReadOnly strConnect As String = XDocument.Load(strSettings).Root.Element("Xmlオラクル").Value
    ' How many message boxes the last run showed.
    Public intMessages As Integer

    ' Empties the tables, then inserts rows given as "COLUMN=value ..." (KAISYA is 1 unless given).
    Public Sub Rows(strTable As String, ParamArray strRows() As String)
        Using cnn As New MySqlConnection(strConnect)
            cnn.Open()
            ' Only an empty table name clears all five tables. A call that names a table adds to
            ' whatever rows are already there.
            If strTable = "" Then
                For Each strName In {"URTZT", "SITZT", "KMF", "TENPO", "SNAME"}
                    Call New MySqlCommand("DELETE FROM " & strName, cnn).ExecuteNonQuery()
                Next
            End If
            For Each strRow In strRows
                ' For example, "S_DATE=20260105 TENPO=3" becomes the pairs KAISYA=1,
                ' S_DATE=20260105, TENPO=3. GroupBy keeps columns in order of first appearance,
                ' and Last lets a given KAISYA=2 override the default. A value cannot hold a
                ' space, and an item without "=" fails at p(1).
                Dim astrPair = ("KAISYA=1 " & strRow).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Split("="c)).
                    GroupBy(Function(p) p(0)).Select(Function(g) g.Last()).ToList()
                Using cmd As New MySqlCommand("INSERT INTO " & strTable & " (" & String.Join(",", astrPair.Select(Function(p) p(0))) &
                                              ") VALUES (" & String.Join(",", astrPair.Select(Function(p) "@" & p(0))) & ")", cnn)
                    For Each p In astrPair
                        ' Every value is bound as a string, so the server converts it to the
                        ' column's type.
                        cmd.Parameters.AddWithValue("@" & p(0), p(1))
                    Next
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ' Runs the dialog with 取得 tables, grouping keys in order and detail items, after setup.
    ' Message boxes are counted and closed.
    Public Function Run(str取得 As String, strKeys As String, str明細 As String,
                        Optional setup As Action(Of mFrm集計合計) = Nothing) As mFrm集計合計
        Dim frm As New mFrm集計合計
        frm.subPara_new()
        For Each strItem In str取得.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            frm.gPara取得(CInt(strItem)).blnGetFlag = True
        Next
        Dim astrKey = strKeys.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
        For i = 0 To astrKey.Length - 1
            ' Each key's group is its position in strKeys, so "3,1" gives key 3 group 0 and key 1
            ' group 1.
            frm.gPara基本(CInt(astrKey(i))).intGroup = i
        Next
        For Each strItem In str明細.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            frm.gPara明細(CInt(strItem)).blnGetFlag = True
        Next
        ' Result table 1 is the default, which setup can still change before the dialog runs.
        frm.gintDataTableNo = 1
        setup?.Invoke(frm)
        ' Reset before each run so that the count covers this run only.
        intMessages = 0
        ' Each tick runs on the UI thread inside ShowDialog's message loop. It closes every open
        ' form other than frm and counts each one it closes.
        Using tmr As New Timer With {.Interval = 1}
            AddHandler tmr.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot frm).ToList()
                                         intMessages += 1
                                         f.Close()
                                     Next
                                 End Sub
            tmr.Start()
            frm.ShowDialog()
        End Using
        Return frm
    End Function

    Public Sub Range(frm As mFrm集計合計, intKey As Integer, lngFrom As Long, lngTo As Long)
        frm.gPara基本(intKey).blnWhereFlag = True
        frm.gPara基本(intKey).lngFrom = lngFrom
        frm.gPara基本(intKey).lngTo = lngTo
    End Sub

    ' The result as text, a line a row: "column=value ..." in column order.
    Public Function Table(frm As mFrm集計合計) As String
        ' Only gudtOutTable_1 is read. DBNull values come out as empty text, and rows are joined
        ' by a line feed, e.g. "KAISYA=1 TENPO=3".
        Return String.Join(vbLf, frm.gudtOutTable_1.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(" ", r.Table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & "=" & r(c).ToString()))))
    End Function
End Module
