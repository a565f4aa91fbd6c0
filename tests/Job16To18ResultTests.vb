Imports System.IO
Imports Frm集計合計
Imports Xunit

Public Class Job16To18ResultTests

    <Fact>
    Public Sub TotalTableAddsAndSubtractsTheTablesGivenAShare()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 DATA3=100", "TENPO=1 KUBN=2 DKUBN=0 DATA3=30")
        ' intTotal41 of 1 adds table 1 and 2 subtracts table 2, so TOT1_URKEI is 100-30=70.
        Assert.Equal("GTENPO=1 URI_URKEI=100 URI_H_URKEI=30 TOT1_URKEI=70", Table(Run("1,2,41", "3", "5", Sub(f)
                                                                                                            f.gPara取得(1).intTotal41 = 1
                                                                                                            f.gPara取得(2).intTotal41 = 2
                                                                                                        End Sub)))
    End Sub

    <Fact>
    Public Sub ResultIsOrderedByTheKeysOrByTheCallersSortEntries()
        Rows("")
        Rows("URTZT", "S_DATE=20260106 TENPO=1 KUBN=1 DKUBN=0 DATA3=30", "S_DATE=20260105 TENPO=2 KUBN=1 DKUBN=0 DATA3=20",
                      "S_DATE=20260105 TENPO=2 KUBN=2 DKUBN=0 DATA3=5", "S_DATE=20260105 TENPO=1 KUBN=1 DKUBN=0 DATA3=10")
        ' With no sort entries, rows follow the keys: store first, then date, whatever the input
        ' order.
        Assert.Equal("GTENPO=1 GDATE=20260105 URI_URKEI=10 URI_H_URKEI=0" & vbLf & "GTENPO=1 GDATE=20260106 URI_URKEI=30 URI_H_URKEI=0" & vbLf &
                     "GTENPO=2 GDATE=20260105 URI_URKEI=20 URI_H_URKEI=5", Table(Run("1,2", "3,1", "5")))
        ' The caller's entries sort by GTENPO ascending, then by URI_URKEI with intSort_Type 1,
        ' which puts store 1's 30 before its 10.
        Assert.Equal("GTENPO=1 GDATE=20260106 URI_URKEI=30 URI_H_URKEI=0" & vbLf & "GTENPO=1 GDATE=20260105 URI_URKEI=10 URI_H_URKEI=0" & vbLf &
                     "GTENPO=2 GDATE=20260105 URI_URKEI=20 URI_H_URKEI=5", Table(Run("1,2", "3,1", "5", Sub(f)
                                                                                                    f.gParaソート(1) = New mFrm集計合計.ソート項目 With {.blnSort_Flag = True, .strSort_Name = "GTENPO"}
                                                                                                    f.gParaソート(2) = New mFrm集計合計.ソート項目 With {.blnSort_Flag = True, .strSort_Name = "URI_URKEI", .intSort_Type = 1}
                                                                                                End Sub)))
    End Sub

    <Fact>
    Public Sub CancelDuringARunShowsAMessageLogsAndCancels()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 DATA3=1")
        ' The log is deleted first, so the text checked at the end comes only from this run.
        File.Delete(strLog)
        ' The button's caption changes as each chosen table starts; the click comes after that.
        Dim frm = Run("1,2,3", "3", "5", Sub(f)
                                             f.gblnFrmDisp = True
                                             Dim btn = CType(f.Controls("btnCancel"), Button)
                                             ' BeginInvoke queues the click so it runs after the
                                             ' caption change completes. The gblnCancel check
                                             ' keeps later caption changes from clicking again.
                                             AddHandler btn.TextChanged, Sub() If Not f.gblnCancel Then f.BeginInvoke(New Action(AddressOf btn.PerformClick))
                                         End Sub)
        Assert.True(frm.gblnCancel)
        ' A single cancel must give exactly one message.
        Assert.Equal(1, intMessages)
        Assert.Contains("ユーザーキャンセルされました。", File.ReadAllText(strLog))
    End Sub

End Class
