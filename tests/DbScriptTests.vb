''' <summary>The database side of the data handling: generated SQL and transactions, run on an SQLite database through its DSN.</summary>
Public Class DbScriptTests
    Private ReadOnly m_odbc As New clsODBC
    Private ReadOnly m_script As New clsDBScript

    Public Sub New()
        Dim d As New TestDb(TestDb.NewFolder(), "CREATE TABLE items(id INTEGER, name TEXT, price REAL)",
                            "INSERT INTO items VALUES(1, 'apple', 120.5), (2, 'orange', 80), (3, 'apple', 150)",
                            "CREATE TABLE shops(id INTEGER PRIMARY KEY)",
                            "CREATE TABLE stock(shop INTEGER REFERENCES shops(id) DEFERRABLE INITIALLY DEFERRED)")
        m_script.setInitialize(TestDb.Dsn, "", "", "SQLite3")
    End Sub

    ''' <summary>The rows a select gives on the test database (Nothing when it fails).</summary>
    Private Function Rows(ByVal sql As String) As DataRow()
        Return m_odbc.ExecuteSql(sql, TestDb.Dsn, "", "")?.Select()
    End Function

    <Fact>
    Public Sub NotResultsAreTheComplementOfTheCondition()
        ' two conditions as the row selection joins them
        Dim cond As String = "price>100 and (name='apple')"
        Assert.Equal({2}, Rows(m_script.getFilteringScript("items", cond, False)).Select(Function(r) r("id")))
        Assert.Equal({1}, Rows(m_script.getRowNumScript("items", {"id", "name", "price"}, " rownum>1", False)).Select(Function(r) r("id")))
    End Sub

    <Fact>
    Public Sub AddedColumnHasTheGivenType()
        Assert.NotNull(Rows(m_script.getColAddScript("items", "tax", "REAL")))
        Assert.Equal("REAL", Rows("select type from pragma_table_info('items') where name = 'tax'")(0)(0))
    End Sub

    <Fact>
    Public Sub TransactionFailuresReachTheCaller()
        ' the connection is closed
        Assert.True(m_odbc.Connect(TestDb.Dsn, "", ""))
        m_odbc.Disconnect()
        Assert.ThrowsAny(Of Exception)(Sub() m_odbc.BeginTransaction())

        ' a deferred foreign key fails at commit
        Assert.True(m_odbc.Connect(TestDb.Dsn, "", ""))
        m_odbc.ExecuteSql("PRAGMA foreign_keys = ON")
        m_odbc.BeginTransaction()
        Assert.NotNull(m_odbc.ExecuteSql("INSERT INTO stock VALUES(9)"))
        Assert.ThrowsAny(Of Exception)(Sub() m_odbc.CommitTransaction())
        m_odbc.RollbackTransaction()
        m_odbc.Disconnect()
    End Sub
End Class
