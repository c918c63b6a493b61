' Stand-in for the maker's CallOdbcInfoExe library: database name, table list and row counts of an
' ODBC data source, through System.Data.Odbc (unixODBC here).
Imports System.Data.Odbc

Namespace CallOdbcInfoExe

    Public Class CallOdbcInfoExe
        Private m_vmsObj As Object
        Private m_cs As String
        Private m_driver As String
        Private m_dsn As String

        Public Sub New(ByVal vmsObj As Object, ByVal dsn As String, ByVal uid As String,
                       ByVal pswd As String, ByVal driver As String)
            m_vmsObj = vmsObj
            m_driver = If(driver, "")
            m_dsn = dsn
            Dim b As New OdbcConnectionStringBuilder With {.Dsn = dsn}
            b("UID") = uid
            b("PWD") = pswd
            m_cs = b.ConnectionString
        End Sub

        ''' <summary>
        ''' The database's name: the server's current database for MySQL, PostgreSQL and SQL Server,
        ''' else what the driver reports, or the data source name when it reports none (SQLite).
        ''' </summary>
        Public Function getDataBaseName(ByRef name As String) As Boolean
            Try
                Using con As OdbcConnection = OdbcCatalog.open(m_cs)
                    Dim sql As String = Nothing
                    If m_driver.IndexOf("MySQL") >= 0 Then
                        sql = "SELECT DATABASE()"
                    ElseIf m_driver.IndexOf("PostgreSQL") >= 0 Then
                        sql = "SELECT current_database()"
                    ElseIf m_driver.IndexOf("SQL Server") >= 0 Then
                        sql = "SELECT DB_NAME()"
                    End If
                    If sql Is Nothing Then
                        name = If(con.Database = "", m_dsn, con.Database)
                    Else
                        Using cmd As New OdbcCommand(sql, con)
                            name = cmd.ExecuteScalar().ToString()
                        End Using
                    End If
                End Using
                Return True
            Catch ex As Exception
                report(ex)
                Return False
            End Try
        End Function

        Public Function getTablesNameList(ByRef names() As String) As Boolean
            Try
                Using con As OdbcConnection = OdbcCatalog.open(m_cs)
                    names = OdbcCatalog.tableNames(con, m_driver)
                End Using
                Return True
            Catch ex As Exception
                report(ex)
                Return False
            End Try
        End Function

        ''' <summary>Whether a connection opens; cs as 001 gives it (Provider=MSDASQL;DSN=…;User ID=…;Password=…).</summary>
        Public Function testConnection(ByVal connectionString As String) As Boolean
            Try
                OdbcCatalog.open(OdbcCatalog.toOdbc(connectionString)).Dispose()
                Return True
            Catch ex As Exception
                report(ex)
                Return False
            End Try
        End Function

        ''' <summary>The table's row count, or -1 when it cannot be had.</summary>
        Public Function getTableRowCount(ByVal connectionString As String, ByVal table As String) As Long
            Try
                Using con As OdbcConnection = OdbcCatalog.open(OdbcCatalog.toOdbc(connectionString))
                    Return OdbcCatalog.rowCount(con, m_driver, table)
                End Using
            Catch ex As Exception
                report(ex)
                Return -1
            End Try
        End Function

        Private Sub report(ByVal ex As Exception)
            If m_vmsObj Is Nothing Then
                Console.Error.WriteLine(ex.Message)
            Else
                m_vmsObj.printMsgToVMS(ex.Message)
            End If
        End Sub
    End Class

End Namespace
