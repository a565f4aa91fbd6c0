' Stand-in for ODP.NET (Oracle.DataAccess.Client) and the Oracle server, which cannot be had here.
' Each statement goes to MariaDB through MySqlConnector, in a session with sql_mode=ORACLE (which
' gives NVL and Oracle's DECODE), after two parts of Oracle's dialect that MariaDB rejects are
' rewritten by general rules: the ideographic space outside string literals, read by Oracle as a
' blank, and the (+) outer-join marker, "AND x = T.col(+)" against table T of the top-level FROM
' list, which becomes "LEFT JOIN table T ON (...)" after the rest of the list.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Public Property ConnectionString As String
        Friend mcnn As MySqlConnection

        Public Sub New()
        End Sub

        Public Sub New(strConnect As String)
            ConnectionString = strConnect
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnn Is Nothing Then Return ConnectionState.Closed
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            ' A second Open here replaces the MariaDB session without closing the first, whereas
            ' ODP.NET throws InvalidOperationException when the connection is already open.
            mcnn = New MySqlConnection(ConnectionString)
            mcnn.Open()
            Using cmd As New MySqlCommand("SET SESSION sql_mode = 'ORACLE'", mcnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            If mcnn IsNot Nothing Then mcnn.Close()
        End Sub
    End Class

    Public Class OracleCommand
        Public Property CommandText As String
        Public Property Connection As OracleConnection

        Private Shared ReadOnly mrgxOuter As New Regex("\s+AND\s+([\w.]+)\s*=\s*(\w+)\.(\w+)\s*\(\+\)", RegexOptions.IgnoreCase)

        Public Function ExecuteReader() As OracleDataReader
            ' ODP.NET sends CommandText to the server as written, but this stub first rewrites it
            ' with fncMariaDB. The SQL the server runs, and any error text it gives back, can
            ' therefore differ from what Oracle would see.
            Dim cmd As New MySqlCommand(fncMariaDB(CommandText), Connection.mcnn)
            Return New OracleDataReader(cmd.ExecuteReader())
        End Function

        Private Shared Function fncMariaDB(strSQL As String) As String
            strSQL = Regex.Replace(strSQL, "'[^']*'|\u3000", Function(m) If(m.Value = ChrW(&H3000), " ", m.Value))

            ' The conditions of each outer-joined alias, with the marker taken off.
            Dim dicOn As New Dictionary(Of String, List(Of String))
            For Each m As Match In mrgxOuter.Matches(strSQL)
                If Not dicOn.ContainsKey(m.Groups(2).Value) Then dicOn(m.Groups(2).Value) = New List(Of String)
                dicOn(m.Groups(2).Value).Add(m.Groups(1).Value & " = " & m.Groups(2).Value & "." & m.Groups(3).Value)
            Next
            If dicOn.Count = 0 Then Return strSQL
            strSQL = mrgxOuter.Replace(strSQL, "")

            Dim intFrom As Integer = fncTopLevel(strSQL, "\bFROM\b").First() + 4
            Dim intWhere As Integer = fncTopLevel(strSQL, "\bWHERE\b").DefaultIfEmpty(strSQL.Length).First()
            Dim strList As String = strSQL.Substring(intFrom, intWhere - intFrom)
            Dim lstItem As New List(Of String)
            Dim intStart As Integer = 0
            For Each intComma In fncTopLevel(strList, ",")
                lstItem.Add(strList.Substring(intStart, intComma - intStart))
                intStart = intComma + 1
            Next
            lstItem.Add(strList.Substring(intStart))

            Dim strJoin As String = ""
            For Each kv In dicOn
                Dim strItem As String = lstItem.First(Function(s) Regex.IsMatch(s, "^\s*\w+\s+" & kv.Key & "\s*$"))
                lstItem.Remove(strItem)
                strJoin &= " LEFT JOIN " & strItem.Trim() & " ON (" & String.Join(" AND ", kv.Value) & ") "
            Next
            Return strSQL.Substring(0, intFrom) & " (" & String.Join(",", lstItem) & ")" & strJoin & strSQL.Substring(intWhere)
        End Function

        ' Where the pattern stands outside every parenthesis and string literal.
        Private Shared Function fncTopLevel(strSQL As String, strPattern As String) As List(Of Integer)
            Return (From m As Match In Regex.Matches(strSQL, strPattern, RegexOptions.IgnoreCase)
                    Let strBefore = Regex.Replace(strSQL.Substring(0, m.Index), "'[^']*'", "")
                    Where strBefore.Count(Function(c) c = "("c) = strBefore.Count(Function(c) c = ")"c)
                    Select m.Index).ToList()
        End Function
    End Class

    ' MySqlDataReader is sealed, so this reader delegates to it.
    Public NotInheritable Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly mdr As DbDataReader

        Friend Sub New(dr As DbDataReader)
            mdr = dr
        End Sub

        Public Overrides Sub Close()
            mdr.Close()
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Return mdr.GetSchemaTable()
        End Function

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mdr.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mdr.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mdr.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mdr.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mdr.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return mdr(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return mdr(name)
            End Get
        End Property

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return mdr.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return mdr.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return mdr.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return mdr.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return mdr.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        ''' <summary>
        ''' The names come from MySqlConnector and so are MariaDB's type names, not the Oracle type
        ''' names that ODP.NET reports.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return mdr.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return mdr.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return mdr.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return mdr.GetDouble(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mdr.GetEnumerator()
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return mdr.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return mdr.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return mdr.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return mdr.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return mdr.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return mdr.GetInt64(ordinal)
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return mdr.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return mdr.GetOrdinal(name)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return mdr.GetString(ordinal)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return mdr.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Return mdr.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return mdr.IsDBNull(ordinal)
        End Function

        Public Overrides Function NextResult() As Boolean
            Return mdr.NextResult()
        End Function

        Public Overrides Function Read() As Boolean
            Return mdr.Read()
        End Function
    End Class

End Namespace
