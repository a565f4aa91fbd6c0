Imports Xunit

Public Class Job08SupplierTests

    <Fact>
    Public Sub SupplierTablesTakeTheirKUBNFromSITZT()
        Rows("")
        ' Store 2's second KUBN=4 row has DELDATE=1.
        Rows("SITZT", "TENPO=1 KUBN=1 TDKEI=300", "TENPO=1 KUBN=11 TDKEI=100", "TENPO=1 KUBN=2 TDKEI=50", "TENPO=2 KUBN=3 TDKEI=70",
                      "TENPO=2 KUBN=4 TDKEI=20", "TENPO=2 KUBN=4 TDKEI=5 DELDATE=1")
        ' Table 21 takes KUBN 1 and 11 (300+100=400), 22 takes KUBN 2 (50), 23 takes KUBN 3 (70)
        ' and 24 takes KUBN 4. The deleted row's 5 is left out, so KUBN 4 gives 20.
        Assert.Equal("GTENPO=1 SIR_DKEI=400 SIR_H_DKEI=50 SIR_N_DKEI=0 SIR_B_DKEI=0" & vbLf &
                     "GTENPO=2 SIR_DKEI=0 SIR_H_DKEI=0 SIR_N_DKEI=70 SIR_B_DKEI=20", Table(Run("21,22,23,24", "3", "3")))
    End Sub

    <Fact>
    Public Sub StoreGroupGroupsSupplierSlipsAfterASalesTableJoinedTENPO()
        Rows("")
        Rows("TENPO", "CD=1 GRUP=10", "CD=2 GRUP=20")
        Rows("URTZT", "TENPO=1 KUBN=1 DKUBN=0 DATA3=1", "TENPO=2 KUBN=1 DKUBN=0 DATA3=2")
        Rows("SITZT", "TENPO=1 KUBN=1 TDKEI=300", "TENPO=2 KUBN=1 TDKEI=400")
        ' Sales table 1 runs first and joins TENPO for key 24, and supplier table 21 must still
        ' group by GRUP after it.
        Dim frm = Run("1,21", "24", "3")
        Assert.False(frm.gblnCancel)
        Assert.Equal("GTENGRP=10 URI_DKEI=1 SIR_DKEI=300" & vbLf & "GTENGRP=20 URI_DKEI=1 SIR_DKEI=400", Table(frm))
    End Sub

    <Fact>
    Public Sub StoreGroupAndBusinessTypeFilterSupplierSlips()
        Rows("")
        Rows("TENPO", "CD=1 GRUP=10 GYOUTAICD=100", "CD=2 GRUP=20 GYOUTAICD=100")
        Rows("SITZT", "TENPO=1 KUBN=1 TDKEI=300", "TENPO=2 KUBN=1 TDKEI=400", "TENPO=3 KUBN=1 TDKEI=500")
        ' Store group 10 (key 24) and business type 100 (key 25) keep only store 1. Store 3 is in
        ' no TENPO row and is dropped.
        Assert.Equal("GTENPO=1 SIR_DKEI=300", Table(Run("21", "3", "3", Sub(f)
                                                                          Range(f, 24, 10, 10)
                                                                          Range(f, 25, 100, 100)
                                                                      End Sub)))
    End Sub

End Class
