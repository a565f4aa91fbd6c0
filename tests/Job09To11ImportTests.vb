Imports Xunit

Public Class Job09To11ImportTests

    <Fact>
    Public Sub ImportedPlanAndStockTablesTakeTheirKinds()
        Rows("")
        ' The kinds: 23 and 24 are KUBN only, 60 is KUBN and DKUBN 60, and 50 is split by DKUBN 51
        ' to 53.
        Rows("URTZT", "TENPO=1 KUBN=23 DATA1=1", "TENPO=1 KUBN=24 DATA1=2", "TENPO=1 KUBN=60 DKUBN=60 DATA1=3",
                      "TENPO=1 KUBN=50 DKUBN=51 DATA1=4", "TENPO=1 KUBN=50 DKUBN=52 DATA1=5", "TENPO=1 KUBN=50 DKUBN=53 DATA1=6")
        ' Tables 26 and 27 put DATA1 in URKEI. Tables 29 to 32 put DATA1 in KSUU.
        Assert.Equal("GTENPO=1 NYU_KSUU=0 NYU_URKEI=1 HARAI_KSUU=0 HARAI_URKEI=2 IRKYAKU_KSUU=3 IRKYAKU_URKEI=0" &
                     " KEIHI_51_KSUU=4 KEIHI_51_URKEI=0 KEIHI_52_KSUU=5 KEIHI_52_URKEI=0 KEIHI_53_KSUU=6 KEIHI_53_URKEI=0",
                     Table(Run("26,27,29,30,31,32", "3", "1,5")))
    End Sub

    <Fact>
    Public Sub HTHistoryCarriesTheCustomerMasterColumnsOrBlanks()
        Rows("")
        ' NM and UDATE are the KMF columns that carry over into the HT history.
        Rows("KMF", "CD=1 CCD=501 NM=山田 UDATE=20250101")
        Rows("URTZT", "KYAKU=1 CCD=501 DATA1=2", "KYAKU=1 CCD=501 DATA1=3", "KYAKU=2 CCD=999 DATA1=4")
        ' Customer 1's rows add up to 2+3=5 and take KMF's UDATE and NM. CCD 999 has no KMF row,
        ' so customer 2 gets UDATE 0 and a blank name.
        Assert.Equal("GKAYKU=1 URI_HT_KSUU=5 URI_HT_UDATE=20250101 URI_HT_NAME=山田" & vbLf &
                     "GKAYKU=2 URI_HT_KSUU=4 URI_HT_UDATE=0 URI_HT_NAME= ", Table(Run("34", "12", "1,21,23")))
    End Sub

    <Fact>
    Public Sub AnalysisSumsDKUBN80AndItsGrandTotal()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=80 DATA1=10 DATA2=1 DATA13=100", "TENPO=1 KUBN=2 DKUBN=80 DATA1=5",
                      "TENPO=1 KUBN=3 DKUBN=80 DATA1=1000")
        ' KSUU is DATA1 of the KUBN 1 and 2 lines (10+5=15). The KUBN=3 line's 1000 shows in
        ' neither column.
        Assert.Equal("GTENPO=1 BUBIKI_ALL_KSUU=15 BUBIKI_ALL_BUBIKI=116", Table(Run("35", "3", "1,35")))
    End Sub

End Class
