' Stand-in for clsSNAME, the maker's class over the name table SNAME, which is not in this source.
Imports MySqlConnector
Imports Oracle.DataAccess.Client

Namespace clsSNAME

    Public Structure SNAME項目
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
        Public mdecVALUE2 As Decimal
    End Structure

    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As SNAME項目

        ' Reads VALUE1 and VALUE2 of the row keyed by mudtSNAME(0); True when it is found.
        Public Function fncその他名_get() As Boolean
            Using cmd As New MySqlCommand("SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = @KAISYA AND MAIN = @MAIN AND SUB = @SUB", mcnnMate.mcnn)
                cmd.Parameters.AddWithValue("@KAISYA", mudtSNAME(0).mintKAISYA)
                cmd.Parameters.AddWithValue("@MAIN", mudtSNAME(0).mintMAIN)
                cmd.Parameters.AddWithValue("@SUB", mudtSNAME(0).mlngSUB)
                Using dr As MySqlDataReader = cmd.ExecuteReader()
                    If Not dr.Read() Then Return False
                    mudtSNAME(0).mdecVALUE1 = Convert.ToDecimal(dr(0))
                    mudtSNAME(0).mdecVALUE2 = Convert.ToDecimal(dr(1))
                End Using
            End Using
            Return True
        End Function
    End Class

End Namespace
