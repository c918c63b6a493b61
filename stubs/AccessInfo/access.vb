' Stand-in for the maker's AccessInfo library (Access database info for 001). The Access engine
' can't be had: the file named by "Data Source" in the connection string is read as an SQLite
' database through the SQLite3 ODBC driver.
Imports System.Collections
Imports System.Data.Common
Imports System.Data.Odbc
Imports CallOdbcInfoExe

Namespace AccessInfo

    Public Class access
        Private Const SqliteDriver As String = "SQLite3"

        ''' <summary>Opens the Data Source file; a missing file is refused (the driver would create it).</summary>
        Private Function open(ByVal cs As String) As OdbcConnection
            Dim b As New DbConnectionStringBuilder With {.ConnectionString = cs}
            Dim file As String = CStr(b("Data Source"))
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("データベースファイルがありません: " & file)
            Dim o As New OdbcConnectionStringBuilder With {.Driver = SqliteDriver}
            o("Database") = file
            Return OdbcCatalog.open(o.ConnectionString)
        End Function

        Public Function testConnection(ByVal cs As String) As Boolean
            Try
                open(cs).Dispose()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function getTableNameList(ByVal cs As String) As String()
            Using con As OdbcConnection = open(cs)
                Return OdbcCatalog.tableNames(con, SqliteDriver)
            End Using
        End Function

        Public Function getTableRowCount(ByVal cs As String, ByVal table As String) As Long
            Using con As OdbcConnection = open(cs)
                Return OdbcCatalog.rowCount(con, SqliteDriver, table)
            End Using
        End Function

        ''' <summary>One item per column: {name, .NET type name of its values (Int64, Double, String…)}.</summary>
        Public Function getTableColumn(ByVal cs As String, ByVal table As String) As ArrayList
            Dim cols As New ArrayList
            Using con As OdbcConnection = open(cs),
                  cmd As New OdbcCommand("SELECT * FROM " & OdbcCatalog.quoteName(table, SqliteDriver) & " WHERE 1 = 0", con),
                  r As OdbcDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To r.FieldCount - 1
                    cols.Add(New String() {r.GetName(i), r.GetFieldType(i).Name})
                Next
            End Using
            Return cols
        End Function
    End Class

End Namespace
