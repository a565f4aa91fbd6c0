Imports Xunit

Public Class Job12To15SlipTests

    <Fact>
    Public Sub SlipVoidAndReturnModesFromSNAMEChangeCountsAndSums()
        ' The SNAME setting MAIN=999 SUB=317 chooses the void and return mode. Mode 1 alone also
        ' sets VALUE2=1.
        For Each intMode In {0, 1, 2, 3}
            Rows("")
            Rows("SNAME", "MAIN=999 SUB=317 VALUE1=" & intMode & " VALUE2=" & If(intMode = 1, 1, 0))
            ' The KUBN 93 and 94 rows carry DELDATE=1 and sit beside a sale (10), a return (3) and
            ' a kind 11 row (4).
            Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 DATA1=10", "TENPO=1 KUBN=2 DKUBN=0 DATA1=3", "TENPO=1 KUBN=11 DKUBN=0 DATA1=4",
                          "TENPO=1 KUBN=93 DKUBN=0 DATA1=1 DELDATE=1", "TENPO=1 KUBN=94 DKUBN=0 DATA1=2 DELDATE=1")
            ' Modes 0, 2 and 3 keep URI_ALL_KSUU at 10+3+4=17 and change only KSUU_KSUU (13, 10
            ' and 8). Mode 1 gives 7 and 9.
            Assert.Equal({"GTENPO=1 URI_ALL_KSUU=17 KSUU_KSUU=13", "GTENPO=1 URI_ALL_KSUU=7 KSUU_KSUU=9",
                          "GTENPO=1 URI_ALL_KSUU=17 KSUU_KSUU=10", "GTENPO=1 URI_ALL_KSUU=17 KSUU_KSUU=8"}(intMode), Table(Run("3,36", "3", "1")))
        Next
    End Sub

    <Fact>
    Public Sub LabelsSumKind70UnderTheirOwnFilters()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=70 DKUBN=70 DATA1=1 DATA4=4", "TENPO=1 KUBN=70 DKUBN=70 DATA1=10 DATA4=40",
                      "TENPO=2 KUBN=70 DKUBN=70 DATA1=5", "TENPO=1 KUBN=1 DKUBN=0 DATA1=1000")
        ' Store range 1..1 keeps store 1's two kind 70 rows: KSUU 1+10=11 and DKEIS 4+40=44. The
        ' KUBN=1 row is left out.
        Assert.Equal("GTENPO=1 LABEL_KSUU=11 LABEL_DKEIS=44", Table(Run("37", "3", "1,4", Sub(f) Range(f, 3, 1, 1))))
    End Sub

    <Fact>
    Public Sub AllSlipsTakeEveryKindUnlessNot90()
        Rows("")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 DATA1=1", "TENPO=1 KUBN=5 DKUBN=7 DATA1=10", "TENPO=1 KUBN=95 DKUBN=0 DATA1=100",
                      "TENPO=1 KUBN=1 DKUBN=0 DATA1=1000 DELDATE=1")
        ' Every kind counts, 1+10+100=111, but the DELDATE=1 row is still left out.
        Assert.Equal("GTENPO=1 DKUBN_ALL_KSUU=111", Table(Run("38", "3", "1")))
        ' gblnNot90 drops the KUBN=95 row, leaving 1+10=11.
        Assert.Equal("GTENPO=1 DKUBN_ALL_KSUU=11", Table(Run("38", "3", "1", Sub(f) f.gblnNot90 = True)))
        ' Key 22 of 7..7 filters by DKUBN and keeps only the DKUBN=7 row (10).
        Assert.Equal("GTENPO=1 DKUBN_ALL_KSUU=10", Table(Run("38", "3", "1", Sub(f) Range(f, 22, 7, 7))))
    End Sub

    <Fact>
    Public Sub SettlementListComesUngroupedInDateOrderAndTable63Sums()
        Rows("")
        Rows("URTZT", "S_DATE=20260107 KUBN=0 DKUBN=100 DATA1=7", "S_DATE=20260105 KUBN=0 DKUBN=100 DATA1=5",
                      "S_DATE=20260106 KUBN=0 DKUBN=100 DATA1=6", "TENPO=1 KUBN=71 DKUBN=200 DATA1=3", "TENPO=1 KUBN=71 DKUBN=200 DATA1=4")
        ' Table 62 with no keys gives one line per DKUBN=100 row, ordered by S_DATE (5, 6, 7)
        ' rather than by input order, with S_DATE as the last column.
        Assert.Equal("URI_T100_KSUU=5 S_DATE=20260105" & vbLf & "URI_T100_KSUU=6 S_DATE=20260106" & vbLf & "URI_T100_KSUU=7 S_DATE=20260107",
                     Table(Run("62", "", "1")))
        ' Table 63 sums the DKUBN=200 rows, 3+4=7.
        Assert.Equal("GTENPO=1 URI_T200_KSUU=7", Table(Run("63", "3", "1")))
    End Sub

End Class
