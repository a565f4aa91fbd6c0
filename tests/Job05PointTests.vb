Imports Xunit

Public Class Job05PointTests

    <Fact>
    Public Sub PointType28AndType101TablesSumTheirColumns()
        Rows("")
        ' Tables 15 and 16 take only DKUBN=28 lines, and table 64 takes the DKUBN=101 line.
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=28 DATA1=5", "TENPO=1 KUBN=2 DKUBN=28 DATA1=2", "TENPO=1 KUBN=28 DKUBN=28 DATA11=30 DATA2=3",
                      "TENPO=1 KUBN=1 DKUBN=101 DATA3=9")
        ' URI_POINT_KSUU is DATA1 of the KUBN 1 and 2 lines (5+2=7). URI_P takes the KUBN=28
        ' line's DATA11 (30) and DATA2 (3). MTAX_DKEI takes the DKUBN=101 line's DATA3 (9).
        Assert.Equal("GTENPO=1 URI_POINT_KSUU=7 URI_POINT_DKEI=0 URI_POINT_OTAX=0 URI_POINT_APOINT=0" &
                     " URI_P_KSUU=0 URI_P_DKEI=0 URI_P_OTAX=30 URI_P_APOINT=3 MTAX_KSUU=0 MTAX_DKEI=9 MTAX_OTAX=0 MTAX_APOINT=0",
                     Table(Run("15,16,64", "3", "1,3,11,17")))
    End Sub

    <Fact>
    Public Sub LastPointListsTheCustomersType28LinesBeforeTheEndDate()
        Rows("")
        Rows("URTZT", "S_DATE=20260103 TENPO=1 REGNO=1 KYAKU=5 DENP=1 GYO=1 KUBN=1 DKUBN=28 DATA1=100 DATA2=10",
                      "S_DATE=20260110 TENPO=1 REGNO=1 KYAKU=5 DENP=2 GYO=1 KUBN=1 DKUBN=28 DATA1=200 DATA2=20",
                      "S_DATE=20260104 TENPO=1 REGNO=1 KYAKU=6 DENP=3 GYO=1 KUBN=1 DKUBN=28 DATA1=300 DATA2=30")
        ' Customer 5 has lines on the 3rd and on the 10th, the end date, and only the 3rd's 100
        ' and 10 come out. Customer 6 is outside the range 5..5. With no keys, no G columns
        ' appear.
        Assert.Equal("URI_LP_ZPOINT=100 URI_LP_APOINT=10", Table(Run("19", "", "16,17", Sub(f)
                                                                                          Range(f, 1, 20260101, 20260110)
                                                                                          Range(f, 12, 5, 5)
                                                                                      End Sub)))
    End Sub

    <Fact>
    Public Sub PointHistorySumsTheSlipsWithAType28LineAfterAnotherTableJoinedTENPO()
        Rows("")
        Rows("TENPO", "CD=1 GRUP=10", "CD=2 GRUP=20")
        Rows("URTZT", "S_DATE=20260105 TENPO=1 REGNO=1 DENP=1 KUBN=1 DKUBN=0 DATA1=1000", "S_DATE=20260105 TENPO=1 REGNO=1 DENP=1 KUBN=1 DKUBN=28 DATA1=50",
                      "S_DATE=20260105 TENPO=2 REGNO=1 DENP=2 KUBN=1 DKUBN=0 DATA1=700")
        ' Table 1 runs first and joins TENPO for the store group key 24, and table 20 must still
        ' group correctly after it.
        Dim frm = Run("1,20", "24", "1")
        Assert.False(frm.gblnCancel)
        ' Slip 1 has a DKUBN=28 line, so point history sums its whole slip (1000+50=1050). Slip 2
        ' has none and gets 0.
        Assert.Equal("GTENGRP=10 URI_KSUU=1000 URI_PH_KSUU=1050" & vbLf & "GTENGRP=20 URI_KSUU=700 URI_PH_KSUU=0", Table(frm))
    End Sub

    <Fact>
    Public Sub PointHistoryTakesTheAreaFilterAndEachSlipsOwnTimeBand()
        Rows("")
        Rows("KMF", "CD=1 CCD=501 CHIKU=5", "CD=2 CCD=502 CHIKU=6")
        Rows("SNAME", "MAIN=5 SUB=1 VALUE1=0 VALUE2=115959", "MAIN=5 SUB=2 VALUE1=120000 VALUE2=175959", "MAIN=5 SUB=3 VALUE1=180000 VALUE2=235959")
        Rows("URTZT", "S_DATE=20260105 TENPO=1 REGNO=1 DENP=1 CCD=501 UTIME=90000 KUBN=1 DKUBN=28 DATA3=10",
                      "S_DATE=20260105 TENPO=1 REGNO=1 DENP=2 CCD=502 UTIME=150000 KUBN=1 DKUBN=28 DATA3=20")
        ' Area 5 reaches only slip 1, through CCD 501.
        Assert.Equal("GDENP=1 URI_PH_DKEI=10", Table(Run("20", "16", "3", Sub(f) Range(f, 20, 5, 5))))
        ' Each slip lands in the band of its own UTIME: 90000 in band 1 and 150000 in band 2.
        Assert.Equal("GTZONE=1 GDENP=1 URI_PH_DKEI=10" & vbLf & "GTZONE=2 GDENP=2 URI_PH_DKEI=20", Table(Run("20", "18,16", "3")))
    End Sub

End Class
