Option Explicit On
Imports System.Collections.Specialized
Imports CallOdbcInfoExe

Public Class clsDBScript
    ''' <summary>
    ''' Connection settings are stored by setInitialize and read back by getDBInfo. DBDriver is the
    ''' string that every dialect branch below searches, so it must be set before any of those
    ''' methods run, because IndexOf on Nothing throws.
    ''' </summary>
    Private DBDSN As String = Nothing
    Private DBUserName As String = Nothing
    Private DBPassword As String = Nothing
    Private DBDriver As String = Nothing
    ''' <summary>
    ''' These are marker substrings looked for inside DBDriver. Each Select Case True below takes
    ''' the first case whose marker occurs, so the case order decides the dialect when a driver name
    ''' contains more than one marker. The HANA family is recognized by the marker "HDB".
    ''' </summary>
    Private Access As String = "Access"
    Private SQLServer As String = "SQL Server"
    Private MySQL As String = "MySQL"
    Private Oracle As String = "Oracle"
    Private DB2 As String = "DB2"
    Private PostgreSQL As String = "PostgreSQL"
    Private Redshift As String = "Redshift"
    Private Hana As String = "HDB"
    Private SQLite As String = "SQLite"

    ''' <summary>
    ''' Both helpers are created in setInitialize. ODBC supplies column metadata to
    ''' getDataSheetInfo, and ODBCInfoExe supplies database and table names.
    ''' </summary>
    Private ODBC As clsODBC
    Private ODBCInfoExe As CallOdbcInfoExe.CallOdbcInfoExe
    ''' <summary>
    ''' Shift_JIS is used both to write the generated scripts and to read the CSV results back, so
    ''' both halves of the round trip decode Japanese text the same way.
    ''' </summary>
    Private SJISencode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
    ''' <summary>
    ''' Number of sample rows fetched in getDataSheetInfo for column type inference.
    ''' </summary>
    Private searchRow As Integer = 100
    ''' <summary>
    ''' These are parallel lists indexed by colTypeIndex: 0 gives 2 and "int", 1 gives 3 and "dbl",
    ''' and 2 gives 1 and "str". The integer list is filled from strings that are converted
    ''' implicitly to Integer.
    ''' </summary>
    Private cTypeInteger As List(Of Integer) = New List(Of Integer)({"2", "3", "1"})
    Private cTypeString As List(Of String) = New List(Of String)({"int", "dbl", "str"})

    ''' <summary>
    ''' Returns a query whose single column dbname holds the current database name. DB2, Redshift,
    ''' HDB and SQLite get Nothing, and a driver matching none of the listed markers, Access
    ''' included, gets the db_name() form.
    ''' </summary>
    Private Function getDBScript() As String
        Dim dbScript As String
        Select Case True
            'データベース名を取得するクエリー
            Case (DBDriver.IndexOf(SQLServer) >= 0)
                dbScript = "select db_name() as dbname" '取得列:dbname
            Case (DBDriver.IndexOf(MySQL) >= 0)
                dbScript = "select database() as dbname" '取得列:dbname
            Case (DBDriver.IndexOf(Oracle) >= 0)
                dbScript = "select sys_context('userenv','DB_NAME') as dbname from dual" '取得列:dbname
            Case (DBDriver.IndexOf(DB2) >= 0)
                dbScript = Nothing
            Case (DBDriver.IndexOf(PostgreSQL) >= 0)
                dbScript = "select current_database() as dbname" '取得列:dbname
            Case (DBDriver.IndexOf(Redshift) >= 0)
                dbScript = Nothing
            Case (DBDriver.IndexOf(Hana) >= 0)
                dbScript = Nothing
            Case (DBDriver.IndexOf(SQLite) >= 0)
                dbScript = Nothing
            Case Else
                dbScript = "select db_name() as dbname" '取得列:dbname
        End Select
        Return dbScript
    End Function

    ''' <summary>
    ''' Builds the table-listing query. For Oracle, oname prefixes each name with its owner and a
    ''' dot, and mine restricts rows to the owner equal to the upper-cased login name, since Oracle
    ''' stores unquoted names in upper case.
    ''' </summary>
    Private Function getTablesScript(ByVal oname As Boolean, ByVal mine As Boolean) As String
        Dim sql As String
        Dim owner As String
        Dim tableOwner As String

        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)               'Access
                ' Access rows come from MsysObjects with system names beginning with Msys filtered
                ' out, sorted by name.
                sql = "select Name from MsysObjects where left([Name], 4) <> 'Msys' order by Name" '取得列:Name
            Case (DBDriver.IndexOf(SQLServer) >= 0)            'SQLServer
                sql = "select xtype from sysobjects where xtype='U' or xtype='V'" '取得列:xtype
            Case (DBDriver.IndexOf(MySQL) >= 0)                'MySQL
                sql = "show tables"
            Case (DBDriver.IndexOf(Oracle) >= 0)               'Oracle
                If oname Then
                    sql = "select owner || '.' || table_name as name from all_tables" '取得列:Name
                Else
                    sql = "select table_name as name from all_tables" '取得列:Name
                End If
                If mine Then
                    owner = DBUserName.ToUpper
                    sql = sql & " where owner=" & squote(owner)
                End If
            Case (DBDriver.IndexOf(DB2) >= 0)                  'DB2
                sql = "select tabname as name from syscat.tables"                  '取得列:name
            Case (DBDriver.IndexOf(PostgreSQL) >= 0)           'PostgreSQL
                sql = "select tablename as name from pg_tables where schemaname='public ' " &
                      "union select viewname as name from pg_views where schemaname='public'" '取得列:tablename
            Case (DBDriver.IndexOf(Redshift) >= 0)             'Redshift
                sql = "select distinct tablename as name from pg_table_def where schemaname='public' and tablename not like '%_pkey'" '取得列:tablename
            Case (DBDriver.IndexOf(Hana) >= 0)                 'Hana
                tableOwner = DBUserName.ToUpper
                sql = "select object_type from objects where schema_name=" & squote(tableOwner) & " and (object_type='TABLE' or object_type='VIEW') and object_name not like 'SYS_%'"
            Case (DBDriver.IndexOf(SQLite) >= 0)                 'SQLite
                sql = "select name from sqlite_master" '取得列:Name
            Case Else
                sql = "select name from sys.tables" '取得列:Name
        End Select
        Return sql
    End Function

    ''' <summary>
    ''' Builds the query whose first cell getKind normalizes into table, view or other. The
    ''' per-dialect codes noted in the trailing comments are the values that getKind's Select Case
    ''' matches after trimming and upper-casing.
    ''' </summary>
    Private Function getKindQuery(ByVal objname As String) As String
        Dim dbname As String = getDBName(objname)
        Dim name As String = getResultName(objname)
        Dim query As String

        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)               'Access
                query = "select type from MsysObjects where left([Name], 4) <> 'Msys'" '取得列:Type, 1:テーブル, 5：ビュー
            Case (DBDriver.IndexOf(SQLServer) >= 0)            'SQLServer
                query = "select xtype from sysobjects where (xtype='U' or xtype='V') and name=" & squote(name) '取得列:Xtype, U:テーブル, V:ビュー
            Case (DBDriver.IndexOf(MySQL) >= 0)                'MySQL
                ' MySQL filters on the schema part obtained from objname through getDBName, not on
                ' the object name itself.
                query = "select table_type from information_schema.tables where table_schema=" & squote(dbname) '取得列:table_type, BASE TABLE:テーブル, VIEW:ビュー
            Case (DBDriver.IndexOf(Oracle) >= 0)               'Oracle
                Dim uname As String
                uname = getResultName(name).ToUpper
                query = "select object_type from all_objects where object_name=" & squote(uname)  'object_type, TABLE:テーブル, VIEW:ビュー
            Case (DBDriver.IndexOf(DB2) >= 0)                  'DB2
                query = "select type as type from syscat.tables"
            Case (DBDriver.IndexOf(PostgreSQL) >= 0)           'PostgreSQL
                query = "select 'TABLE' as type from pg_tables where schemaname='public' and " &
                        "tablename=" & squote(name) & " union select 'VIEW' as type from pg_views where schemaname='public' and" &
                        " viewname=" & squote(name)
            Case (DBDriver.IndexOf(Redshift) >= 0)             'Redshift
                ' Redshift reports VIEW when any pg_views row carries the name and TABLE
                ' otherwise. distinct collapses the per-column rows of pg_table_def into one.
                query = "select distinct (case when exists (select * from pg_views where " &
                        "viewname=" & squote(name) & ") then 'VIEW' else 'TABLE' end) as type from pg_table_def " &
                        "where tablename=" & squote(name)
            Case (DBDriver.IndexOf(Hana) >= 0)                  'Hana
                Dim schemaName As String
                schemaName = DBUserName.ToUpper
                query = "select object_type from objects where schema_name=" & squote(schemaName) &
                        " and object_name=" & squote(name) '取得列:object_type, TABLE:テーブル, VIEW:ビュー
            Case (DBDriver.IndexOf(SQLite) >= 0)               'SQLite
                query = "select type from sqlite_master" '取得列:type, table:テーブル, view:ビュー

            Case Else
                query = "select xtype from sysobjects where name = '" & name & "'" '取得列:Xtype, U:テーブル, V:ビュー
        End Select
        Return query
    End Function

    ''' <summary>
    ''' Builds the select for an object's rows. A row of zero or below, including the default -1,
    ''' returns every row, while a positive row picks the dialect's row-limiting syntax. Example:
    ''' Oracle, objname resolving to "sales", row 100 gives "select * from SALES where rownum &lt;=
    ''' 100".
    ''' </summary>
    Public Function getDataQuery(ByVal objname As String, Optional ByVal row As Integer = -1) As String
        Dim query As String
        Dim name As String
        name = getResultName(objname)
        query = "select * from " & name
        If row > 0 Then
            Select Case True
                ' Access, SQL Server and Redshift share the top form, MySQL and SQLite share
                ' limit, and PostgreSQL adds offset 0 before its limit.
                Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0),
                     (DBDriver.IndexOf(Redshift) >= 0)
                    query = "select top " & row.ToString & " * from " & name
                Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                    query = "select * from " & name & " limit " & row.ToString
                ' Oracle and Hana upper-case the table name to match the upper-case form these
                ' databases keep for unquoted identifiers.
                Case (DBDriver.IndexOf(Oracle) >= 0)
                    name = name.ToUpper
                    query = "select * from " & name & " where rownum <= " & row.ToString
                Case (DBDriver.IndexOf(DB2) >= 0)
                    query = "select * from " & name & " fetch first " & row.ToString & " rows only"
                Case (DBDriver.IndexOf(PostgreSQL) >= 0)
                    query = "select * from " & name & " offset 0 limit " & row.ToString
                Case (DBDriver.IndexOf(Hana) >= 0)
                    name = name.ToUpper
                    query = "select top " & row.ToString & " * from " & name
                Case Else
                    query = "select top " & CStr(row) & " * from " & name
            End Select
        End If
        Return query
    End Function

    ''' <summary>
    ''' Row-count query. The result column is aliased cnt, and callers read only the first cell of
    ''' the first row.
    ''' </summary>
    Private Function getNRow(ByVal objname As String) As String
        Dim query As String
        Dim name As String
        name = getResultName(objname)
        query = "select count(*) as cnt from " & name '取得列名:cnt
        Return query
    End Function

    'Distinct句を返す関数
    '使い道：　「Distinct」で重複のないレコードの値を返し、横棒グラフや縦棒グラフなどの「値の種類」であるデータを確認
    Private Function getColStrInfo(ByVal objname As String, ByVal colname As String, ByVal maxRow As Short) As String
        Dim query As String
        Dim name As String
        name = getResultName(objname)
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)
                query = "select top " & maxRow.ToString & " * from ( select distinct " & colname & " from " & name & " )"
            Case (DBDriver.IndexOf(SQLServer) >= 0)
                query = "select top " & maxRow.ToString & " * from ( select distinct " & colname & " from " & name & " ) as DTABLE"
            Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                query = "select distinct " & colname & " from " & name & " limit " & maxRow.ToString
            Case (DBDriver.IndexOf(Oracle) >= 0)
                name = name.ToUpper
                query = "select * from ( select distinct """ & colname & """ from " & name & " ) DTABLE where rownum <= " & maxRow.ToString
            Case (DBDriver.IndexOf(DB2) >= 0)
                query = "select * from ( select distinct " & colname & " from " & name & " ) fetch first " & maxRow.ToString & " rows only"
            Case (DBDriver.IndexOf(PostgreSQL) >= 0)
                query = "select * from ( select distinct " & colname & " from " & name & " ) as DTABLE offset 0 limit " & maxRow.ToString
            Case (DBDriver.IndexOf(Redshift) >= 0)
                query = "select top " & maxRow.ToString & " * from ( select distinct " & colname & " from " & name & " order by 1 )"
            Case (DBDriver.IndexOf(Hana) >= 0)
                name = name.ToUpper
                ' Hana places top before distinct in a single select and passes the column through
                ' quote instead of using a subquery.
                query = "select top " & maxRow.ToString & " distinct " & quote(colname) & " from " & name
            Case Else
                query = "select top " & maxRow.ToString & " * from ( select distinct " & colname & " from " & name & " ) as DTABLE"
        End Select
        Return query
    End Function

    'データセットの文字列配列及び要素数を取得するクエリ
    Private Function getDsColStringsAndCount(ByVal objname As String, ByVal colname As String, ByVal maxRow As Short) As String
        Dim query As String
        Dim name As String
        name = getResultName(objname)
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0),
                 (DBDriver.IndexOf(Redshift) >= 0)
                query = "select top " & maxRow.ToString & " " & colname & ", count(" & colname & ") as cnt from " & name & " group by " & colname
            Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                query = "select " & colname & ", count(" & colname & ") as cnt from " & name & " group by " & colname & " limit " & maxRow.ToString
            Case (DBDriver.IndexOf(Oracle) >= 0)
                name = name.ToUpper
                query = "select * from (select """ & colname & """, count(""" & colname & """) as cnt from " & name & " group by """ & colname & """) DTABLE where rownum <= " & maxRow.ToString
            Case (DBDriver.IndexOf(DB2) >= 0)
                query = "select " & colname & ", count(" & colname & ") as cnt from " & name & " fetch first " & maxRow.ToString & " rows only"
            Case (DBDriver.IndexOf(PostgreSQL) >= 0)
                query = "select " & colname & ", count(" & colname & ") as cnt from " & name & " group by " & colname & " offset 0 limit " & maxRow.ToString
            Case (DBDriver.IndexOf(Hana) >= 0)
                name = name.ToUpper
                query = "select top " & maxRow.ToString & " " & quote(colname) & ", count(" & quote(colname) & ") as cnt from " & name & " group by " & quote(colname)
            Case Else
                query = "select top " & maxRow.ToString & " " & colname & ", count(" & colname & ") as cnt from " & name & " group by " & colname
        End Select
        Return query
    End Function

    'データセットの最大、最小、平均値を取得するクエリー
    Private Function getDsRangeInfo(ByVal objname As String, ByVal colname As String) As String
        Dim query As String
        Dim name As String
        name = getResultName(objname)
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(MySQL) >= 0),
                 (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0),
                 (DBDriver.IndexOf(SQLite) >= 0)
                query = "select MIN(" & colname & ") as Min, AVG(" & colname & ") as Avg, MAX(" & colname &
                        ") as Max from " & name
            Case (DBDriver.IndexOf(Oracle) >= 0), (DBDriver.IndexOf(Hana) >= 0)
                name = name.ToUpper
                query = "select min(" & quote(colname) & ") as Min, avg(" & quote(colname) & ") as Avg, max(" & quote(colname) & ") as Max from " & name
            Case Else
                query = "select MIN(" & colname & ") as Min, AVG(" & colname & ") as Avg, MAX(" & colname &
                        ") as Max from " & name
        End Select
        Return query
    End Function

    'テーブル（ビュー）削除クエリー
    Private Function getDeleteTblScript(ByVal tblname As String) As String
        Dim query As String
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)
                query = "drop table " & tblname
            Case (DBDriver.IndexOf(SQLServer) >= 0)
                query = "if exists (select * from sysobjects where id = object_id(N'" & tblname & "')) drop table " & tblname
            Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(Redshift) >= 0),
                 (DBDriver.IndexOf(SQLite) >= 0)
                query = "drop table if exists " & tblname
            Case (DBDriver.IndexOf(Oracle) >= 0)
                tblname = tblname.ToUpper
                query = "drop table " & tblname
            Case (DBDriver.IndexOf(DB2) >= 0)
                query = "if exists (select tabname from syscat.tables where type = 'T' and tabschema = 'myschema' and tabname = " & quote(tblname) & ") then drop table myshema." & tblname & "; end if"
            Case (DBDriver.IndexOf(Hana) >= 0)
                tblname = tblname.ToUpper
                query = "drop table " & tblname
            Case Else
                query = "if exists (select * from sysobjects where id = object_id(N'" & tblname & "')) drop table " & tblname
        End Select
        Return query
    End Function
    ''' <summary>
    ''' Same dialect split as getDeleteTblScript, but dropping a view.
    ''' </summary>
    Private Function getDeleteViewScript(ByVal tblname As String) As String 'スクリプト表示が必要
        Dim query As String
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)
                query = "drop view " & tblname
            Case (DBDriver.IndexOf(SQLServer) >= 0)
                query = "if exists (select * from sysobjects where id = object_id(N'" & tblname & "')) drop view " & tblname
            Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(Redshift) >= 0),
                 (DBDriver.IndexOf(SQLite) >= 0)
                query = "drop view if exists " & tblname
            Case (DBDriver.IndexOf(Oracle) >= 0)
                tblname = tblname.ToUpper
                query = "drop view " & tblname
            Case (DBDriver.IndexOf(DB2) >= 0)
                query = "if exists (select viewname from syscat.views where tabschema = 'myschema' and viewname = " & quote(tblname) & ") then drop view myshema." & tblname & "; end if"
            Case (DBDriver.IndexOf(Hana) >= 0)
                tblname = tblname.ToUpper
                query = "drop view " & tblname
            Case Else
                query = "if exists (select * from sysobjects where id = object_id(N'" & tblname & "')) drop view " & tblname
        End Select
        Return query
    End Function
    '行番号スクリプト取得(指定のテーブルを分割する際に必要となるスクリプト)
    Private Function getRowNumScript(ByVal tblname As String, ByVal colname As String) As String
        Dim query As String
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0) '2014.02.28　未対応
                query = ""
            Case (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(Redshift) >= 0) 'OK Redshift対応
                query = "select row_number() over(order by " & colname & ") as rownum,* from " & tblname '列名:rownum
            Case (DBDriver.IndexOf(MySQL) >= 0) 'テスト未
                ' MySQL numbers rows with the user variable @i, which is reset to 0 by the one-row
                ' derived table dummy placed before the table in the from list.
                query = "select @i:=@i+1 as rownum," & tblname & ".* from (select @i:=0) as dummy," & tblname
            Case (DBDriver.IndexOf(Oracle) >= 0)
                tblname = tblname.ToUpper()
                query = "select rownum," & tblname & ".* from " & tblname
            Case (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0)
                query = "select row_number() over() as rownum,* from " & tblname '列名:rownum
            Case (DBDriver.IndexOf(Hana) >= 0)
                tblname = tblname.ToUpper()
                query = "select row_number() over(order by " & colname & ") as rownum,* from " & tblname
            Case (DBDriver.IndexOf(SQLite) >= 0)
                query = "select rowid as rownum,* from " & tblname
            Case Else
                query = "select row_number() over(order by " & colname & ") as rownum,* from " & tblname
        End Select
        Return query
    End Function
    'テーブルモデル作成メソッド用
    '新しい列の型を検索し、戻り値として型関連項目を上下参照形式にて返す
    '引数１：テーブル　　　引数２：データ対象列　　　引数３：検索開始用インデックス(最初に呼ばれる場合は0)
    '引数４：型整数項目　　引数５：型名称
    Private Sub getVAPColumnTypeFromValue(table As System.Data.DataTable, ByVal colIdx As Integer, ByRef colTypeIndex As Integer, ByRef num As Short, ByRef colType As String)
        Dim intNum As Integer
        Dim dblNum As Double
        For rowIdx As Integer = 0 To table.Rows.Count - 1
            Dim cell As Object = table.Rows(rowIdx)(colIdx)
            ' Null cells carry no type evidence, so a column that is entirely null stays at index
            ' 0 and is reported as int.
            If cell.Equals(DBNull.Value) Then Continue For

            If colTypeIndex = 0 Then
                If Not Integer.TryParse(cell, intNum) Then
                    '数値判定with型　整数　⇒　失敗
                    colTypeIndex += 1
                    ' On the first non-integer cell the index moves to 1, and the recursive call
                    ' rescans the column from its first row, now testing doubles. The ByRef index
                    ' comes back updated, so this loop stops. Example: for the values "1", "2.5",
                    ' "x", the cell "2.5" fails the integer test; the rescan accepts "1" and "2.5"
                    ' as doubles, "x" fails, and the index ends at 2.
                    getVAPColumnTypeFromValue(table, colIdx, colTypeIndex, num, colType)
                    Exit For
                End If
            ElseIf colTypeIndex = 1 Then
                If Not Double.TryParse(cell, dblNum) Then
                    '数値判定with型　浮動小数　⇒　失敗
                    colTypeIndex += 1
                    ' Strings accept any value, so once the index reaches 2 no further cell is
                    ' tested.
                    Exit For
                End If
            End If
        Next
        ' This also runs after a recursive call returns. The ByRef index already holds the final
        ' value, so the outputs equal those the inner call wrote. Example: the "1", "2.5", "x"
        ' column ends with num 1 and colType "str".
        num = cTypeInteger(colTypeIndex)
        colType = cTypeString(colTypeIndex)
    End Sub

    'csvファイル⇒System.Data.DataTable
    Public Function csvToDatatable(ByVal filename As String, Optional ByVal separator As String = ",")
        Dim dt As New System.Data.DataTable()
        Dim isTitle As Boolean = True
        '日本語が読み込みないため
        If System.IO.File.Exists(filename) Then
            Using stream As New System.IO.StreamReader(filename, SJISencode)
                While Not stream.EndOfStream
                    If (isTitle = True) Then
                        isTitle = False

                        ' Header fields become column names unchanged; a duplicate name makes
                        ' Columns.Add throw.
                        Dim colTitle As Object = stream.ReadLine().Split(separator)
                        For Each col As Object In colTitle
                            dt.Columns.Add(New DataColumn(CStr(col), GetType(String)))
                        Next
                        Continue While
                    End If
                    ' データ
                    Dim line As String = stream.ReadLine()
                    Dim row As String() = line.Split(separator)
                    ' Each line's fields fill the columns in order. A line with fewer fields
                    ' leaves the remaining columns empty, and a line with more fields than columns
                    ' makes Rows.Add throw.
                    dt.Rows.Add(row.ToArray())
                End While
            End Using
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Runs a query through the external script runner and returns its result as a DataTable. It
    ''' returns Nothing when the script fails to run, produces no result file, or anything throws.
    ''' Callers either test for Nothing or let the resulting exception fall into their own Catch.
    ''' </summary>
    Private Function executeSqlOnVAP(ByVal sql As String) As System.Data.DataTable
        Dim dt As New System.Data.DataTable
        Try
            Dim vapTXT As String
            Dim def As String = getDefScript()
            Dim reFn As String = m_vmsObj.getOneTempFile() & ".csv"
            Dim MyScriptFn As String = m_vmsObj.getOneTempFile

            ' The XML literal serves as a text buffer: each Add appends a text node, and Value
            ' joins them. The resulting script holds the def connection line, then the SQL between
            ' sqlScript=#begin and #end;, then a run_sql_on_db call storing into result, and
            ' finally a dump_to_file call writing result to reFn when it is not null.
            With <VAPScript/>
                .Add(def)
                .Add(vbLf + "sqlScript=#begin" & vbLf)
                .Add(sql)
                .Add(vbLf & "#end;" & vbLf &
                    "run_sql_on_db(def, sqlScript, ?result);" & vbLf &
                    "if(not is.null(result)){dump_to_file(result, """)
                .Add(reFn)
                .Add(""" );}" & vbLf)
                vapTXT = .Value
            End With
            ' The script is written with the same Shift_JIS encoding that csvToDatatable later
            ' uses to read the result file.
            My.Computer.FileSystem.WriteAllText(MyScriptFn, vapTXT, False, SJISencode)
            If Not m_vmsObj.runMyScript(MyScriptFn, "") Then
                Return Nothing
            End If
            '201603
            If Not (IO.File.Exists(reFn)) Then '結果ファイルがなければ終了
                Return Nothing
            End If
            ' Every value in the returned table is a String, so callers convert cells themselves.
            dt = csvToDatatable(reFn)

        Catch ex As Exception
            Return Nothing
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Uses the same script shape as executeSqlOnVAP but captures no result. True means only that
    ''' the script ran, not that the statement changed anything.
    ''' </summary>
    Private Function executeSqlNoResultOnVAP(ByVal sql As String) As Boolean
        Try
            Dim vapTXT As String
            Dim def As String = getDefScript()
            Dim reFn As String = m_vmsObj.getOneTempFile() & ".csv"
            Dim MyScriptFn As String = m_vmsObj.getOneTempFile
            With <VAPScript/>
                .Add(def)
                .Add(vbLf + "sqlScript=#begin" & vbLf)
                .Add(sql)
                .Add(vbLf & "#end;" & vbLf &
                    "run_sql_on_db(def, sqlScript);" & vbLf)
                vapTXT = .Value
            End With
            My.Computer.FileSystem.WriteAllText(MyScriptFn, vapTXT, False, SJISencode)
            If Not m_vmsObj.runMyScript(MyScriptFn, "") Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' This must run before any other member. It stores the settings that every dialect branch
    ''' reads and creates the two ODBC helpers, handing m_vmsObj and the same credentials to
    ''' CallOdbcInfoExe.
    ''' </summary>
    Public Sub setInitialize(ByVal dsn As String, ByVal id As String, ByVal pswd As String, ByVal driver As String)
        DBDSN = dsn
        DBUserName = id
        DBPassword = pswd
        DBDriver = driver
        ODBC = New clsODBC
        ODBCInfoExe = New CallOdbcInfoExe.CallOdbcInfoExe(m_vmsObj, DBDSN, DBUserName, DBPassword, DBDriver)
    End Sub

    Public Sub getDBInfo(ByRef dsn As String, ByRef id As String, ByRef pswd As String, ByRef driver As String)
        dsn = DBDSN
        id = DBUserName
        pswd = DBPassword
        driver = DBDriver
    End Sub
    ''' <summary>
    ''' Returns True when driver belongs to the same family as the stored DBDriver, judged by the
    ''' first marker found in DBDriver. If DBDriver contains no marker, every driver passes.
    ''' Example: with the stored value "PostgreSQL Unicode" and driver "SQL Server", the PostgreSQL
    ''' case is taken, and since "SQL Server" lacks "PostgreSQL" the result is False.
    ''' </summary>
    Public Function checkODBCDriver(ByVal driver As String) As Boolean
        checkODBCDriver = False
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)
                If driver.IndexOf(Access) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(SQLServer) >= 0)            'SQLServer
                If driver.IndexOf(SQLServer) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(MySQL) >= 0)                'MySQL
                If driver.IndexOf(MySQL) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(Oracle) >= 0)               'Oracle
                If driver.IndexOf(Oracle) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(DB2) >= 0)                  'DB2
                If driver.IndexOf(DB2) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(PostgreSQL) >= 0)           'PostgreSQL
                If driver.IndexOf(PostgreSQL) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(Redshift) >= 0)             'Redshift
                If driver.IndexOf(Redshift) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(Hana) >= 0)                 'Hana
                If driver.IndexOf(Hana) >= 0 Then
                Else
                    Exit Function
                End If
            Case (DBDriver.IndexOf(SQLite) >= 0)               'SQLite
                If driver.IndexOf(SQLite) >= 0 Then
                Else
                    Exit Function
                End If
        End Select
        checkODBCDriver = True
    End Function

    ''' <summary>
    ''' Builds the def= line naming the connector and carrying the DSN, user and password. It
    ''' returns Nothing when setInitialize has not supplied a DSN. Example: DSN d, user u, password
    ''' p, non-MySQL gives def={"odbc", "DSN=d", "User ID=u", "Password=p"};
    ''' </summary>
    Public Function getDefScript(Optional env As Boolean = False) As String
        Dim script As String
        Dim useridshell As String
        Dim pswdshell As String

        If DBDSN Is Nothing Then
            Return Nothing
        End If
        useridshell = """User ID=" & DBUserName & """"
        pswdshell = """Password=" & DBPassword & """"
        ' With env set, the script holds get_scr_env lookups in place of the literal user and
        ' password text.
        If env Then
            useridshell = "get_scr_env(""id"")"
            pswdshell = "get_scr_env(""pswd"")"
        End If
        Select Case True
            ' MySQL gets the odbc_mysql connector type, and every other driver shares odbc.
            Case (DBDriver.IndexOf(MySQL) >= 0)
                script = "def={""odbc_mysql"", ""DSN=" & DBDSN & """, " & useridshell & ", " & pswdshell & "};"
            Case Else
                script = "def={""odbc"", ""DSN=" & DBDSN & """, " & useridshell & ", " & pswdshell & "};"
        End Select
        Return script
    End Function
    ''' <summary>
    ''' Builds a row filter over srcTbl, where bool False negates cond. Example: Oracle, srcTbl "t",
    ''' cond "a&gt;1", bool False gives "select * from T where Not (a&gt;1)".
    ''' </summary>
    Public Function getFilteringScript(ByVal srcTbl As String, ByVal cond As String, ByVal bool As Boolean) As String
        'フィルタリングが必要なスクリプト
        If (DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(Hana) >= 0) Then
            srcTbl = srcTbl.ToUpper
        End If
        Dim script As String = "select * from " & srcTbl & " where "
        If Not bool Then
            cond = "Not (" & cond & ")"
        End If
        script = script & cond
        Return script
    End Function
    ''' <summary>
    ''' Numbers rows through the private getRowNumScript, ordered by the first column, then selects
    ''' colnames from that numbered set under cond. Cloning keeps the caller's array free of the
    ''' quoting applied for Oracle, PostgreSQL and Hana. colnames needs at least one element,
    ''' because the first one is the order column.
    ''' </summary>
    Public Function getRowNumScript(ByVal srcTbl As String, ByVal colnames() As String, ByVal cond As String, ByVal bool As Boolean) As String
        Dim script As String
        Dim columns() As String = colnames.Clone
        If (DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(PostgreSQL) >= 0) Or (DBDriver.IndexOf(Hana) >= 0) Then
            For i = 0 To columns.Length - 1
                columns(i) = quote(columns(i))
            Next
        End If
        Dim selColumns As String = String.Join(",", columns)
        script = getRowNumScript(srcTbl, columns(0))
        script = "select " & selColumns & " from (" & script & ")"
        ' These dialects need an alias on a derived table, so the subquery is named Tbl.
        If (DBDriver.IndexOf(Access) >= 0) Or (DBDriver.IndexOf(SQLServer) >= 0) Or (DBDriver.IndexOf(MySQL) >= 0) Or
            (DBDriver.IndexOf(PostgreSQL) >= 0) Or (DBDriver.IndexOf(SQLite) >= 0) Then
            script = script & " as Tbl"
        End If
        If Not bool Then
            cond = " Not (" & cond & ")"
        End If
        ' No space is added after where. The negated form starts with one, so a cond passed with
        ' bool True must begin with its own space. Example: SQL Server, srcTbl T, colnames
        ' {"a","b"}, cond " rownum<=10", bool True gives "select a,b from (select row_number()
        ' over(order by a) as rownum,* from T) as Tbl where rownum<=10".
        script = script & " where" & cond
        Return script
    End Function
    ''' <summary>
    ''' Builds a projection of the comma-separated columns. For Oracle and Hana, each name goes
    ''' through quote and the list is rebuilt, with deleteEndDelm handed the trailing "," that the
    ''' loop leaves behind.
    ''' </summary>
    Public Function getColSelScript(ByVal srcTbl As String, ByVal columns As String) As String
        'フィルタリングが必要なスクリプト
        If (DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(Hana) >= 0) Then
            Dim spcolumns() As String
            spcolumns = Split(columns, ",")
            columns = ""
            For i = 0 To spcolumns.Length - 1
                columns = columns & quote(spcolumns(i)) & ","
            Next
            columns = deleteEndDelm(columns, ",")
        End If
        Dim script As String = "select " & columns & " from " & srcTbl
        Return script
    End Function
    ''' <summary>
    ''' Builds an alter table statement adding column with the type text in form. Oracle and Hana
    ''' pass the column name through quote.
    ''' </summary>
    Public Function getColAddScript(ByVal srcTbl As String, ByVal column As String, ByVal form As String) As String
        'フィルタリングが必要なスクリプト
        If (DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(Hana) >= 0) Then
            column = quote(column)
        End If
        Dim script As String = "alter table " & srcTbl & " add " & column & " " & form
        Return script
    End Function
    ''' <summary>
    ''' Returns an SQL expression for one aggregate that refers to the columns CNT__ and
    ''' SUM__&lt;column&gt;, which the surrounding query has to supply. A functype matching no case
    ''' returns Nothing. Example: SQL Server, column sales, no weight: avg gives "SUM__sales/CNT__"
    ''' and varp gives "sum(power(sales-SUM__sales/CNT__,2))/CNT__".
    ''' </summary>
    Public Function getAggFunctions(ByVal functype As Integer, ByVal column As String, ByVal weight As String, ByVal weightMethod As String) As String
        Dim aggr As String = Nothing
        Dim aggColumn As String = column
        Dim aggWeight As String = weight

        ' Oracle, PostgreSQL and Hana pass the raw column and weight names through quote, while
        ' the SUM__ alias is quoted only for Hana.
        If (DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(PostgreSQL) >= 0) Or (DBDriver.IndexOf(Hana) >= 0) Then
            aggColumn = quote(column)
            If weight <> "" Then aggWeight = quote(weight)
        End If

        ' The alias is built from the raw, unquoted column, the same form getAggTmpScripts writes
        ' as its alias when it has no keys.
        Dim col As String = "SUM__" & column
        If (DBDriver.IndexOf(Hana) >= 0) Then col = quote(col)
        Select Case functype
            Case AggFunct.cnt
                aggr = "CNT__"
            Case AggFunct.sumv
                aggr = col
            Case AggFunct.avg
                aggr = col + "/CNT__"
            Case AggFunct.varp
                If weight <> "" Then
                    ' weightMethod is compared against the quoted label, so callers pass it in
                    ' that quoted form. Under the label, the weight multiplies each squared
                    ' deviation; any other method with a weight multiplies the value by the weight
                    ' before the mean is subtracted.
                    If StrComp(weightMethod, quote("重み付")) = 0 Then
                        aggr = "sum(" & aggWeight & "*power(" & aggColumn & "-" + col + "/CNT__,2))/CNT__"
                    Else
                        aggr = "sum(power(" & aggColumn & "*" & aggWeight & "-" + col + "/CNT__,2))/CNT__"
                    End If
                Else
                    aggr = "sum(power(" & aggColumn & "-" + col + "/CNT__,2))/CNT__"
                End If
            Case AggFunct.min
                If weight <> "" Then
                    ' Under the weighted label the weight leaves the minimum unchanged; otherwise
                    ' the minimum is taken over value times weight. The max case follows the same
                    ' rule.
                    If StrComp(weightMethod, quote("重み付")) = 0 Then
                        aggr = "min(" & aggColumn & ")"
                    Else
                        aggr = "min(" & aggColumn & "*" & aggWeight & ")"
                    End If
                Else
                    aggr = "min(" & aggColumn & ")"
                End If
            Case AggFunct.max
                If weight <> "" Then
                    If StrComp(weightMethod, quote("重み付")) = 0 Then
                        aggr = "max(" & aggColumn & ")"
                    Else
                        aggr = "max(" & aggColumn & "*" & aggWeight & ")"
                    End If
                Else
                    aggr = "max(" & aggColumn & ")"
                End If
            Case AggFunct.sumSP
                If weight <> "" Then
                    ' The weighted label gives the sum of squares times the weight, while other
                    ' methods square value times weight.
                    If StrComp(weightMethod, quote("重み付")) = 0 Then  '自己組織マップのデータ選択の場合のみ 重み付でないと重いと判断する
                        aggr = "sum(power(" & aggColumn & ",2)*" & aggWeight & ")"
                    Else
                        aggr = "sum(power(" & aggColumn & "*" & aggWeight & ",2))"
                    End If
                Else
                    aggr = "sum(power(" & aggColumn & ",2))"
                End If
        End Select
        getAggFunctions = aggr
    End Function
    ''' <summary>
    ''' Builds either a plain sum expression, when there are no keys, or an inner join clause that
    ''' attaches per-key group totals. With keys, CNT__ is the weight sum under the weighted label
    ''' and the non-null count of the summed expression otherwise. The derived table is named
    ''' calcTblName and joined to asTblName on equality of every key.
    ''' </summary>
    Public Function getAggTmpScripts(ByVal tblname As String, ByVal asTblName As String, ByVal calcTblName As String, ByVal column As String, ByVal keys As List(Of String), ByVal weight As String, ByVal weightMethod As String) As String
        Dim aggr As String = Nothing
        Dim strkey As String = ""
        Dim tblkey As String
        Dim joinkey As String
        Dim aggColumn As String = column
        Dim aggWeight As String = weight

        aggr = ""
        If (DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(PostgreSQL) >= 0) Or (DBDriver.IndexOf(Hana) >= 0) Then
            aggColumn = quote(column)
            If weight <> "" Then aggWeight = quote(weight)
        End If

        Dim col As String = "SUM__" & column
        If (DBDriver.IndexOf(Hana) >= 0) Then col = quote(col)
        ' With a weight, every later use of aggColumn here multiplies by the weight, the count in
        ' the join included.
        If weight <> "" Then aggColumn = aggColumn & "*" & aggWeight

        For Each key As String In keys
            strkey = strkey & key & ","
        Next
        strkey = deleteEndDelm(strkey, ",")

        ' No keys means a single select-list item and no join.
        If strkey = "" Then
            aggr = aggr & "sum(" & aggColumn & ") as " & col
        Else
            aggr = " inner join (select " & strkey & ","
            If weight <> "" And StrComp(weightMethod, quote("重み付")) = 0 Then
                aggr = aggr & " sum(" & aggWeight & ") as CNT__,"
            Else
                aggr = aggr & " count(" & aggColumn & ") as CNT__,"
            End If
            aggr = aggr & " sum(" & aggColumn & ") as SUM__"
            aggr = aggr & " from " & tblname & " group by " & strkey
            ' Oracle rejects AS before a table alias, so the alias follows the closing parenthesis
            ' directly.
            If (DBDriver.IndexOf(Oracle) >= 0) Then
                aggr = aggr & " ) " & calcTblName
            Else
                aggr = aggr & " ) as " & calcTblName
            End If
            joinkey = " on"
            For Each key As String In keys
                ' Example with keys k1 and k2, calcTblName C and asTblName A: the loop builds " on
                ' C.k1 = A.k1 and C.k2 = A.k2 and", and deleteEndDelm is then given the trailing "
                ' and".
                tblkey = " " & calcTblName & "." & key & " = " & asTblName & "." & key & " and"
                joinkey = joinkey & tblkey
            Next
            joinkey = deleteEndDelm(joinkey, " and")
            aggr = aggr & joinkey
        End If

        getAggTmpScripts = aggr
    End Function
    ''' <summary>
    ''' Turns a filter operator label and its values into a condition on column. item(0) is always
    ''' read, so item must hold at least one element. An operator label matching no case returns an
    ''' empty string.
    ''' </summary>
    Public Function getRegularExpScript(ByVal operand As String, ByVal column As String, ByVal item() As String) As String
        Dim j As Integer
        Dim regValue As String = ""
        '[次のいずれか]/[次のいずれか以外]/[次の文字を含む]/[次の文字を含まない]/[次の文字で始まる]/[次の文字で終わる]/[空である]/[空でない]/[正規表現]
        Select Case operand
            Case "次のいずれか"
                ' Later empty entries are skipped and every value is trimmed. Example: column city
                ' with items {"A", "", " B"} joins the equality for A by or to the equality for B,
                ' and parentheses then wraps the whole.
                regValue = column & "=" & squote(item(0).Trim)
                For j = 1 To item.Length - 1
                    If item(j) <> "" Then
                        regValue = regValue & " or " & column & "=" & squote(item(j).Trim)
                    End If
                Next
                regValue = parentheses(regValue)
            ' The same list is negated as a whole, so a value equal to any listed item is
            ' excluded.
            Case "次のいずれか以外" 'notの処理
                regValue = column & "=" & squote(item(0).Trim)
                For j = 1 To item.Length - 1
                    If item(j) <> "" Then
                        regValue = regValue & " or " & column & "=" & squote(item(j).Trim)
                    End If
                Next
                regValue = " not " + parentheses(regValue)
            ' Like-based dialects put the text between % wildcards as a substring pattern, so the
            ' regular-expression label behaves the same as the contains label there. MySQL, Oracle
            ' and Hana use their regular-expression operators, with Hana surrounding the text by
            ' .*.
            Case "次の文字を含む", "正規表現"
                Select Case True
                    Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0),
                         (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                        regValue = column & " like " & squote("%" & item(0) & "%")
                    Case (DBDriver.IndexOf(MySQL) >= 0)
                        regValue = column & " regexp " & squote(item(0))
                    Case (DBDriver.IndexOf(Oracle) >= 0)
                        regValue = " regexp_like(" & column & ", " & squote(item(0)) & ")"
                    Case (DBDriver.IndexOf(Hana) >= 0)
                        regValue = column & " like_regexpr " & squote(".*" & item(0) & ".*")
                    Case Else
                        regValue = column & " like " & squote("%" & item(0) & "%")
                End Select
                regValue = parentheses(regValue)
            Case "次の文字を含まない" 'notの処理
                Select Case True
                    Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0),
                         (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                        regValue = column & " not like " & squote("%" & item(0) & "%")
                    Case (DBDriver.IndexOf(MySQL) >= 0)
                        regValue = column & " not regexp " & squote(item(0))
                    Case (DBDriver.IndexOf(Oracle) >= 0)
                        regValue = " not regexp_like(" & column & ", " & squote(item(0)) & ")"
                    Case (DBDriver.IndexOf(Hana) >= 0)
                        regValue = column & " not like_regexpr " & squote(".*" & item(0) & ".*")
                    Case Else
                        regValue = column & " not like " & squote("%" & item(0) & "%")
                End Select
                regValue = parentheses(regValue)
            Case "次の文字で始まる"
                Select Case True
                    Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0),
                        (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                        regValue = column & " like " & squote(item(0) & "%")
                    Case (DBDriver.IndexOf(MySQL) >= 0)
                        regValue = column & " regexp " & squote("^" & item(0))
                    Case (DBDriver.IndexOf(Oracle) >= 0)
                        regValue = " regexp_like(" & column & ", " & squote("^" & item(0)) & ")"
                    Case (DBDriver.IndexOf(Hana) >= 0)
                        regValue = column & " like_regexpr " & squote("^" & item(0))
                    Case Else
                        regValue = column & " like " & squote(item(0) & "%")
                End Select
                regValue = parentheses(regValue)
            Case "次の文字で終わる"
                Select Case True
                    Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(PostgreSQL) >= 0),
                         (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                        regValue = column & " like " & squote("%" & item(0))
                    Case (DBDriver.IndexOf(MySQL) >= 0)
                        regValue = column & " regexp " & squote(item(0) & "$")
                    Case (DBDriver.IndexOf(Oracle) >= 0)
                        regValue = " regexp_like(" & column & ", " & squote(item(0) & "$") & ")"
                    Case (DBDriver.IndexOf(Hana) >= 0)
                        regValue = column & " like_regexpr " & squote(".*" & item(0) & "$")
                    Case Else
                        regValue = column & " like " & squote("%" & item(0))
                End Select
                regValue = parentheses(regValue)
            Case "空である" 'As of now, only Oracle is considered. I do not know whether Hana and SQLite is proper for " =''  or   is null "...
                Select Case True
                    Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(MySQL) >= 0),
                         (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0),
                         (DBDriver.IndexOf(Hana) >= 0)
                        regValue = column & " = '' or " & column & " is null"
                    ' Oracle stores an empty string as NULL, so is null alone covers both the
                    ' empty and the null case there.
                    Case (DBDriver.IndexOf(Oracle) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                        regValue = column & " is null"
                    Case Else
                        regValue = column & " = '' or " & column & " is null"
                End Select
                regValue = parentheses(regValue)
            Case "空でない" 'As of now, only Oracle is considered. I do not know whether Hana and SQLite is proper for " <>''  or not   is null "...
                Select Case True
                    Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0), (DBDriver.IndexOf(MySQL) >= 0),
                         (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(DB2) >= 0), (DBDriver.IndexOf(Redshift) >= 0),
                         (DBDriver.IndexOf(Hana) >= 0)
                        regValue = column & " = '' or " & column & " is null"
                        regValue = " not " & parentheses(regValue)
                    ' Same dialect split as the empty test, negated.
                    Case (DBDriver.IndexOf(Oracle) >= 0), (DBDriver.IndexOf(SQLite) >= 0)
                        regValue = column & " is not null"
                        regValue = parentheses(regValue)
                    Case Else
                        regValue = column & " = '' or " & column & " is null"
                        regValue = " not " & parentheses(regValue)
                End Select
        End Select
        Return regValue
    End Function
    ''' <summary>
    ''' Returns a query yielding one row when an upper-cased table of that name is visible.
    ''' deleteTable and deleteView use that row count to guard the drop in their replay scripts.
    ''' </summary>
    Public Function getConfirmTableScriptForOracle(ByVal tblname As String) As String
        Dim query As String
        Dim uName As String = tblname.ToUpper

        query = "select table_name as name from all_tables"
        query = query & " where table_name='" & uName & "'"
        Return query
    End Function
    ''' <summary>
    ''' Hana counterpart over sys.tables. The name is used as given, so callers upper-case it first.
    ''' </summary>
    Public Function getConfirmTableScriptForHana(tblname As String) As String
        Dim query As String
        query = "select table_name as name from sys.tables where table_name = " & squote(tblname)
        Return query
    End Function
    ''' <summary>
    ''' outputDB 0 selects a table drop and DbType.View a view drop; any other value yields an empty
    ''' string.
    ''' </summary>
    Public Function getDeleteTableScript(dstTbl As String, ByVal outputDB As Integer) As String
        Dim script As String = ""
        If outputDB = 0 Then
            script = getDeleteTblScript(dstTbl)
        ElseIf outputDB = DbType.View Then
            script = getDeleteViewScript(dstTbl)
        End If
        Return script
    End Function
    '一時テーブル作成用コマンドVAP部スクリプト
    Public Function getTmpTableScript(dstTbl As String) As String
        Dim script As String
        If (DBDriver Is Nothing) Then
            Return ""
        End If
        Dim selectscript As String = "select Tbl.*,"
        script = "createSQL=#begin" + vbCrLf
        Select Case True
            Case (DBDriver.IndexOf(Access) >= 0)               'Access
                ' Access and SQL Server copy rows with select into, and SQL Server also names the
                ' derived table; the other dialects use create table as.
                script = script & "select * into " & dstTbl & " from (" & selectscript & ")"
            Case (DBDriver.IndexOf(SQLServer) >= 0)            'SQLServer
                script = script & "select * into " & dstTbl & " from (" & selectscript & ") as Tbl"
            Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(Oracle) >= 0), (DBDriver.IndexOf(DB2) >= 0),
                 (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(Redshift) >= 0), (DBDriver.IndexOf(Hana) >= 0),
                 (DBDriver.IndexOf(SQLite) >= 0)                'MySQL, Oracle, DB2, PostgreSQL, Redshift, Hana, SQLite
                script = script & "create table "
                script = script & dstTbl & " as " & selectscript
            Case Else
                script = script & "select * into " & dstTbl & " from (" & selectscript & ") as Tbl"
        End Select
        script = script & vbCrLf
        script = script & "#end;" & vbCrLf
        script = script + getVAPRunDefScript("createSQL")
        Return script
    End Function
    '各種テーブル作成用コマンドVAP部スクリプト
    Public Function getCreateTableScript(dstTbl As String, filteringScript As String, ByVal outputDB As Integer, Optional sqlOnly As Boolean = False) As String
        Dim script As String
        If (DBDriver Is Nothing) Then
            Return ""
        End If
        script = "createSQL=#begin" + vbCrLf
        ' sqlOnly clears the block header set just above, so only the SQL text remains, and the
        ' method returns before the end marker and run line are added.
        If sqlOnly Then script = ""
        If outputDB = vmsOutputDbType.Memory Then
            script = script & filteringScript
        Else
            Select Case True
                Case (DBDriver.IndexOf(Access) >= 0), (DBDriver.IndexOf(SQLServer) >= 0)
                    If (outputDB = 0) Then
                        script = script & "select * into " & dstTbl & " from (" & filteringScript & ") as Tbl"
                    ElseIf outputDB = DbType.View Then
                        script = script & "create view " & dstTbl & " as " & filteringScript
                    End If
                Case (DBDriver.IndexOf(MySQL) >= 0), (DBDriver.IndexOf(Oracle) >= 0), (DBDriver.IndexOf(DB2) >= 0),
                     (DBDriver.IndexOf(PostgreSQL) >= 0), (DBDriver.IndexOf(Redshift) >= 0), (DBDriver.IndexOf(SQLite) >= 0) 'MySQL, Oracle, DB2, PostgreSQL, Redshift, SQLite
                    If outputDB = 0 Then
                        script = script & "create table "
                    ElseIf outputDB = DbType.View Then
                        script = script & "create view "
                    End If
                    script = script & dstTbl & " as " & filteringScript
                Case (DBDriver.IndexOf(Hana) >= 0)
                    If outputDB = 0 Then
                        script = script & "create table "
                    ElseIf outputDB = DbType.View Then
                        script = script & "create view "
                    End If
                    ' Hana gets the query wrapped in parentheses after as.
                    script = script & dstTbl & " as (" & filteringScript & ")"

                Case Else
                    If (outputDB = 0) Then
                        script = script & "select * into " & dstTbl & " from (" & filteringScript & ") as Tbl"
                    ElseIf outputDB = DbType.View Then
                        script = script & "create view " & dstTbl & " as " & filteringScript
                    End If
            End Select
        End If
        If sqlOnly Then Return script
        script = script & vbCrLf
        script = script & "#end;" & vbCrLf
        If outputDB = vmsOutputDbType.Memory Then
            script = script + getVAPRunDefScript("createSQL", dstTbl)
        Else
            script = script + getVAPRunDefScript("createSQL")
        End If

        Return script
    End Function
    'フィルタテーブル選択コマンドVAP部スクリプト
    Public Function getSelectTableScript(dstTbl As String, filteringScript As String) As String
        Dim script As String
        If (DBDriver Is Nothing) Then
            Return ""
        End If
        script = "selectSQL=#begin" + vbCrLf
        script = script & filteringScript
        script = script + vbCrLf
        script = script + "#end;" + vbCrLf
        script = script + getVAPRunDefScript("selectSQL", dstTbl)
        Return script
    End Function
    ''' <summary>
    ''' Builds a run line reading every row of the table result into the variable resultVdt, with
    ''' the select text passed through quote.
    ''' </summary>
    Public Function getResultVAPRunScript(result As String, resultVdt As String) As String
        Return "run_sql_on_db(def, " & quote("select * from " & result) & ", ?" & resultVdt & ");"
    End Function
    ''' <summary>
    ''' With no output, the run line passes the literal "StopInError" as its third argument; with
    ''' output, it names the target variable after ?. The query text goes through quote, unlike
    ''' getVAPRunDefScript, which passes a variable name.
    ''' </summary>
    Public Function getVAPRunScript(ByVal query As String, Optional output As String = "") As String
        If output = "" Then
            Return "run_sql_on_db(def, " & quote(query) & ", ""StopInError"");"
        End If
        Return "run_sql_on_db(def, " & quote(query) & ", ?" & output & ");"
    End Function
    Public Function getVAPRunDefScript(ByVal def As String, Optional output As String = "") As String
        If output = "" Then
            Return "run_sql_on_db(def, " & def & ", ""StopInError"");"
        End If
        Return "run_sql_on_db(def, " & def & ", ?" & output & ");"
    End Function
    'ODBC_info_exeのgetDataBaseNameを呼ぶ
    Public Function getConnectionDBName() As String
        getConnectionDBName = Nothing
        Try
            Dim dbName As String = Nothing
            If (DBDriver.IndexOf(Access) >= 0) Then
                Return "アクセス"
            End If
            If Not (ODBCInfoExe.getDataBaseName(dbName)) Then
                Exit Function
            End If
            'Hana、Oracleの場合はdbnameが無いため.../201401
            If (dbName Is Nothing Or dbName = "") And
                ((DBDriver.IndexOf(Oracle) >= 0) Or (DBDriver.IndexOf(Hana) >= 0)) Then
                Return DBUserName
            Else
                Return dbName
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills tblnames from CallOdbcInfoExe and upper-cases them for Oracle and HDB. It returns
    ''' False on failure or exception, in which case tblnames may already be partly filled.
    ''' </summary>
    Public Function getTableNameList(ByVal oname As Boolean, ByVal mine As Boolean, ByRef tblnames() As String) As Boolean
        getTableNameList = False
        Try
            If Not ODBCInfoExe.getTablesNameList(tblnames) Then
                Exit Function
            End If
            If (DBDriver.IndexOf("Oracle") >= 0) Or (DBDriver.IndexOf("HDB") >= 0) Then
                For itm As Integer = 0 To tblnames.Length - 1
                    tblnames(itm) = tblnames(itm).ToUpper
                Next
            End If
        Catch ex As Exception
            Exit Function
        End Try
        Return True
    End Function

    '問い合わせたオブジェクト名に対する属性をチェックする。 #3812
    Public Function getKind(ByVal objname As String, ByRef type As DataType) As Boolean
        Dim dt As System.Data.DataTable = Nothing
        Dim script As String
        Dim typename As String
        Try
            script = getKindQuery(objname)                          '問い合わせクエリーを分離する
            dt = executeSqlOnVAP(script)                            'クエリーで問い合わせる
            typename = dt.Rows(0).Item(0).ToString.Trim.ToUpper     '取得する属性データを標準化
            Select Case typename
                Case "U", "BASE TABLE", "TABLE", "T", "1"
                    type = DataType.IsTable                         'テーブルの場合
                Case "V", "VIEW", "W"
                    type = DataType.IsView                          'ビューの場合
                Case Else
                    type = DataType.IsVAP                           'その他
            End Select
            Return True
        Catch ex As Exception
            type = DataType.IsVAP
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the row count, column count, names and inferred types in three steps: a count query,
    ''' ODBC column metadata, then a sample of searchRow rows scanned per column. A count query
    ''' returning no rows ends early with True and the outputs untouched. Types are matched to names
    ''' by position, so the sample's column order must follow the metadata order.
    ''' </summary>
    Public Function getDataSheetInfo(ByVal name As String, ByRef nRow As Long, ByRef nCol As Long,
                     ByRef titles() As String, ByRef colTypes() As Short, ByRef colTypesStr() As String) As Boolean
        Dim script As String = ""
        Dim dt As System.Data.DataTable = Nothing
        Dim i As Integer
        Dim colTypeIndex As Integer
        getDataSheetInfo = False
        Try
            script = getNRow(name)
            dt = executeSqlOnVAP(script)
            If dt Is Nothing Then
                Exit Function
            End If
            If dt.Rows.Count = 0 Then
                Return True
            End If
            ' Integer.Parse receives the cell through implicit conversion from Object to String.
            nRow = Integer.Parse(dt.Rows(0).Item(0))
            ' nCol is the number of metadata rows, one per column. The names are copied from the
            ' column captioned COLUMN_NAME.
            dt = ODBC.getTableColumnInfo(name, DBDSN, DBUserName, DBPassword, 15)
            nCol = dt.Rows.Count
            ' ReDim to nCol - 1 gives arrays of nCol elements, and an nCol of 0 gives empty
            ' arrays.
            ReDim titles(nCol - 1)
            ReDim colTypes(nCol - 1)
            ReDim colTypesStr(nCol - 1)
            For i = 0 To dt.Columns.Count - 1
                If dt.Columns(i).Caption = "COLUMN_NAME" Then
                    For j As Integer = 0 To nCol - 1
                        titles(j) = dt.Rows(j).Item(i)
                    Next
                    Exit For
                End If
            Next
            ' Only the first searchRow rows are sampled, so a type change appearing only in later
            ' rows is not seen.
            script = getDataQuery(name, searchRow) 'データ数を検索数にあわせて絞り込み '2013.12.24
            dt = executeSqlOnVAP(script)
            If dt Is Nothing Then
                Exit Function
            End If
            For i = 0 To nCol - 1
                ' Reset for each column so that inference starts again at integer.
                colTypeIndex = 0
                getVAPColumnTypeFromValue(dt, i, colTypeIndex, colTypes(i), colTypesStr(i))
            Next
        Catch ex As Exception
            Exit Function
        End Try
        Return True
        ' データセット一覧から選択されたテーブル、ビューの情報である行数、列数、列名、列の型を取得する関数です。
        ' 従来の「DataLink_Dll.dll」のGet_DS_Info関数に該当します。
    End Function
    ''' <summary>
    ''' This overload runs the count query and converts the first cell through Decimal, so the text
    ''' "1234" gives 1234. A count beyond the Int32 range makes ToInt32 throw, and the method then
    ''' returns False.
    ''' </summary>
    Public Function getNRow(ByVal name As String, ByRef nRow As Integer) As Boolean
        Dim script As String = ""
        Dim dt As System.Data.DataTable = Nothing
        getNRow = False
        Try
            script = getNRow(name)
            dt = executeSqlOnVAP(script)
            If dt Is Nothing Then
                Exit Function
            End If
            If dt.Rows.Count = 0 Then
                nRow = 0
                Return True
            End If
            Dim result As Decimal = Decimal.Parse(dt.Rows(0).Item(0))
            nRow = Decimal.ToInt32(result)
        Catch ex As Exception
            Exit Function
        End Try
        Return True
        ' 引数Nameのオブジェクトの行数を取得する関数です。
        ' 従来の「DataLink_Dll.dll」のGet_NROW関数に該当します。
    End Function
    ''' <summary>
    ''' Collects the distinct non-null values of colname, up to maxStrRow. maxStrRow narrows to
    ''' Short for the query builder, so a value beyond the Short range throws and the method returns
    ''' False.
    ''' </summary>
    Public Function getColStrInfo(ByVal name As String, ByVal colname As String, ByVal maxStrRow As Long, ByRef colStrInfo As String()) As Boolean
        Dim script As String = ""
        Dim dt As System.Data.DataTable = Nothing
        Dim j As Integer
        getColStrInfo = False
        Try
            script = getColStrInfo(name, colname, maxStrRow)
            dt = executeSqlOnVAP(script)
            If dt Is Nothing Then
                Exit Function
            End If
            ' The array is first sized for every row, so zero rows give an empty array and True.
            ReDim colStrInfo(dt.Rows.Count - 1)
            j = 0
            For i As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i).Item(0).Equals(DBNull.Value) Then
                    ' Each null row shrinks the array by one while j fills from the front.
                    ' Example: rows "A", null, "B" start at length 3, shrink to 2 at the null, and
                    ' end as {"A","B"}.
                    ReDim Preserve colStrInfo(colStrInfo.Length - 2)
                Else
                    colStrInfo(j) = dt.Rows(i).Item(0)
                    j = j + 1
                End If
            Next
        Catch ex As Exception
            Exit Function
        End Try
        Return True
        ' 引数Nameのオブジェクトの引数colnameを指定することによって、文字の種類及び数を配列で返す関数です。
        ' 従来の「DataLink_Dll.dll」のGet_Str_Info関数に該当します。
    End Function

    ''' <summary>
    ''' Applies the same null-dropping scheme as getColStrInfo to both parallel arrays, so
    ''' strElem(k) and colElemCount(k) always describe the same value.
    ''' </summary>
    Public Function getDsColStringsAndCount(ByVal name As String, ByVal colname As String, ByVal maxStrRow As Long, ByRef strElem() As String, ByRef colElemCount() As Integer) As Boolean
        ' 引数Nameのオブジェクトの引数colnameを指定することによって、その列の要素の種類、そして要素ごとの数を配列として返す関数です。
        Dim script As String = ""
        Dim dt As System.Data.DataTable = Nothing
        Dim iLength As Integer
        Dim iCount As Integer
        getDsColStringsAndCount = False
        Try
            script = getDsColStringsAndCount(name, colname, maxStrRow)
            dt = executeSqlOnVAP(script)
            If dt Is Nothing Then
                Exit Function
            End If
            iLength = dt.Rows.Count - 1
            ReDim strElem(iLength)
            ReDim colElemCount(iLength)
            iCount = 0
            For i As Integer = 0 To iLength
                If dt.Rows(i).Item(0).Equals(DBNull.Value) Then
                    ReDim Preserve strElem(strElem.Length - 2)
                    ReDim Preserve colElemCount(colElemCount.Length - 2)
                Else
                    strElem(iCount) = dt.Rows(i).Item(0)
                    colElemCount(iCount) = dt.Rows(i).Item(1)
                    iCount = iCount + 1
                End If
            Next
        Catch ex As Exception
            Exit Function
        End Try
        Return True
    End Function

    ''' <summary>
    ''' result holds the minimum, average and maximum in that order. A null aggregate shrinks the
    ''' array, so a column whose three aggregates are all null yields an empty array and True.
    ''' </summary>
    Public Function getDsRangeInfo(ByVal name As String, ByVal colname As String, ByRef result() As Double) As Boolean
        ' 引数Nameのオブジェクトの引数colnameを指定することによって、その列の要素の最小値、平均値及び最大値を配列として返す関数です。
        Dim script As String = ""
        Dim dt As System.Data.DataTable = Nothing
        Dim iCount As Integer
        getDsRangeInfo = False
        Try
            script = getDsRangeInfo(name, colname)
            dt = executeSqlOnVAP(script)
            If dt Is Nothing Then
                Exit Function
            End If
            ' Three slots, matching the Min, Avg and Max columns of the query.
            ReDim result(2)
            iCount = 0
            For i As Integer = 0 To 2
                If dt.Rows(0).Item(i).Equals(DBNull.Value) Then
                    ReDim Preserve result(result.Length - 2)
                Else
                    result(iCount) = dt.Rows(0).Item(i)
                    iCount = iCount + 1
                End If
            Next
        Catch ex As Exception
            Exit Function
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Drops the table at once through executeSqlNoResultOnVAP, whose outcome is not checked. When
    ''' a script dictionary is given and does not yet hold datainfo, it then records a replay script
    ''' under that key. For Oracle and Hana, the replay script first queries for the table and drops
    ''' it only when exactly one row comes back, since their drop statement has no existence guard;
    ''' other dialects replay the guarded drop directly.
    ''' </summary>
    Public Function deleteTable(ByVal datainfo As DataInfo, Optional ByRef script As OrderedDictionary = Nothing) As Boolean
        Dim scriptstr As String
        Dim confirmscript As String
        Dim dropSql As String = ""
        Dim dbName As String = datainfo.Name
        Dim tblname As String = getResultName(getResultName(dbName))
        deleteTable = False
        Try
            '①処理対象のテーブル/ビューを削除
            dropSql = getDeleteTblScript(tblname)
            executeSqlNoResultOnVAP(dropSql)
            ' Returning here keeps an existing entry for datainfo, which OrderedDictionary.Add
            ' would otherwise reject as a duplicate key.
            If script Is Nothing OrElse script.Contains(datainfo) Then Return True
            scriptstr = getDefScript() & "//" & vbCrLf
            If (DBDriver.IndexOf("Oracle") >= 0) Then
                confirmscript = getConfirmTableScriptForOracle(tblname)
                scriptstr = getVAPRunScript(confirmscript, "result") & vbCrLf
                scriptstr = scriptstr & "if(nrow(result)==1){" & getVAPRunScript(dropSql) & "}" & vbCrLf
            ElseIf (DBDriver.IndexOf("HDB") >= 0) Then
                ' getConfirmTableScriptForHana uses the name as given, so it is upper-cased here
                ' to match how Hana stores unquoted names.
                tblname = tblname.ToUpper
                confirmscript = getConfirmTableScriptForHana(tblname)
                scriptstr = getVAPRunScript(confirmscript, "result") & vbCrLf
                scriptstr = scriptstr & "if(nrow(result)==1){" & getVAPRunScript(dropSql) & "}" & vbCrLf
            Else
                scriptstr = scriptstr & getVAPRunScript(dropSql) & vbCrLf
            End If
            script.Add(datainfo, scriptstr)
        Catch ex As Exception
            Exit Function
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Mirrors deleteTable, using the view drop statement.
    ''' </summary>
    Public Function deleteView(ByVal datainfo As DataInfo, Optional ByRef script As OrderedDictionary = Nothing) As Boolean
        Dim scriptstr As String
        Dim confirmscript As String
        Dim dropSql As String = ""
        Dim dbName As String = datainfo.Name
        Dim tblname As String = getResultName(getResultName(dbName))

        deleteView = False
        Try
            '①処理対象のテーブル/ビューを削除
            dropSql = getDeleteViewScript(tblname)
            executeSqlNoResultOnVAP(dropSql)
            If script Is Nothing OrElse script.Contains(datainfo) Then Return True
            scriptstr = getDefScript() & "//" & vbCrLf
            If (DBDriver.IndexOf("Oracle") >= 0) Then
                confirmscript = getConfirmTableScriptForOracle(tblname)
                scriptstr = getVAPRunScript(confirmscript, "result") & vbCrLf
                scriptstr = scriptstr & "if(nrow(result)==1){" & getVAPRunScript(dropSql) & "}" & vbCrLf
            ElseIf (DBDriver.IndexOf("HDB") >= 0) Then
                tblname = tblname.ToUpper
                confirmscript = getConfirmTableScriptForHana(tblname)
                scriptstr = getVAPRunScript(confirmscript, "result") & vbCrLf
                scriptstr = scriptstr & "if(nrow(result)==1){" & getVAPRunScript(dropSql) & "}" & vbCrLf
            Else
                scriptstr = scriptstr & getVAPRunScript(dropSql) & vbCrLf
            End If
            script.Add(datainfo, scriptstr)
        Catch ex As Exception
            Exit Function
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Maps an ODBC driver DLL name to a driver marker by case-sensitive substring, so only
    ''' upper-case names match. PSQLODBC is tested before the bare SQL marker because it contains
    ''' SQL. An unrecognized name falls back to SQL Server.
    ''' </summary>
    Public Function getDll2Driver(ByVal dll As String) As String
        '201508
        If dll.IndexOf("ACEODBC") >= 0 Then
            Return Access
        ElseIf dll.IndexOf("PSQLODBC") >= 0 Then
            Return PostgreSQL
        ElseIf dll.IndexOf("SQL") >= 0 Then
            Return SQLServer
        ElseIf dll.IndexOf("MYODBC") >= 0 Then
            Return MySQL
        ElseIf dll.IndexOf("DB2") >= 0 Then
            Return DB2
        ElseIf dll.IndexOf("SQORA") >= 0 Then
            Return Oracle
        ElseIf dll.IndexOf("REDSHIFT") >= 0 Then
            Return Redshift
        ElseIf dll.IndexOf("HDBODBC") >= 0 Then
            Return Hana
        ElseIf dll.IndexOf("SQLITE") >= 0 Then
            Return SQLite
        Else    '不明なモードでは指定なしとする
            Return SQLServer
        End If
    End Function

End Class
