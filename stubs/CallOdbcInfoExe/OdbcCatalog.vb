' Part of the stand-in for the maker's CallOdbcInfoExe library (also used by the AccessInfo
' stand-in): database catalogue queries through System.Data.Odbc. Under Mono
' OdbcConnection.GetSchema throws, so tables are listed with each driver's own catalogue query,
' the driver told apart by name as clsDBScript does (SQLite, MySQL, else information_schema).
Imports System.Data.Common
Imports System.Data.Odbc

Namespace CallOdbcInfoExe

    Friend Module OdbcCatalog

        ''' <summary>
        ''' An ODBC connection string from one in OLE DB form (Provider=MSDASQL;DSN=…;User ID=…;
        ''' Password=…): the provider is dropped, User ID becomes UID and Password PWD.
        ''' </summary>
        Public Function toOdbc(ByVal cs As String) As String
            Dim src As New DbConnectionStringBuilder With {.ConnectionString = cs}
            Dim dst As New DbConnectionStringBuilder
            For Each key As String In src.Keys
                Select Case key.ToLowerInvariant()
                    Case "provider"
                    Case "user id" : dst("UID") = src(key)
                    Case "password" : dst("PWD") = src(key)
                    Case Else : dst(key) = src(key)
                End Select
            Next
            Return dst.ConnectionString
        End Function

        Public Function open(ByVal odbcCs As String) As OdbcConnection
            Dim con As New OdbcConnection(odbcCs)
            con.Open()
            Return con
        End Function

        ''' <summary>Tables and views of the database, system tables left out.</summary>
        Public Function tableNames(ByVal con As OdbcConnection, ByVal driver As String) As String()
            Dim sql As String
            If driver.IndexOf("SQLite") >= 0 Then
                sql = "SELECT name FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name"
            ElseIf driver.IndexOf("MySQL") >= 0 Then
                sql = "SHOW TABLES"
            Else
                sql = "SELECT table_name FROM information_schema.tables" &
                      " WHERE table_schema NOT IN ('pg_catalog','information_schema') ORDER BY table_name"
            End If
            Dim names As New List(Of String)
            Using cmd As New OdbcCommand(sql, con), r As OdbcDataReader = cmd.ExecuteReader()
                While r.Read()
                    names.Add(r.GetValue(0).ToString())
                End While
            End Using
            Return names.ToArray()
        End Function

        ''' <summary>A table name quoted for the driver (back quotes for MySQL, else double quotes).</summary>
        Public Function quoteName(ByVal table As String, ByVal driver As String) As String
            If driver.IndexOf("MySQL") >= 0 Then Return "`" & table.Replace("`", "``") & "`"
            Return """" & table.Replace("""", """""") & """"
        End Function

        Public Function rowCount(ByVal con As OdbcConnection, ByVal driver As String, ByVal table As String) As Long
            Using cmd As New OdbcCommand("SELECT COUNT(*) FROM " & quoteName(table, driver), con)
                Return Convert.ToInt64(cmd.ExecuteScalar())
            End Using
        End Function

    End Module

End Namespace
