' Stand-in for clsCommDB, the maker's common library, which is not in this source: it reads the
' settings file, opens the database session, reads the server's date and writes the log.
Imports System.IO
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace clsCommDB

    ' The settings file 初期設定.xml, one element a member; a member left out keeps its default.
    Public Class 初期設定
        Public Xml会社 As Integer
        Public Xml店舗 As Integer
        Public Xml名称 As String
        Public Xml端末 As Integer
        Public Xml端末名称 As String
        Public Xml担当者 As Long
        Public Xml複数起動 As Integer
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As Integer
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As Integer
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As Integer
        Public Xml担当Level As Integer
        Public XmlメンテMode As Integer
        Public Xml実行チェック As Boolean
        Public XmlSuperPassWord As Integer
        Public XmlPrintNo As Integer
        Public Xml検索 As Integer
    End Class

    Public Class mclsCommDB
        Public mstrPATH As String
        Public Xml初期設定 As New 初期設定
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer

        ' Reads 初期設定.xml from mstrPATH; False when it is missing or unreadable.
        Public Function pfc共通開始(blnLog As Boolean) As Boolean
            Try
                Using sr As New StreamReader(Path.Combine(mstrPATH, "初期設定.xml"))
                    Xml初期設定 = CType(New XmlSerializer(GetType(初期設定)).Deserialize(sr), 初期設定)
                End Using
            Catch ex As Exception
                Return False
            End Try
            If blnLog Then psbログ出力("開始")
            Return True
        End Function

        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New OracleConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
            Catch ex As Exception
                psbログ出力ERR("pfcDBOpen", "", ex)
                Return False
            End Try
            Return True
        End Function

        Public Sub pfcGetSysdate()
            Dim cmd As New OracleCommand With {.Connection = mcnnMate,
                .CommandText = "SELECT TO_CHAR(SYSDATE, 'YYYYMMDD'), TO_CHAR(SYSDATE, 'HH24MISS') FROM DUAL"}
            Using dr As OracleDataReader = cmd.ExecuteReader()
                dr.Read()
                mintSYSDATE = CInt(dr.GetString(0))
                mintSYSDATE_Time = CInt(dr.GetString(1))
            End Using
        End Sub

        ' Appends a dated line to XmlLOG in XmlLOG_PATH, taken from mstrPATH when relative.
        Public Sub psbログ出力(strMsg As String)
            Dim strFile As String = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH, Xml初期設定.XmlLOG)
            Directory.CreateDirectory(Path.GetDirectoryName(strFile))
            File.AppendAllText(strFile, Now.ToString("yyyy/MM/dd HH:mm:ss ") & strMsg & vbCrLf)
        End Sub

        Public Sub psbログ出力ERR(strPlace As String, strSQL As String, ex As Exception)
            psbログ出力("ERR " & strPlace & " " & strSQL & If(ex Is Nothing, "", " " & ex.Message))
        End Sub

        Public Sub psb共通終了()
            psbログ出力("終了")
        End Sub
    End Class

End Namespace
