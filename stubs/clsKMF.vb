' Stand-in for clsKMF, the maker's class over the customer master KMF, which is not in this source.
Imports MySqlConnector
Imports Oracle.DataAccess.Client

Namespace clsKMF

    Public Structure KMF項目
        Public mlngCD As Long
    End Structure

    Public Class mclsKMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mudtKMF(0) As KMF項目

        Public Sub sub顧客_Clear_All()
            ReDim mudtKMF(0)
        End Sub

        ' Reads the CD of the customer of company mintKaisya whose card code is lngCCD.
        Public Function fncGetByCCD(lngCCD As Long) As Boolean
            Using cmd As New MySqlCommand("SELECT CD FROM KMF WHERE KAISYA = @KAISYA AND CCD = @CCD", mcnnMate.mcnn)
                cmd.Parameters.AddWithValue("@KAISYA", mintKaisya)
                cmd.Parameters.AddWithValue("@CCD", lngCCD)
                Dim objCD As Object = cmd.ExecuteScalar()
                If objCD Is Nothing OrElse IsDBNull(objCD) Then Return False
                mudtKMF(0).mlngCD = Convert.ToInt64(objCD)
            End Using
            Return True
        End Function
    End Class

End Namespace
