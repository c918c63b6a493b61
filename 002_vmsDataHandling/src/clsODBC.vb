' Wraps one ODBC connection and an optional transaction. Each public query method opens the
' connection through Connect, does its schema lookup or SQL, and closes it again in a Finally
' block. The connection and transaction sit in fields, so the ExecuteSql overload without
' connection arguments runs on whatever Connect and BeginTransaction left open. Failures come back
' as Nothing or False, except in BeginTransaction and CommitTransaction, which rethrow.
Imports System.Data.Odbc

''' <summary>
'''  Obdc関連関数群
''' </summary>
Public Class clsODBC

    ''' <summary>
    ''' Shared by every method; Disconnect only closes it, so Connect reuses the same object unless
    ''' closing failed, which sets it to Nothing.
    ''' </summary>
    Private _con As OdbcConnection = Nothing  'DB Connection
    ''' <summary>
    ''' Passed to every command built here; Nothing when no transaction is pending, and set back to
    ''' Nothing by commit or rollback.
    ''' </summary>
    Private _trn As OdbcTransaction = Nothing 'Transaction
    'データベース接続設定作成
    Private Function makeConnectionString(ByVal dsn As String, _
                                          ByVal uid As String, _
                                          ByVal pas As String, _
                                          Optional ByVal tot As Integer = 15) As String
        ' Builds the pairs in order with a leading semicolon, e.g. dsn "A", uid "u", pas "p", tot
        ' 15 give ";DSN=A;UID=u;PWD=p;Connect Timeout=15;"; a negative tot leaves the timeout out.
        Dim ss As String = ""

        ss = ss & ";DSN=" & dsn
        ss = ss & ";UID=" & uid
        ss = ss & ";PWD=" & pas
        If tot > -1 Then ss = ss & ";Connect Timeout=" & tot.ToString
        ss = ss & ";"

        Return ss
    End Function

    'テーブル名のみの取得
    Private Function getTableOnlyNameList(ByVal dsn As String, ByVal uid As String, ByVal pas As String, _
                                          Optional ByVal tot As Integer = 15) As String()
        Try
            If Connect(dsn, uid, pas, tot) = False Then Return Nothing

            Dim dtblSch As New DataTable

            dtblSch = _con.GetSchema("Tables")
            If dtblSch.Rows.Count < 1 Then Return Nothing

            ' VB sizes the array by upper bound, so it has one slot more than there are rows;
            ' system tables are skipped and every slot after the last kept name stays Nothing.
            Dim ss(dtblSch.Rows.Count) As String

            Dim ii As Integer, iii As Integer = 0

            For ii = 0 To dtblSch.Rows.Count - 1
                If dtblSch.Rows(ii).Item("TABLE_TYPE").Equals("SYSTEM TABLE") = False Then
                    ss(iii) = CStr(dtblSch.Rows(ii).Item("TABLE_NAME"))
                    iii = iii + 1
                End If
            Next ii

            Return ss

        Catch ex As Exception
            Return Nothing
        Finally
            Disconnect()
        End Try

    End Function
    'ビュー名のみの取得
    Private Function getViewOnlyNameList(ByVal dsn As String, ByVal uid As String, ByVal pas As String, _
                                          Optional ByVal tot As Integer = 15) As String()
        Try
            If Connect(dsn, uid, pas, tot) = False Then Return Nothing

            Dim dtblSch As New DataTable

            dtblSch = _con.GetSchema("Views")
            If dtblSch.Rows.Count < 1 Then Return Nothing

            Dim ss(dtblSch.Rows.Count) As String

            Dim ii As Integer, iii As Integer = 0

            For ii = 0 To dtblSch.Rows.Count - 1
                If dtblSch.Rows(ii).Item("TABLE_TYPE").Equals("SYSTEM TABLE") = False Then
                    ss(iii) = CStr(dtblSch.Rows(ii).Item("TABLE_NAME"))
                    iii = iii + 1
                End If
            Next ii

            Return ss

        Catch ex As Exception
            Return Nothing
        Finally
            Disconnect()
        End Try

    End Function
    '接続
    Public Function Connect(ByVal dsn As String, ByVal uid As String, ByVal pas As String, _
                           Optional ByVal tot As Integer = 15) As Boolean
        Try
            ' The connection string is only set while the connection is not open, so a call on an
            ' already open connection keeps its current DSN and ignores the arguments.
            If _con Is Nothing Then _con = New OdbcConnection
            If _con.State <> ConnectionState.Open Then
                _con.ConnectionString = makeConnectionString(dsn, uid, pas, tot)
                _con.Open()
            End If

            Return True

        Catch ex As Exception
            If _con.State = ConnectionState.Open Then Disconnect()
            Return False
        End Try
    End Function
    '切断
    Public Sub Disconnect()
        Try
            If _con Is Nothing Then Exit Sub
            _con.Close()
        Catch ex As Exception
            _con = Nothing
        End Try
    End Sub
    'データベース名の取得
    Public Function getDBName(ByVal dsn As String, ByVal uid As String, ByVal pas As String, _
                              Optional ByVal tot As Integer = 15) As String
        Try
            If Connect(dsn, uid, pas, tot) = False Then Return Nothing

            ' Falls back to the data source name when the driver reports no database name.
            Dim ss As String = _con.Database
            If ss = "" Then ss = _con.DataSource
            Return ss
        Catch ex As Exception
            Return Nothing
        Finally
            Disconnect()
        End Try
    End Function
    'テーブル種別の取得
    Public Function getTableType(ByVal tblname As String, ByVal dsn As String, ByVal uid As String, _
                                 ByVal pas As String, Optional ByVal tot As Integer = 15) As String
        Try
            If Connect(dsn, uid, pas, tot) = False Then Return Nothing

            ' Only the part after the last dot is compared, e.g. "dbo.Orders" is looked up as
            ' "Orders".
            Dim s As String() = Split(tblname, ".")
            Dim lst As String()

            ' Each list helper closes the connection in its Finally, so the view lookup reopens
            ' it; if a helper returns Nothing, Array.IndexOf throws and the Catch returns Nothing.
            lst = getTableOnlyNameList(dsn, uid, pas, tot)
            ' The codes come back as the strings "2" and "3" because the function returns String.
            If Array.IndexOf(lst, s(s.Length - 1)) >= 0 Then Return 2 ' 2 = Table
            lst = getViewOnlyNameList(dsn, uid, pas, tot)
            If Array.IndexOf(lst, s(s.Length - 1)) >= 0 Then Return 3 ' 3 = View

            Return Nothing

        Catch ex As Exception
            Return Nothing

        Finally
            Disconnect()
        End Try

    End Function
    'テーブル等のカラム情報の取得
    Public Function getTableColumnInfo(ByVal tblname As String, _
                                       ByVal dsn As String, ByVal uid As String, ByVal pas As String, _
                                       Optional ByVal tot As Integer = 15) As DataTable
        Try
            If Connect(dsn, uid, pas, tot) = False Then Return Nothing

            Dim s As String() = Split(tblname, ".")
            ' The Columns restrictions are catalog, schema, table and column; only the table slot
            ' is set, so same-named tables in other schemas also match.
            Dim f() As String = {Nothing, Nothing, Nothing, Nothing}
            Dim d As DataTable

            f(2) = s(s.Length - 1)
            d = _con.GetSchema("Columns", f)

            Return d

        Catch ex As Exception
            Return Nothing

        Finally
            Disconnect()
        End Try

    End Function


    Public Function ExecuteSql(ByVal sql As String, _
                               Optional ByVal tot As Integer = 15) As DataTable
        Dim adp As OdbcDataAdapter
        Dim dtbl As New DataTable
        Dim cmd As OdbcCommand

        ' Uses the connection and transaction left by Connect and BeginTransaction and does not
        ' close on success, so several statements can share one transaction.
        cmd = New OdbcCommand(sql, _con, _trn)
        adp = New OdbcDataAdapter(cmd)

        Try
            If tot > -1 Then cmd.CommandTimeout = tot
            adp.Fill(dtbl)
            Return dtbl
        Catch ex As Exception
            If _con.State = ConnectionState.Open Then Disconnect()
            dtbl = Nothing
            Return dtbl
        Finally
            adp.Dispose()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' SQL 実行
    ''' </summary>
    ''' <param name="sql">SQL</param>
    ''' <param name="tot">Timeout(sec)</param>
    Public Function ExecuteSql(ByVal sql As String, _
                               ByVal dsn As String, ByVal uid As String, ByVal pas As String, _
                               Optional ByVal tot As Integer = 15) As DataTable
        Dim adp As OdbcDataAdapter = Nothing
        Dim dtbl As DataTable
        Dim cmd As OdbcCommand = Nothing

        Try
            ' An already open connection is reused with these arguments ignored; the Finally
            ' closes it either way.
            If Connect(dsn, uid, pas, tot) = False Then Return Nothing

            cmd = New OdbcCommand(sql, _con, _trn)
            If tot > -1 Then cmd.CommandTimeout = tot
            adp = New OdbcDataAdapter(cmd)
            dtbl = New DataTable
            adp.Fill(dtbl)

            Return dtbl

        Catch ex As Exception
            Return Nothing

        Finally

            If adp IsNot Nothing Then adp.Dispose()
            If cmd IsNot Nothing Then cmd.Dispose()
            Disconnect()
        End Try

    End Function

    'トランザクション開始
    Public Sub BeginTransaction()
        Try
            ' Needs an open connection and no pending transaction; a failure is passed to the
            ' caller, and _trn keeps its previous value.
            _trn = _con.BeginTransaction()
        Catch ex As Exception
            Throw
        End Try
    End Sub
    'トランザクション終了
    Public Sub CommitTransaction()
        Try
            If _trn IsNot Nothing Then _trn.Commit()
            _trn = Nothing
        Catch ex As Exception
            ' A failed Commit is passed to the caller, and _trn is kept so that it can be rolled
            ' back.
            Throw
        End Try

    End Sub
    'トランザクション無効
    Public Sub RollbackTransaction()
        Try
            ' Rollback errors are swallowed, and the Finally clears _trn in every case so a new
            ' transaction can begin.
            If _trn IsNot Nothing Then _trn.Rollback()
        Catch ex As Exception
        Finally
            _trn = Nothing
        End Try
    End Sub

End Class
