Imports System.IO
Imports Oracle.DataAccess.Client
Imports Xunit

Public Class Job01StartTests

    <Fact>
    Public Sub RunReadsSettingsOpensDatabaseAndFillsTheChosenSlotShownOrHidden()
        Rows("")
        Rows("URTZT", "S_DATE=20260105 TENPO=3 KUBN=1 DKUBN=0 DATA3=400")
        File.Delete(strLog)
        ' The log is deleted only once, before the loop, so the line count checked after it covers
        ' both runs together.
        For Each blnDisp In {True, False}
            Dim frm = Run("1", "3", "5", Sub(f)
                                             f.gintDataTableNo = 3
                                             f.gblnFrmDisp = blnDisp
                                         End Sub)
            Assert.False(frm.gblnCancel)
            Assert.Equal(1, frm.gintRowCo)
            ' With gintDataTableNo set to 3, the row is expected in table 3 while table 1 stays
            ' empty.
            Assert.Equal(0, frm.gudtOutTable_1.Rows.Count)
            Assert.Equal("3 400", String.Join(" ", frm.gudtOutTable_3.Rows(0).ItemArray))
            Assert.Equal(64, CType(frm.Controls("pbrsyori"), ProgressBar).Value)
        Next
        Assert.Equal(4, File.ReadAllLines(strLog).Length)
    End Sub

    <Fact>
    Public Sub CallersOpenConnectionIsUsedAndLeftOpen()
        Rows("")
        Rows("URTZT", "S_DATE=20260105 TENPO=3 KUBN=1 DKUBN=0 DATA3=400")
        Dim cnn As New OracleConnection(strConnect)
        cnn.Open()
        ' The caller's own connection is handed in through setup, and the check afterwards expects
        ' the run not to close it.
        Dim frm = Run("1", "3", "5", Sub(f) f.gcnnMate = cnn)
        Assert.Equal(1, frm.gintRowCo)
        Assert.Equal(ConnectionState.Open, cnn.State)
        cnn.Close()
    End Sub

    <Fact>
    Public Sub MissingSettingsOrUnreachableDatabaseCancelsWithAMessageAndNoResult()
        Dim strGood = File.ReadAllText(strSettings)
        Try
            ' Nothing stands for deleting the settings file. The other case points the connection
            ' at port 1 so that opening the database fails. Finally restores the file in both
            ' cases.
            For Each strBad In {Nothing, strGood.Replace(strConnect, "Server=localhost;Port=1;Database=mate")}
                If strBad Is Nothing Then File.Delete(strSettings) Else File.WriteAllText(strSettings, strBad)
                Dim frm = Run("1", "3", "5")
                Assert.True(frm.gblnCancel)
                Assert.Equal(1, intMessages)
                Assert.Equal(0, frm.gudtOutTable_1.Columns.Count)
            Next
        Finally
            File.WriteAllText(strSettings, strGood)
        End Try
    End Sub

    <Fact>
    Public Sub FailingQueryIsLoggedWithItsSQLAndCancelsTheRun()
        Rows("")
        File.Delete(strLog)
        ' An empty key list is the failing case here. The assertion expects the logged statement
        ' to begin its SELECT list with a comma.
        Dim frm = Run("1", "", "5")
        Assert.True(frm.gblnCancel)
        Assert.Contains("ERR ,Frm集計合計  SELECT  ,+SUM(", File.ReadAllText(strLog))
    End Sub

End Class
