Imports Xunit

Public Class Job04TaxTests

    <Fact>
    Public Sub TenderAndTaxTablesTakeTheirDKUBNAndTheTaxOfTheSlipsDKUBN0Row()
        Rows("")
        ' Slip DENP=1 has a DKUBN=0 line that carries outside tax 80 (DATA10) and inside tax 20
        ' (DATA11), plus tender lines DKUBN=1 and DKUBN=11.
        Rows("URTZT", "S_DATE=20260105 TENPO=1 REGNO=1 KUBN=1 DENP=1 DKUBN=0 DATA3=1000 DATA10=80 DATA11=20",
                      "S_DATE=20260105 TENPO=1 REGNO=1 KUBN=1 DENP=1 DKUBN=1 DATA1=1000",
                      "S_DATE=20260105 TENPO=1 REGNO=1 KUBN=1 DENP=1 DKUBN=11 DATA1=80")
        ' Table 5 takes DKUBN=1 (1000) and table 51 takes DKUBN=11 (80). With gblnTender_TAX on,
        ' each table shows the slip's DKUBN 0 tax: OTAX 80 and ITAX 20.
        Assert.Equal("GTENPO=1 URI_T1_URKEI=1000 URI_T1_OTAX=80 URI_T1_ITAX=20 URI_T11_URKEI=80 URI_T11_OTAX=80 URI_T11_ITAX=20",
                     Table(Run("5,51", "3", "5,11,12", Sub(f) f.gblnTender_TAX = True)))
        ' Without gblnTender_TAX, the tender sums stay the same and both tax columns are 0.
        Assert.Equal("GTENPO=1 URI_T1_URKEI=1000 URI_T1_OTAX=0 URI_T1_ITAX=0 URI_T11_URKEI=80 URI_T11_OTAX=0 URI_T11_ITAX=0",
                     Table(Run("5,51", "3", "5,11,12")))
    End Sub

End Class
