' Makes a host node that imports a database table. initSet registers one input and one output
' terminal with the host. loadObject reads connection settings from the input data file and tests
' a connection. run hands the import to an external DLL server and waits for it to finish. initSet
' must run before anything else, because loadObject and print both use the host object it stores,
' and run relies on the connection string and run node that loadObject leaves in fields.
' callDotNetDLLMethod answers string commands for table lists, column information, row counts and
' the import, passing most of them to a late-bound helper chosen by database type.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO

Public Class ODBCSelectTable
#Disable Warning BC42107 
    ''' <summary>
    ''' Maps the DLL server's window handle to its process id, so runDBImport can watch whether that
    ''' process has exited while it waits.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)> Private Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function
#Enable Warning BC42107
    'icon作成時に必要なオブジェクトの変数
    Private m_vmsObj As Object

    '入力端子に関係する変数
    Private m_nInput As Integer
    ''' <summary>
    ''' Filled by initSet with ReDim to an upper bound of m_nInput, which gives two slots; only slot
    ''' 0 gets a name.
    ''' </summary>
    Private m_inputName() As String

    '出力端子に関係する変数
    Private m_nOutput As Integer
    Private m_outputName() As String

    '入出力端子の自由度に関係する変数
    Private m_inputChangeable As Boolean
    Private m_outputChangeable As Boolean

    'アイコンファイル名
    Private m_iconImageName As String

    'ヘルプファイルに飛ぶための変数
    Private m_helpContext As String
    'entrance.vbからもらってくる、データベース種類の変数
    Private m_DBType As String = ""
    Private m_DSNName As String = ""
    Private m_UserName As String = ""
    Private m_Password As String = ""
    Private m_FilePath As String = ""
    Private m_DriverName As String = ""
    ''' <summary>
    ''' Caches column information per table name as {column names, type labels, row count}. Only the
    ''' non-ODBC branch of getColInfo adds entries, so ODBC tables are read again on each request.
    ''' </summary>
    Private m_colDict As New Dictionary(Of String, Object())
    Private m_tableList As String()
    Private m_connectionStr As String = ""
    ''' <summary>
    ''' Untyped, so its calls bind late. After loadObject it holds either the ODBC helper or the
    ''' file-database helper, and callDotNetDLLMethod and getColInfo call whichever one is there by
    ''' method name.
    ''' </summary>
    Private m_dbInfoGetter

    ''' <remarks>dll処理を行う変数群</remarks>
    Dim statusF As String
    ''' <summary>
    ''' Temp-file paths shared between runDBImport, which creates and deletes them, and status,
    ''' which reads statusF while the import is running.
    ''' </summary>
    Dim stopF As String
    Dim ansF As String

    Dim dllRunNode As VMSDLLNode.vmsNodeRun
    ''' <summary>
    ''' Used only by the ODBC branch of getColInfo, to read a table's column titles and types.
    ''' </summary>
    Dim m_dbInfo As vmsDataHandling.clsDBInfo

    ''' <summary>
    ''' ODBCSelectTableコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' icon作成時に呼ばれる
    ''' </summary>
    ''' <param name="vmsObj"></param>
    ''' <remarks></remarks>
    Public Sub initSet(ByVal vmsObj As Object)
        ' Stored for every later call: loadObject, run and print all reach the host through this
        ' field, so initSet has to come first.
        m_vmsObj = vmsObj

        '入力端子に関する情報群
        '入力の数を1とする
        m_nInput = 1
        ''入力端子の数だけコマンドを受け取る値が存在する
        ReDim m_inputName(m_nInput)
        m_inputName(0) = "ODBCSetting"
        '入力の自由度の設定
        m_inputChangeable = False

        '出力端子に関する情報群
        '出力端子のの数
        m_nOutput = 1
        '出力端子の数だけ出力値が存在する
        ReDim m_outputName(m_nOutput)

        ' Like the input names, the output array gets two slots, and only slot 0 is named.
        m_outputName(0) = "result"
        '出力の自由度
        m_outputChangeable = False

        'icon画像の読み込み
        m_iconImageName = "db_table.ico"

        'help参照名の設定
        m_helpContext = "1007"

        'VMS側に情報を渡す、vmsではsetIOInfo(v)が呼ばれる
        m_vmsObj.setIOInfo(m_nInput, m_inputName, m_inputChangeable, m_nOutput, m_outputName, m_outputChangeable, m_iconImageName, m_helpContext)

    End Sub

    ''' <summary>
    ''' entrance.vbようのコード。それ以外のオブジェクトはloadObject()を使うべき。
    ''' </summary>
    ''' <param name="vmsObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function loadObject(ByRef vmsObj As Object) As Boolean
        Try
            ' Reads from the object initSet stored, not from the vmsObj parameter. If this fails,
            ' dllRunNode stays Nothing and runDBImport can't start an import later.
            dllRunNode = m_vmsObj.getDllRunNode()
        Catch E As Exception
            print(E.Message)
        End Try

        ' Starts as True, and each failure below lowers it to False. The connection tests can only
        ' set it to False, never back to True.
        loadObject = True

        Dim inVdtName As String = m_vmsObj.getInputVdtFile(0).ToString

        Dim tmp_csvName As String = Path.GetTempFileName
        ' The input data is first converted to a temporary CSV so it can be read line by line.
        If Not m_vmsObj.copy_vdt_to_csv(inVdtName, tmp_csvName, "%f") Then
            print("copy vdt to csv failed.")
            loadObject = False
            Exit Function
        End If

        Dim sr As StreamReader = Nothing
        Try
            ' The CSV is read with code page 932 (Shift-JIS), the encoding the Japanese key names
            ' below are matched in.
            sr = New StreamReader(tmp_csvName, System.Text.Encoding.GetEncoding(932))
            Dim firstLine As String = sr.ReadLine
            Dim line As String = sr.ReadLine
            ' Only a file whose header marks it as key/value settings output is accepted. Anything
            ' else is refused with a message and a False result.
            If firstLine.Equals("VAPDBImportKey,VAPDBImportValue") Then
                While Not line Is Nothing
                    If line.StartsWith("DB種類,") Then
                        m_DBType = line.Replace("DB種類,", "")
                    End If
                    ' Lines are handled in file order, so a line counts as an ODBC field only
                    ' after the DB-type line has set m_DBType to ODBC. Until then, a data-source
                    ' line is taken as the file path.
                    If m_DBType.Equals("ODBC") Then
                        If line.StartsWith("データソース,") Then
                            m_DSNName = line.Replace("データソース,", "")
                        End If
                        If line.StartsWith("ユーザ名,") Then
                            m_UserName = line.Replace("ユーザ名,", "")
                        End If
                        If line.StartsWith("暗号化パスワード,") Then
                            Dim enc As New Encryption.Encryption
                            ' The stored password is encrypted, so it is decrypted here before it
                            ' goes into the connection string.
                            m_Password = enc.Decrypt(line.Replace("暗号化パスワード,", ""))
                        End If
                        If line.StartsWith("ドライバ名,") Then
                            m_DriverName = line.Replace("ドライバ名,", "")

                        End If
                    Else
                        If (line.StartsWith("データソース,")) Then
                            m_FilePath = line.Replace("データソース,", "")
                        End If
                    End If
                    line = sr.ReadLine
                End While
            Else
                print("ODBCSettingアイコンの結果を入力としてください")
                loadObject = False
                Exit Function
            End If
        Catch e As Exception
            print(e.Message)
        Finally
            ' The temp CSV is closed and deleted on every path, the refused input and a failed
            ' read included.
            If sr IsNot Nothing Then sr.Close()
            ' Path.GetTempFileName has already created this file, so it is removed here even if
            ' the conversion never wrote to it.
            If File.Exists(tmp_csvName) Then File.Delete(tmp_csvName)
        End Try

        If (m_DBType.Equals("ODBC")) Then
            ' For example, DSN "X", user "U" and password "P" give "Provider=MSDASQL;DSN=X;User
            ' ID=U;Password=P".
            m_connectionStr = _
                "Provider=MSDASQL;DSN=" + m_DSNName + ";User ID=" + m_UserName + ";Password=" + m_Password

            Try
                ' If this constructor throws, m_dbInfoGetter stays Nothing. The late-bound
                ' testConnection call below then throws too, and that catch sets the result to
                ' False.
                m_dbInfoGetter = New CallOdbcInfoExe.CallOdbcInfoExe( _
                                         m_vmsObj, _
                                         m_DSNName, _
                                         m_UserName, _
                                         m_Password, _
                                         m_DriverName _
                                         )
            Catch ex As Exception
                print(ex.Message)
            End Try

            Try
                Dim testConnectionBln As Boolean = _
                                                m_dbInfoGetter.testConnection(m_connectionStr)
                If testConnectionBln = False Then
                    MsgBox("データベースへの接続に失敗しました。")
                    loadObject = testConnectionBln
                End If

            Catch ex As Exception
                print(ex.Message)
                loadObject = False
            End Try

            Try
                ' A second helper is built for the ODBC case because getColInfo reads column
                ' information through m_dbInfo rather than through m_dbInfoGetter.
                m_dbInfo = New vmsDataHandling.clsDBInfo( _
                                                    m_vmsObj, _
                                                    m_DSNName, _
                                                    m_UserName, _
                                                    m_Password, _
                                                    m_DriverName _
                )
            Catch ex As Exception
                print(ex.Message)
                loadObject = False
            End Try
        Else
            'Access だったら 

            m_connectionStr = _
                "Provider=Microsoft.Jet.OLEDB.4.0" + ";Data Source =" + m_FilePath

            ' Any DB type other than ODBC, including an empty one when no type line was found,
            ' ends up on this file-based path.
            m_dbInfoGetter = New AccessInfo.access
            Try
                Dim testConnectionBln As Boolean = _
                                                m_dbInfoGetter.testConnection(m_connectionStr)
                If testConnectionBln = False Then
                    MsgBox("データベースへの接続に失敗しました。")
                    loadObject = testConnectionBln
                End If

            Catch ex As Exception
                print(ex.Message)
                loadObject = False
            End Try
        End If

    End Function

    ''' <summary>
    ''' DB問い合わせをおこない、成功したかどうかをbooleanで返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function run() As Boolean

        'サンプリング抽出結果透過の変数
        '透過する場合:true,透過しない:false
        Dim isSampling As String = ""

        ' The row-selection method is read only when this node's info file exists. Otherwise
        ' isSampling stays empty, which selects sampling.
        Dim sampleFile As String = m_vmsObj.getMyInfoFile.ToString()

        If System.IO.File.Exists(sampleFile) Then
            Dim readFlag As Boolean = m_vmsObj.readInfoMsg("行選択方法", isSampling)
            If (Not readFlag Or isSampling Is Nothing) Then
                isSampling = ""
                print("サンプリング方法の読み込みに失敗しました。")
            End If
        End If

        ' Only the exact value 全件選択 runs the full import (db_import). Every other value, including
        ' an empty or unreadable setting, runs the sampling import (dbs_import).
        If (isSampling.Equals("全件選択")) Then
            runDBImport(False)
        Else
            runDBImport(True)
        End If

        ' Returns True whatever runDBImport reports. The import's outcome is carried in
        ' m_vmsObj.runisOK instead.
        run = True
    End Function

    ''' <summary>
    ''' ODBCSettingのオブジェクトカスタムダイアログボックスの接続確認ボタンが押されたかどうかを示す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function paramFormCancelIsPushed() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' ライセンスがあればTrue
    ''' </summary>
    ''' <param name="appListStr"></param>
    ''' <param name="MsgWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function checkLicense(ByVal appListStr As String, ByRef MsgWindow As Object) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' VMSにログを出力
    ''' msgは固定でよい
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <remarks></remarks>
    Private Sub print(ByVal msg As String)
        Try
            ' If printing to the host fails, for example before initSet has stored the host
            ' object, the error is shown in a message box instead of being lost.
            m_vmsObj.printMsgToVMS(msg)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' VMS(旧VMS5)からの入力を受け付けて，出力を返す
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function operation(ByRef args() As Object) As Object()
        print("[ODBCSetting.operation]")

        Dim message As String = ""
        Dim arg As Object
        For Each arg In args
            message += arg.ToString()
        Next

        ' Shows the concatenated argument text in a message box.
        MsgBox(message, , "operation is called")

        ' res(2) declares an upper bound of 2, so the result has three slots and the third stays
        ' Nothing.
        Dim res(2) As Object
        res(0) = "Length of arguments"
        res(1) = args.Length

        operation = res
    End Function

    ''' <summary>
    ''' callDotNetDLL()から呼ばれる
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function callDotNetDLLMethod(ByRef args() As Object) As Object()
        Dim answer(0) As Object
        answer(0) = 0

        ' Dispatches on the command string in args(0). An unknown command returns {0}.
        If args(0).Equals("getTableNameList") Then
            If m_DBType.Equals("ODBC") Then
                Try
                    ' The ODBC helper fills m_tableList through its argument. The file helper, in
                    ' the branch below, returns the list instead.
                    If m_dbInfoGetter.getTablesNameList(m_tableList) = False Then
                        print("テーブル一覧が取得できませんでした")
                    End If
                Catch e As Exception
                    print(e.Message)
                    print("テーブル一覧が取得できませんでした")
                    ' On an exception, {0} is returned in place of a list. A False result only
                    ' prints a message and still returns whatever m_tableList holds.
                    Return answer
                End Try
            Else
                Try
                    m_tableList = m_dbInfoGetter.getTableNameList(m_connectionStr)
                Catch e As Exception
                    print("テーブル一覧が取得できませんでした")
                    Return answer
                End Try
            End If

            answer(0) = m_tableList

            Return answer
        ElseIf args(0).Equals("getColInfo") Then
            ' Cache hits happen only for names the non-ODBC branch of getColInfo has stored.
            If m_colDict.ContainsKey(args(1).ToString()) Then
                Return m_colDict.Item(args(1).ToString())
            Else
                Return getColInfo(args(1).ToString())
            End If

        ElseIf args(0).Equals("getTableRowCount") Then

            answer(0) = _
                m_dbInfoGetter.getTableRowCount(m_connectionStr, args(1).ToString)

            Return answer
        ElseIf args(0).Equals("runDll") Then
            ' answer(0) gets runDBImport's Boolean, and control falls through to the final Return.
            answer(0) = runDBImport(CBool(args(1).ToString()))
        Else
            Return answer
        End If

        Return answer
    End Function

    ''' <summary>
    ''' Returns {column names, type labels, third value}. The third value is the column count on the
    ''' ODBC path but the table's row count on the other path. If lookup fails, the slots can stay
    ''' as empty strings.
    ''' </summary>
    Public Function getColInfo(ByVal tableName As String) As Object()
        Dim result(2) As Object
        result(0) = ""
        result(1) = ""
        result(2) = ""

        If m_DBType.Equals("ODBC") Then
            Dim ncol As Integer = 0
            Dim nrow As Integer = 0
            Dim titles() As String = {}
            Dim types() As Int16 = {}
            Dim type_names() As String = {}

            ' A leading dot is added to the table name before it is passed to getDataSheetInfo.
            tableName = "." + tableName

            If (Not m_dbInfo.getDataSheetInfo(tableName, 100, ncol, nrow, titles, types, type_names)) Then
                m_vmsObj.printMsgToVMS("テーブルの列情報の取得に失敗しました")
            End If

            ' Short type codes are turned into display labels: "str" becomes 文字列, "dbl" becomes
            ' 実数, "int" becomes 整数. Any other code passes through unchanged.
            For i As Integer = 0 To type_names.Count() - 1

                '両側で定義 vmsDataHandling.vb(Convert_colType)

                If (type_names(i).Equals("str")) Then
                    type_names(i) = "文字列"
                End If
                If (type_names(i).Equals("dbl")) Then
                    type_names(i) = "実数"
                End If
                If (type_names(i).Equals("int")) Then
                    type_names(i) = "整数"
                End If
                'ここだけ「文字列」といった表示を返したかったためここで記述

            Next

            result(0) = titles 'Astring() As String
            result(1) = type_names 'Astring() As String
            result(2) = ncol

            Return result
        Else

            ' Without a helper there is nothing to query, so the empty-string result is returned.
            If m_dbInfoGetter Is Nothing Then
                Return result
            End If

            Try
                Dim info As System.Collections.ArrayList =
                                            m_dbInfoGetter.getTableColumn(m_connectionStr, tableName)

                Dim columnName As String = ""
                Dim type As String = ""
                ' With no columns, New String(-1) {} makes empty arrays, so the loop is skipped
                ' and empty name and label arrays are returned.
                Dim typeLabels() As String = _
                                        New String(info.Count - 1) {}
                Dim columnNames() As String = _
                                        New String(info.Count - 1) {}

                If info.Count > 0 Then

                    Dim i As Integer
                    For i = 0 To info.Count - 1

                        columnName = info.Item(i)(0).ToString()
                        type = info.Item(i)(1).ToString()

                        ' Types are sorted by their leading text, and the integer prefixes are
                        ' tested first. For example, "SMALLINT" becomes 整数, "Double" becomes 実数,
                        ' and "VARCHAR" becomes 文字列.
                        If type.StartsWith("Int") Or
                            type.StartsWith("int") Or
                            type.StartsWith("SMALLINT") Or
                            type.StartsWith("BIGINT") Or
                            type.StartsWith("Byte") Then

                            typeLabels(i) = "整数"

                        ElseIf type.StartsWith("Num") Or
                            type.StartsWith("num") Or
                            type.StartsWith("Double") Or
                            type.StartsWith("double") Or
                            type.StartsWith("DECIMAL") Or
                            type.StartsWith("DOUBLE") Or
                            type.StartsWith("REAL") Or
                            type.StartsWith("SMALLMONEY") Then

                            typeLabels(i) = "実数"

                        Else

                            typeLabels(i) = "文字列"

                        End If

                        columnNames(i) = columnName

                    Next

                End If

                result(0) = columnNames
                result(1) = typeLabels
                result(2) = m_dbInfoGetter.getTableRowCount(m_connectionStr, tableName)

                ' Dictionary.Add throws on a name that is already stored. The catch below then
                ' still returns the filled result.
                m_colDict.Add(tableName, result)

                Return result
            Catch ex As Exception
                print(ex.Message)

                Return result
            End Try
        End If

        End Function

    ''' <summary>
    ''' DLL実行時における外部要因による停止
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function status() As Double
        ' Reads the progress value that the DLL server writes to statusF. The wait loop in
        ' runDBImport stops once this value exceeds 100.
        Dim fr As System.IO.FileStream
        Dim sr As System.IO.StreamReader
        Dim s As String = ""
        status = 0.0

        If System.IO.File.Exists(statusF) Then
            '読み取り
            fr = New System.IO.FileStream(statusF, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            sr = New StreamReader(fr, System.Text.Encoding.GetEncoding("shift-jis"))
            Try
                s = sr.ReadToEnd()
                ' An empty or unparsable file throws, and that exception is swallowed, so the
                ' result stays 0.0. A value of 0 or below is also reported as 0.0.
                If Double.Parse(s) > 0 Then
                    status = Double.Parse(s)
                End If
            Catch e As Exception

            Finally
                If sr Is Nothing = False Then
                    fr.Close()
                    sr.Close()
                End If
            End Try
        Else
            status = 0.0
        End If

    End Function

    ''' <remarks>追加によるTrue透過</remarks>
    Private Function runDBImport(ByVal isSampling As Boolean) As Boolean
        m_vmsObj.printMsgToVMS("実行開始..")

        Try
            'ODBC_Selecetの透過実行
            Dim args As New dllArgument
            ' True selects the sampling entry point dbs_import, and False selects the full import
            ' db_import. Both live in DataImport.dll under the host's systemCmd folder.
            If isSampling Then
                args.funName = "dbs_import"
            Else
                args.funName = "db_import"
            End If
            args.dllPath = m_vmsObj.systemCmd & "/DataImport.dll"
            args.nInt = 2
            args.nDbl = 2
            args.nlng = 2

            ' ReDim to an upper bound of nInt makes three slots. Only the first two are set, and
            ' they are all sent to startRuning along with the counts.
            ReDim args.intArgs(args.nInt)
            args.intArgs(0) = 0
            args.intArgs(1) = 0

            ReDim args.dblArgs(args.nDbl)
            args.dblArgs(0) = 0.0
            args.dblArgs(1) = 0.0

            ReDim args.lngArgs(args.nlng)
            args.lngArgs(0) = 0
            args.lngArgs(1) = 0

            ''定数でパスを保持しておく
            args.strArgs1 = m_vmsObj.getMyInfoFile.ToString
            ' The DLL receives this node's info-file path and the connection string built by
            ' loadObject as its two string arguments.
            args.strArgs2 = m_connectionStr

            Dim nowCnt As Integer = 0
            ''実行停止・モニタ用一時ファイル
            '' 処理が１つ行われる毎に1ずつ増える
            statusF = System.IO.Path.GetTempFileName() 'モニタ処理
            ansF = System.IO.Path.GetTempFileName()
            stopF = System.IO.Path.GetTempFileName() ''実行を止める時全てのモニタアプリから１が書かれる

            If System.IO.File.Exists(stopF) = False Then
                Dim sw As New StreamWriter(stopF, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
                sw.WriteLine("0")
                sw.Close()
            End If

            Dim hwnd As System.IntPtr
            Dim serverProcessId As Integer
            Dim DllProc As Process
            hwnd = dllRunNode.getServerHwnd()
            GetWindowThreadProcessId(hwnd, serverProcessId)
            ' The server process is found from its window, so an exit by the server can end the
            ' wait loop.
            DllProc = Process.GetProcessById(serverProcessId)

            Dim DllHasExited As Boolean = True
            Try
                ' This check only confirms that the process can be queried. If it throws, the
                ' import is abandoned and the Finally block still removes the temp files.
                DllHasExited = DllProc.HasExited()
            Catch ex As Exception
                print(ex.Message)
                Return False
            End Try

            Try
                dllRunNode.startRuning(args.funName, args.dllPath, args.nInt, args.nDbl, args.nlng, _
                                args.strArgs1, args.strArgs2, _
                                args.intArgs, args.dblArgs, args.lngArgs, nowCnt, statusF, ansF, stopF)
            Catch e As Exception
                print("DBインポートの実行に失敗しました。")
                print(e.Message)
                Return False
            End Try

            ''nodeRunが処理し終わるまで待機
            While (dllRunNode Is Nothing = False) And System.IO.File.Exists(statusF + ".finished") = False
                If status() > 100 Or DllProc.HasExited Or Not System.IO.File.Exists(stopF) Then
                    Exit While
                End If
                Thread.Sleep(100)
            End While

            ' Reset before the result is checked, so a True left over from an earlier run can't be
            ' reported for this one.
            m_vmsObj.runisOK = False
            If dllRunNode.getResult().Equals(0) Then
                Try
                    dllRunNode.setResultValues(args.intArgs, args.dblArgs, args.lngArgs)
                    ' setResultValues fills the argument arrays back from the server. A zero in
                    ' lngArgs(0) means no data was returned, so no output is written.
                    If (args.lngArgs(0).Equals(0)) Then
                        print("DBインポートの結果が取得できません。")
                    Else
                        ' The returned data is written to this node's output data file, and only
                        ' then is the run marked as successful.
                        dllRunNode.ds_write_to_binary_file(args.lngArgs(0), m_vmsObj.getOutputVdtFile(0).ToString)
                        m_vmsObj.runisOK = True
                    End If
                Catch e As Exception
                    print("DBインポートの結果が取得できません。")
                    print(e.Message)
                End Try
            Else
                print("データインポートに失敗しました")
            End If

            If Not dllRunNode Is Nothing Then

                Try
                    dllRunNode.Disconnect()
                Catch e As Exception
                    'マニュアル実行でここに来る
                End Try
                ''エラーが発生する・・・けど実行する意味がよくわからないので無問題なら消してしまったほうがいい

            End If

        Catch e As Exception
            print(e.Message)
            Return False
        Finally
            ' The monitor files go on every path, the early returns and a throw included.
            If System.IO.File.Exists(stopF) Then System.IO.File.Delete(stopF)
            If System.IO.File.Exists(statusF) Then System.IO.File.Delete(statusF)
            If System.IO.File.Exists(ansF) Then System.IO.File.Delete(ansF)
        End Try

        ' runisOK is True only when the import gave a result and its output file was written.
        Return m_vmsObj.runisOK
    End Function

    ''' <summary>
    ''' ODBCSelect出力する入力データフォーマット
    ''' </summary>
    ''' <param name="format"></param>
    ''' <remarks></remarks>
    Public Sub getInputFormat(ByRef format As String)
        ' Tells the host that this node's input is database settings.
        format = "database"
    End Sub

    ''' <summary>
    ''' Groups the values passed to dllRunNode.startRuning: the entry-point name, the DLL path, the
    ''' element counts of the three numeric arrays, those arrays, and the two string arguments.
    ''' </summary>
    Private Structure dllArgument
        Public funName As String
        Dim dllPath As Object
        Public nInt As Int16
        Public nDbl As Int16
        Public nlng As Int16
        Public intArgs() As Int16
        Public dblArgs() As Double
        Public lngArgs() As Integer
        Public strArgs1 As String
        Public strArgs2 As String
    End Structure

End Class
