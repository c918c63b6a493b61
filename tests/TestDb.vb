Imports System.Data.Odbc

''' <summary>
''' An SQLite database made through the SQLite3 ODBC driver, reachable by a DSN written to the
''' file that ODBCINI names.
''' </summary>
Public Class TestDb
    Public ReadOnly Path As String
    Public Const Dsn As String = "vmstest"

    Public Sub New(ByVal folder As String, ParamArray sql() As String)
        Path = IO.Path.Combine(folder, "test.db")
        Dim ini As String = IO.Path.Combine(folder, "odbc.ini")
        IO.File.WriteAllText(ini, "[" & Dsn & "]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & Path & vbLf)
        Environment.SetEnvironmentVariable("ODBCINI", ini)
        Using cn As New OdbcConnection("Driver=SQLite3;Database=" & Path)
            cn.Open()
            For Each s As String In sql
                Using cmd As New OdbcCommand(s, cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Public Shared Function NewFolder() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "vmstest_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function
End Class
