Imports Xunit

Public Class Job06To07CountTests

    <Fact>
    Public Sub CustomerCountAddsDistinctSalesCustomersAndTakesOffReturnCustomers()
        Rows("")
        ' Customer 2 has two sales rows, and a KYAKU=0 row is also present; the expected count of
        ' 1 depends on how sales, kind 11 and 12 and return rows combine.
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 KYAKU=1", "TENPO=1 KUBN=1 DKUBN=0 KYAKU=2", "TENPO=1 KUBN=1 DKUBN=0 KYAKU=2",
                      "TENPO=1 KUBN=12 DKUBN=0 KYAKU=3", "TENPO=1 KUBN=11 DKUBN=0 KYAKU=1", "TENPO=1 KUBN=2 DKUBN=0 KYAKU=4",
                      "TENPO=1 KUBN=1 DKUBN=0 KYAKU=0")
        Assert.Equal("GTENPO=1 URI_KYAKU_KYAKU=1", Table(Run("17", "3", "22")))
    End Sub

    <Fact>
    Public Sub TenderRankCountsSignsAndSumsDKUBN1To20()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=1 DATA1=500", "TENPO=1 KUBN=1 DKUBN=2 DATA1=300", "TENPO=1 KUBN=2 DKUBN=20 DATA1=-200",
                      "TENPO=1 KUBN=1 DKUBN=3 DATA1=0", "TENPO=1 KUBN=1 DKUBN=0 DATA1=1000")
        ' Only DKUBN 1 to 20 count, so the DKUBN=0 row's 1000 is left out. URKEI is
        ' 500+300-200+0=600.
        Assert.Equal("GTENPO=1 URI_DKUBN_KOSU=1 URI_DKUBN_URKEI=600", Table(Run("18", "3", "2,5")))
    End Sub

End Class
