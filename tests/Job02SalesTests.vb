Imports Xunit

Public Class Job02SalesTests

    <Fact>
    Public Sub SalesReturnsAndAllMergeIntoOneRowPerStoreAndDate()
        Rows("")
        ' The last row has DKUBN=1, so its 9999 must appear in no column, and store 2's only
        ' counted row is its KUBN=2 return of 70.
        Rows("URTZT", "S_DATE=20260105 TENPO=1 KUBN=1 DKUBN=0 DATA3=1000 DATA1=1",
                      "S_DATE=20260105 TENPO=1 KUBN=11 DKUBN=0 DATA3=300 DATA10=100",
                      "S_DATE=20260105 TENPO=1 KUBN=2 DKUBN=0 DATA3=200",
                      "S_DATE=20260106 TENPO=1 KUBN=1 DKUBN=0 DATA3=50",
                      "S_DATE=20260105 TENPO=2 KUBN=2 DKUBN=0 DATA3=70",
                      "S_DATE=20260105 TENPO=2 KUBN=1 DKUBN=1 DATA3=9999")
        ' Keys "3,1" give one output row per store and date, with the store column before the date
        ' column and rows ordered store first.
        Dim frm = Run("1,2,3", "3,1", "5")
        Assert.False(frm.gblnCancel)
        ' URI_ALL_URKEI is the sales column plus the return column: 1200+200=1400 for store 1 on
        ' the 5th, and 0+70=70 for store 2.
        Assert.Equal(
            "GTENPO=1 GDATE=20260105 URI_URKEI=1200 URI_H_URKEI=200 URI_ALL_URKEI=1400" & vbLf &
            "GTENPO=1 GDATE=20260106 URI_URKEI=50 URI_H_URKEI=0 URI_ALL_URKEI=50" & vbLf &
            "GTENPO=2 GDATE=20260105 URI_URKEI=0 URI_H_URKEI=70 URI_ALL_URKEI=70", Table(frm))
    End Sub

End Class
