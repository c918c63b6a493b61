''' <summary>The ODBC select add-in with the host stand-in and an SQLite database.</summary>
Public Class OdbcSelectTests
    ''' <summary>
    ''' Holds the host built by the latest Addin call, so a test can pass it to loadObject and read
    ''' its log.
    ''' </summary>
    Private m_host As Host.VmsHost

    ''' <summary>A settings input (the DB-settings icon's output, a host data file) and the add-in after initSet.</summary>
    Private Function Addin(ByVal folder As String, ByVal settings As String) As ODBCSelectTable.ODBCSelectTable
        ' The settings file is written in the folder itself, outside the host's work subfolder.
        Dim file As String = Path.Combine(folder, "settings.vdt")
        IO.File.WriteAllText(file, settings)
        m_host = New Host.VmsHost(Path.Combine(folder, "work"), 1, "odbc")
        m_host.addParent(2, "settings", file)
        Dim a As New ODBCSelectTable.ODBCSelectTable
        ' Only initSet runs here. Each test calls loadObject itself with m_host.
        a.initSet(m_host)
        Return a
    End Function

    Private Shared Function Db(ByVal folder As String) As TestDb
        ' Creates two tables: items with four columns and two rows, and shops with one column and
        ' one row.
        Return New TestDb(folder, "CREATE TABLE items(id INTEGER, name TEXT, price REAL, sold DATE)",
                          "INSERT INTO items VALUES(1, 'apple', 120.5, '2024-01-02'), (2, 'orange', 80, '2024-01-03')",
                          "CREATE TABLE shops(id INTEGER)", "INSERT INTO shops VALUES(7)")
    End Function

    <Fact>
    Public Sub OdbcSettingsListTablesAndCountRows()
        Dim d As String = TestDb.NewFolder()
        Db(d)
        ' password "pw", encrypted by the Encryption stand-in's scheme
        Dim a As ODBCSelectTable.ODBCSelectTable = Addin(d, "VAPDBImportKey,VAPDBImportValue" & vbLf & "DB種類,ODBC" & vbLf & "データソース," & TestDb.Dsn & vbLf &
                      "ユーザ名,u1" & vbLf & "暗号化パスワード,cHc=" & vbLf & "ドライバ名,SQLite3" & vbLf)
        ' loadObject has to succeed before the callDotNetDLLMethod commands below are used.
        Assert.True(a.loadObject(m_host))
        ' Each command returns an Object array, and its first element holds the result.
        Assert.Equal({"items", "shops"}, a.callDotNetDLLMethod({"getTableNameList"})(0))
        Assert.Equal(2L, a.callDotNetDLLMethod({"getTableRowCount", "items"})(0))
    End Sub

    <Fact>
    Public Sub FileSettingsGiveColumnsFromTheCache()
        Dim d As String = TestDb.NewFolder()
        ' With the Access kind, the data source is the database file's path instead of a DSN.
        Dim a As ODBCSelectTable.ODBCSelectTable = Addin(d, "VAPDBImportKey,VAPDBImportValue" & vbLf & "DB種類,Access" & vbLf & "データソース," & Db(d).Path & vbLf)
        Assert.True(a.loadObject(m_host))
        Assert.Equal({"items", "shops"}, a.callDotNetDLLMethod({"getTableNameList"})(0))

        Dim cols() As Object = a.callDotNetDLLMethod({"getColInfo", "items"})
        Assert.Equal({"id", "name", "price", "sold"}, cols(0))
        ' One type name per column, in column order. The DATE column gets the same name as the
        ' TEXT one.
        Assert.Equal({"整数", "文字列", "実数", "文字列"}, cols(1))
        ' The third element is the table's row count, 2 for items.
        Assert.Equal(2L, cols(2))
        ' A second request for the same table returns the very same array, so the column info
        ' comes from a cache.
        Assert.Same(cols, a.callDotNetDLLMethod({"getColInfo", "items"}))
        Assert.Equal(1L, a.callDotNetDLLMethod({"getTableRowCount", "shops"})(0))

        ' An unknown command returns {0} rather than failing.
        Assert.Equal({0}, a.callDotNetDLLMethod({"noSuchCommand"}))
    End Sub

    <Fact>
    Public Sub RunDllReportsAnImportThatDidNotRun()
        Dim d As String = TestDb.NewFolder()
        Dim a As ODBCSelectTable.ODBCSelectTable = Addin(d, "VAPDBImportKey,VAPDBImportValue" & vbLf & "DB種類,Access" & vbLf & "データソース," & Db(d).Path & vbLf)
        Assert.True(a.loadObject(m_host))
        ' the import server is watched through a Windows call, which Mono does not have
        Assert.Equal({False}, a.callDotNetDLLMethod({"runDll", "True"}))
    End Sub

    <Fact>
    Public Sub OtherInputIsRefused()
        ' The header is not VAPDBImportKey,VAPDBImportValue, so this input is not a DB settings
        ' result.
        Dim a As ODBCSelectTable.ODBCSelectTable = Addin(TestDb.NewFolder(), "id,name" & vbLf & "1,apple" & vbLf)
        Assert.False(a.loadObject(m_host))
        Assert.Contains("ODBCSettingアイコンの結果を入力としてください", File.ReadAllText(m_host.LogFile))
    End Sub
End Class
