Imports Xunit

Public Class Job03FilterTests

    <Fact>
    Public Sub DateRangeIsEqualityBetweenOrNoConditionAtFullWidth()
        Rows("")
        ' The fourth row has no S_DATE, so only a condition-free date filter can count it.
        Rows("URTZT", "S_DATE=20260105 TENPO=1 KUBN=1 DKUBN=0 DATA3=1", "S_DATE=20260106 TENPO=1 KUBN=1 DKUBN=0 DATA3=10",
                      "S_DATE=20260107 TENPO=1 KUBN=1 DKUBN=0 DATA3=100", "TENPO=1 KUBN=1 DKUBN=0 DATA3=1000")
        ' Key 1 with equal bounds keeps only the 6th (10), a plain equality.
        Assert.Equal("GTENPO=1 URI_URKEI=10", Table(Run("1", "3", "5", Sub(f) Range(f, 1, 20260106, 20260106))))
        ' Bounds 6th to 7th keep 10+100=110, a between.
        Assert.Equal("GTENPO=1 URI_URKEI=110", Table(Run("1", "3", "5", Sub(f) Range(f, 1, 20260106, 20260107))))
        ' Bounds 0 to 99999999 give 1+10+100+1000=1111, taking in the row without S_DATE, so the
        ' full width adds no date condition at all.
        Assert.Equal("GTENPO=1 URI_URKEI=1111", Table(Run("1", "3", "5", Sub(f) Range(f, 1, 0, 99999999))))
    End Sub

    <Fact>
    Public Sub DateWithTimeIsOneContinuousSpan()
        Rows("")
        ' The times are read with their dates: 100000 and 130000 on the 5th, and 80000 and 100000
        ' on the 6th.
        Rows("URTZT", "S_DATE=20260105 UTIME=100000 TENPO=1 KUBN=1 DKUBN=0 DATA3=1", "S_DATE=20260105 UTIME=130000 TENPO=1 KUBN=1 DKUBN=0 DATA3=10",
                      "S_DATE=20260106 UTIME=80000 TENPO=1 KUBN=1 DKUBN=0 DATA3=100", "S_DATE=20260106 UTIME=100000 TENPO=1 KUBN=1 DKUBN=0 DATA3=1000")
        ' Date 5th to 6th with time 120000 to 90000 is one span from 12:00 on the 5th to 09:00 on
        ' the 6th. It keeps 130000 on the 5th (10) and 80000 on the 6th (100) for 110, and drops
        ' both 100000 rows.
        Assert.Equal("GTENPO=1 URI_URKEI=110", Table(Run("1", "3", "5", Sub(f)
                                                                          Range(f, 1, 20260105, 20260106)
                                                                          Range(f, 2, 120000, 90000)
                                                                      End Sub)))
    End Sub

    <Fact>
    Public Sub FreeStoreAndStaffListsWinOverTheirRanges()
        Rows("")
        ' Each row has its own store and staff code, so the output shows which filter decided.
        Rows("URTZT", "TENPO=1 TANTO=7 KUBN=1 DKUBN=0 DATA3=1", "TENPO=2 TANTO=8 KUBN=1 DKUBN=0 DATA3=10", "TENPO=3 TANTO=9 KUBN=1 DKUBN=0 DATA3=100")
        ' Store range 2..2 is set, yet stores 1 and 3 come out and store 2 does not: with
        ' mblnTenpoFree on, the list {1,3} replaces the range.
        Assert.Equal("GTENPO=1 URI_URKEI=1" & vbLf & "GTENPO=3 URI_URKEI=100", Table(Run("1", "3", "5", Sub(f)
                                                                                                           Range(f, 3, 2, 2)
                                                                                                           f.mblnTenpoFree = True
                                                                                                           f.mudtTENPO_SET = {1, 3}
                                                                                                           ' mintTENPO_Free_MAX matches the number of entries
                                                                                                           ' given in mudtTENPO_SET.
                                                                                                           f.mintTENPO_Free_MAX = 2
                                                                                                       End Sub)))
        ' Staff range key 11 is 7..7, but the free staff list {8} wins, so only store 2's TANTO=8
        ' row (10) is counted.
        Assert.Equal("GTENPO=2 URI_URKEI=10", Table(Run("1", "3", "5", Sub(f)
                                                                         Range(f, 11, 7, 7)
                                                                         f.mblnTantoFree = True
                                                                         f.mudtTanto_SET = {8}
                                                                         f.mintTanto_Free_MAX = 1
                                                                     End Sub)))
    End Sub

    <Fact>
    Public Sub FreeStaffListWinsOverTheRangeOnSupplierSlipsAndPointHistory()
        Rows("")
        Rows("SITZT", "TENPO=1 TANTO=7 KUBN=1 TDKEI=300", "TENPO=1 TANTO=8 KUBN=1 TDKEI=400", "TENPO=1 TANTO=10 KUBN=1 TDKEI=500")
        Rows("URTZT", "S_DATE=20260105 TENPO=1 REGNO=1 DENP=1 TANTO=7 KUBN=1 DKUBN=28 DATA3=10",
                      "S_DATE=20260105 TENPO=1 REGNO=1 DENP=2 TANTO=8 KUBN=1 DKUBN=28 DATA3=20")
        ' Table 21 sums SITZT rows for staff 8 and 10, giving 400+500=900, and leaves out staff
        ' 7's 300. Table 20 counts only the DKUBN=28 slip by staff 8 (20). Both tables follow the
        ' free list rather than the 7..7 range.
        Assert.Equal("GTENPO=1 URI_PH_DKEI=20 SIR_DKEI=900", Table(Run("20,21", "3", "3", Sub(f)
                                                                                               Range(f, 11, 7, 7)
                                                                                               f.mblnTantoFree = True
                                                                                               f.mudtTanto_SET = {8, 10}
                                                                                               f.mintTanto_Free_MAX = 2
                                                                                           End Sub)))
    End Sub

    <Fact>
    Public Sub CustomerCardCodeBecomesCDThroughKMFAndACodeNotFoundIsKept()
        Rows("")
        ' KMF maps customer code CD=7 to card code CCD=5001.
        Rows("KMF", "CD=7 CCD=5001")
        Rows("URTZT", "TENPO=1 KYAKU=7 KUBN=1 DKUBN=0 DATA3=1", "TENPO=1 KYAKU=8 KUBN=1 DKUBN=0 DATA3=10", "TENPO=1 KYAKU=5001 KUBN=1 DKUBN=0 DATA3=100")
        ' Range key 12 of 5001..5001 counts the KYAKU=7 row (1) and not the KYAKU=5001 row, so the
        ' card code is turned into CD 7 before KYAKU is compared.
        Assert.Equal("GTENPO=1 URI_URKEI=1", Table(Run("1", "3", "5", Sub(f) Range(f, 12, 5001, 5001))))
        ' 5001 becomes 7, and 8 has no KMF card so it stays 8. The range 7..8 keeps KYAKU 7 and 8
        ' for 1+10=11.
        Assert.Equal("GTENPO=1 URI_URKEI=11", Table(Run("1", "3", "5", Sub(f) Range(f, 12, 5001, 8))))
    End Sub

    <Fact>
    Public Sub AreaStoreGroupAndTimeBandJoinTheirTablesKeepingRowsWithoutAMatch()
        Rows("")
        Rows("TENPO", "CD=1 GRUP=10", "CD=2 GRUP=20")
        Rows("KMF", "CD=1 CCD=501 CHIKU=5", "CD=2 CCD=502 CHIKU=6")
        Rows("SNAME", "MAIN=5 SUB=1 VALUE1=0 VALUE2=115959", "MAIN=5 SUB=2 VALUE1=120000 VALUE2=235959")
        Rows("URTZT", "TENPO=1 CCD=501 UTIME=100000 KUBN=1 DKUBN=0 DATA3=1", "TENPO=2 CCD=502 UTIME=130000 KUBN=1 DKUBN=0 DATA3=10",
                      "TENPO=3 CCD=0 UTIME=130000 KUBN=1 DKUBN=0 DATA3=100")
        ' Key 20 groups by KMF's CHIKU through the row's CCD. Store 3's CCD=0 has no KMF match and
        ' still comes out, under GCHIKU=0.
        Assert.Equal("GCHIKU=0 URI_URKEI=100" & vbLf & "GCHIKU=5 URI_URKEI=1" & vbLf & "GCHIKU=6 URI_URKEI=10", Table(Run("1", "20", "5")))
        ' Key 24 groups by the TENPO table's GRUP. Store 3 is not in that table and falls in group
        ' 0, which the range 0..10 keeps. Group 20 falls outside the range.
        Assert.Equal("GTENGRP=0 URI_URKEI=100" & vbLf & "GTENGRP=10 URI_URKEI=1", Table(Run("1", "24", "5", Sub(f) Range(f, 24, 0, 10))))
        ' Key 18 puts each UTIME into the SNAME MAIN=5 band containing it: 100000 goes to band 1,
        ' and both 130000 rows go to band 2 (10+100=110).
        Assert.Equal("GTZONE=1 URI_URKEI=1" & vbLf & "GTZONE=2 URI_URKEI=110", Table(Run("1", "18", "5")))
        ' Range key 20 filters by area without grouping by it: CHIKU 6 leaves only store 2,
        ' through CCD 502.
        Assert.Equal("GTENPO=2 URI_URKEI=10", Table(Run("1", "3", "5", Sub(f) Range(f, 20, 6, 6))))
    End Sub

    <Fact>
    Public Sub CompanyCompanyRangeAndSendFlag()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 DATA3=1", "KAISYA=2 TENPO=1 KUBN=1 DKUBN=0 DATA3=10 SENDFLAG=1", "TENPO=1 KUBN=1 DKUBN=0 DATA3=100 SENDFLAG=1")
        ' With no company range, the KAISYA=2 row is left out, giving 1+100=101.
        Assert.Equal("GTENPO=1 URI_URKEI=101", Table(Run("1", "3", "5")))
        ' Company range 1..2 takes the KAISYA=2 row in as well, giving 111.
        Assert.Equal("GTENPO=1 URI_URKEI=111", Table(Run("1", "3", "5", Sub(f)
                                                                          f.gblnKAISYA_FT = True
                                                                          f.gintKAISYA_F = 1
                                                                          f.gintKAISYA_T = 2
                                                                      End Sub)))
        ' Send flag 1 keeps only SENDFLAG=1 rows. The KAISYA=2 one is still cut by the default
        ' company rule, leaving 100.
        Assert.Equal("GTENPO=1 URI_URKEI=100", Table(Run("1", "3", "5", Sub(f)
                                                                          f.gblnSendFlag_U = True
                                                                          f.gintSendFlag_U = 1
                                                                      End Sub)))
    End Sub

    <Fact>
    Public Sub LayerAndRegisterFilterAndKeys26To31AlwaysAddTheirRange()
        Rows("")
        ' The fourth row has no DATA8, and only rows 2 and 4 have both KYKSO=2 and REGNO=1.
        Rows("URTZT", "TENPO=1 KYKSO=1 REGNO=1 DATA8=1 KUBN=1 DKUBN=0 DATA3=1", "TENPO=1 KYKSO=2 REGNO=1 DATA8=2 KUBN=1 DKUBN=0 DATA3=10",
                      "TENPO=1 KYKSO=2 REGNO=2 DATA8=2 KUBN=1 DKUBN=0 DATA3=100", "TENPO=1 KYKSO=2 REGNO=1 KUBN=1 DKUBN=0 DATA3=1000")
        ' Layer 2 (key 13) and register 1 (key 15) leave rows 2 and 4, giving 10+1000=1010.
        Assert.Equal("GTENPO=1 URI_URKEI=1010", Table(Run("1", "3", "5", Sub(f)
                                                                           Range(f, 13, 2, 2)
                                                                           Range(f, 15, 1, 1)
                                                                       End Sub)))
        ' Grouping by DATA8 (key 26) with the widest range drops the row without DATA8, unlike key
        ' 1's full-width case: 1 for DATA8=1 and 10+100=110 for DATA8=2.
        Assert.Equal("GDATA08=1 URI_URKEI=1" & vbLf & "GDATA08=2 URI_URKEI=110", Table(Run("1", "26", "5", Sub(f) Range(f, 26, 0, 99999999))))
    End Sub

End Class
