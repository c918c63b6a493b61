' Rewrites stored scripts and result names so that saved steps point at the current database
' connection, the current DBName and the configured output folder, and writes the small script and
' parameter files that turn a result into a file. replaceResult2SnGDict and
' replaceDataInfo2DeleteScriptDict pass each stored script through changeScriptForRun, which reads
' it line by line. replaceName2OutputDataInfoDict renames output entries and re-keys them without
' changing their position. The rewriting functions return their input unchanged when an exception
' occurs, while the make functions return False. The form fields name2OutputDataInfo, result2SnG,
' dataInfo2DeleteScript, DBName and m_dbScript are shared by all of these methods.
Imports System.IO

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    'dbList追加に伴って宣言

    Private Function changeScriptForRun(ByVal script As String, Optional ByVal oldOwner As String = "") As String
        ' Builds changeScript by copying lines with CRLF endings, dropping some marker lines and
        ' rewriting others in place. An empty script never enters the loop, so the result is
        ' Nothing.
        Dim changeScript As String = Nothing
        Dim sr As StringReader = Nothing
        Dim line As String
        Dim index As Integer
        Dim end_word As Integer
        Dim file_list() As String = Nothing
        Dim outputFolder As String
        Dim viewMarker As String
        Dim tableMarker As String
        ' Only the single non-empty line that follows exactly this text is treated as the
        ' statement naming the newly created result.
        Dim runSQL2form As String = "run_sql_on_db(def, createSQL, ""StopInError"");"
        Dim startChange As Boolean = False, inRead As Boolean = False, inCreateSQL As Boolean = False
        Dim afterRunSQL As Boolean = False
        Dim driver As String, folderDBName As String
        Dim prevReadLine As String = Nothing

        Dim tblNameRed As String = ""
        viewMarker = ""
        tableMarker = ""
        Dim Database As String
        Dim Owner As String
        Dim Pwd As String
        Dim matchOwner As String
        Dim tmpLine As String
        Dim newName As String
        Dim createSQLName As String = ""
        Dim tempFile As String = Nothing
        Dim I As Integer
        Dim ScriptReplace() As String
        Dim tblArray() As String

        matchOwner = " where owner = '"
        Database = ""
        Owner = ""
        Pwd = ""
        driver = ""
        ReDim ScriptReplace(0)
        ReDim tblArray(0)

        Try
            '書き込み用にDB接続情報を取得しておきます
            '2015/03/04:バックアップ時に接続情報が削除されるようになったため
            m_dbScript.getDBInfo(Database, Owner, Pwd, driver)

            ' If no selected table names are returned, both markers stay empty and both arrays
            ' keep one Nothing element. IndexOf("") is then 0, so the first line after
            ' createSQL=#begin still matches, and the replace loop changes nothing because Nothing
            ' equals Nothing.
            modCommon.m_vmsObj.readInfoMsg("選択DBテーブル名", tblNameRed)
            If tblNameRed <> "" Then

                ' Only the first ten characters of the generated CREATE TABLE and CREATE VIEW text
                ' are used to find the statement line inside a createSQL block.
                tableMarker = m_dbScript.getCreateTableScript("TABLE", "", 0, True).Substring(0, 10)
                viewMarker = m_dbScript.getCreateTableScript("VIEW", "", 1, True).Substring(0, 10)

                '2015/03/04:バックアップ時に選択されたテーブルリストを元に
                '置換スクリプトを作成してリストスクリプトを読み替える
                tblArray = Split(tblNameRed, ifoJoinDelm)
                ' The two calls give index-aligned arrays: ScriptReplace from the selected tables,
                ' then tblArray overwritten from DBTblList. If tblArray is shorter than
                ' ScriptReplace, indexing throws and the catch returns the original script.
                getDBReplaceScript(tblArray, ScriptReplace)
                getDBReplaceScript(DBTblList, tblArray)
            End If

            sr = New StringReader(script)

            While sr.Peek >= 0

                line = sr.ReadLine
                '#beginを検索
                If line.IndexOf("#begin") = 0 Then
                    ' The #begin line and the file-list line after it are not copied to the
                    ' output; the list goes to a temp file that the later read_file line points
                    ' to.
                    startChange = True

                    '次の行はカンマ区切りのファイルリスト
                    line = sr.ReadLine
                    file_list = Split(line, ",")
                    tempFile = m_vmsObj.getOneTempFile()
                    writeArrayToText(file_list, Nothing, tempFile, False)
                Else
                    '終わり検索
                    If line.IndexOf("#end") > 0 And startChange Then
                        ' #end must appear after position 0, and this line is omitted from the
                        ' output as well.
                        inRead = True   '読み込みモードON
                    Else
                        If InStr(1, line, "as.table") > 0 Then
                            ' Reaching as.table outside a #begin…#end section means the script is
                            ' not in the expected layout, so the whole input is returned
                            ' untouched.
                            If startChange And inRead Then '開始部後の変換ON、read中
                                'table定義部は終わり
                                changeScript = deleteEndDelm(changeScript, vbCrLf)
                                line = "read_file(" & quote(tempFile) & ");"   '書き換え最終の一文

                                startChange = False '変換モードOFF
                                inRead = False   '読み込みモードOFF
                            Else
                                '変換対象外のスクリプトはそのまま返す
                                Return script
                            End If
                        ElseIf InStr(1, line, "table = read_file(") > 0 Then
                            ' The line is compared only with the most recent read_file line; a
                            ' repeat is dropped, and a different line becomes the new reference.
                            If prevReadLine = Nothing Then
                                prevReadLine = line
                            ElseIf prevReadLine = line Then
                                '前回と同じread_file行は出力しない
                                Continue While
                            Else
                                prevReadLine = line
                            End If
                        ElseIf InStr(1, line, "outputFolder1 = ") > 0 And InStrRev(line, "//") > 0 Then
                            'DB連結時の追加部
                            '2015/03/05:outputフォルダがbigDHの設定にしたがって変更される場合があるため、古いoutputフォルダではフォルダが存在せず書き込めない
                            'outputフォルダが設定されていた場合、アウトプットパス設定を変更する
                            outputFolder = modCommon.BigDataProperty.OutputFolder
                            ' For outputFolder1 = "C:\old\db1"; // the text between the last
                            ' backslash and the last quote is db1, so the line becomes
                            ' outputFolder1 = followed by OutputFolder\db1 quoted through quote,
                            ' then "; //".
                            index = line.LastIndexOf("\") + 1
                            end_word = line.LastIndexOf("""")

                            folderDBName = line.Substring(index, end_word - index)

                            outputFolder = "outputFolder1 = " & quote(outputFolder & "\" & folderDBName) & "; //"   '出力パスはbigDHの設定にしたがう

                            If line <> outputFolder Then
                                line = outputFolder
                            End If
                        ElseIf line.IndexOf("createSQL=#begin") = 0 Then
                            inCreateSQL = True  'createSQL部に入る
                        Else
                            '本文処理
                            If inCreateSQL And ((line.IndexOf(tableMarker) >= 0) Or (line.IndexOf(viewMarker) >= 0)) Then
                                For I = 0 To ScriptReplace.Length - 1
                                    If ScriptReplace(I) <> tblArray(I) Then
                                        line = line.Replace(ScriptReplace(I), tblArray(I))
                                    End If
                                Next
                                inCreateSQL = False
                            ElseIf line.IndexOf("def={") = 0 Then
                                ' Each value runs from its key to the next double quote and is
                                ' replaced with what getDBInfo returned. A def={ line without User
                                ' ID= is dropped from the output.
                                If line.IndexOf("User ID=") >= 0 Then
                                    index = line.IndexOf("DSN=") + "DSN=".Length
                                    end_word = line.IndexOf("""", index)
                                    tmpLine = line.Substring(index, end_word - index)
                                    line = line.Replace("DSN=" & tmpLine, "DSN=" & Database)
                                    index = line.IndexOf("User ID=") + "User ID=".Length
                                    end_word = line.IndexOf("""", index)
                                    tmpLine = line.Substring(index, end_word - index)
                                    line = line.Replace("User ID=" & tmpLine, "User ID=" & Owner)

                                    oldOwner = tmpLine.ToUpper

                                    index = line.IndexOf("Password=") + "Password=".Length
                                    end_word = line.IndexOf("""", index)
                                    tmpLine = line.Substring(index, end_word - index)
                                    line = line.Replace("Password=" & tmpLine, "Password=" & Pwd)
                                Else
                                    Continue While
                                End If
                            ElseIf line.IndexOf(matchOwner) > 0 Then
                                '何もしない
                            Else
                                If line = "result=""OK"";" Then
                                    '最終行はそのまま
                                ElseIf afterRunSQL And line <> "" Then
                                    '今回の作成物
                                    index = line.LastIndexOf("?") + 1
                                    end_word = line.LastIndexOf(");")
                                    If index < 0 Or end_word < 0 Then Continue While
                                    tmpLine = line.Substring(index, end_word - index)
                                    For I = 0 To name2OutputDataInfo.Count - 1
                                        Dim tempDT As DataInfo
                                        tempDT = name2OutputDataInfo(I)
                                        ' Matching uses the names currently in
                                        ' name2OutputDataInfo, so the result depends on whether
                                        ' those entries have been renamed yet. getResultName is
                                        ' applied twice, and Replace changes every occurrence of
                                        ' the old name in the line.
                                        If tempDT.ExistVdt And tempDT.Name.Replace(".", "_") = tmpLine Then
                                            createSQLName = modCommon.getResultName(tempDT.Name)

                                            'read_file書換
                                            createSQLName = modCommon.getResultName(createSQLName)

                                            newName = DBName & "_" & createSQLName

                                            line = line.Replace(tmpLine, newName)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' afterRunSQL lasts only for the one line written right after the
                        ' run_sql_on_db line; lines skipped with Continue While leave it as it
                        ' was.
                        afterRunSQL = False
                        If line = runSQL2form Then
                            afterRunSQL = True
                        End If

                        changeScript = changeScript & line & vbCrLf
                    End If
                End If
            End While
        Catch ex As Exception
            '実行情報がないスクリプトはそのまま再生されるため、変換失敗は元のスクリプトに戻り実行されることとする
            changeScript = script
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

        Return changeScript
    End Function

    ''' <summary>
    ''' Only lines starting with "## " change: every "## " in the line is removed, oldDB. becomes
    ''' newDB., and one prefix is restored. Every line, including the last, ends with CRLF, and an
    ''' exception returns the input.
    ''' </summary>
    Private Function replaceResultNameForGUI(ByVal script As String, ByVal driver As String, ByVal oldDB As String, ByVal oldOwner As String, ByVal newDB As String, ByVal newOwner As String) As String
        Dim replacedScript As String = ""
        Dim sr As StringReader = Nothing
        Dim line As String
        Dim result As String
        Dim tbName As String
        Try
            sr = New StringReader(script)

            While sr.Peek >= 0
                line = sr.ReadLine
                If line.IndexOf("## ") = 0 Then
                    result = line.Replace("## ", "")
                    ' With oldDB db1 and newDB db2, "## db1.t1" becomes "## db2.t1".
                    tbName = result.Replace(oldDB & ".", newDB & ".")
                    line = "## " & tbName
                End If

                replacedScript = replacedScript & line & vbCrLf
            End While

        Catch ex As Exception
            replacedScript = script
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
        Return replacedScript
    End Function

    ''' <summary>
    ''' Each entry's value holds two scripts: index 0 is rewritten by changeScriptForRun and index 1
    ''' by replaceResultNameForGUI, which maps the key's database name to DBName.
    ''' </summary>
    Private Sub replaceResult2SnGDict(ByVal driver As String, ByVal oldOwner As String, ByVal newOwner As String)
        Dim tbFullName As String, tbDB As String, tbName As String
        Dim runScripts As Object, runScript As String, vdpScript As String
        For I As Integer = 0 To result2SnG.Count - 1
            tbFullName = result2SnG.Keys(I)
            runScripts = result2SnG(I)
            tbDB = getDBName(tbFullName)
            tbName = tbFullName.Replace(tbDB & ".", DBName & ".")

            runScript = runScripts(0)
            vdpScript = runScripts(1)

            runScript = changeScriptForRun(runScript)
            vdpScript = replaceResultNameForGUI(vdpScript, driver, tbDB, oldOwner, DBName, newOwner)

            ' When the key has no prefix to rename, both scripts are updated under the same key.
            If tbName = tbFullName Then
                result2SnG(tbFullName)(0) = runScript
                result2SnG(tbFullName)(1) = vdpScript
            Else
                Dim scriptArray() As String
                ReDim scriptArray(1)
                scriptArray(0) = runScript
                scriptArray(1) = vdpScript
                result2SnG.Insert(I, tbName, scriptArray)
                result2SnG.Remove(tbFullName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Renames each output entry to DBName plus its result name and updates its data path, tree
    ''' node name and full name to match. It then re-keys the dictionary in place, as result2SnG is
    ''' re-keyed.
    ''' </summary>
    Private Sub replaceName2OutputDataInfoDict(ByVal driver As String, ByVal oldOwner As String, ByVal newOwner As String)
        Dim oldDB As String
        Dim info As DataInfo
        Dim nodeName As String, node As TreeNode
        Dim orgDBName As String, newDBName As String
        Dim dataPath As String, tbName As String
        For I As Integer = 0 To name2OutputDataInfo.Count - 1
            info = name2OutputDataInfo(I)
            ' VAP and BD entries keep their names, paths and nodes.
            If info.Type = DataType.IsVAP Or info.Type = DataType.IsBD Then Continue For
            oldDB = getDBName(info.Name)
            tbName = getResultName(info.Name)
            dataPath = info.DataPath
            If dataPath IsNot Nothing Then
                ' For a Name of db1.t1 and DBName db2, the path segment db1_t1 becomes db2_
                ' followed by getResultName's value.
                dataPath = dataPath.Replace(info.Name.Replace(".", "_"), DBName & "_" & tbName)
                info.DataPath = dataPath
            End If

            info.Name = DBName & "." & tbName

            ' The leading backslash limits the FullName change to a path segment that starts with
            ' the old database name.
            orgDBName = "\" & oldDB & "."
            newDBName = "\" & DBName & "."

            node = info.Node
            node.Name = node.Name.Replace(oldDB & ".", DBName & ".")
            info.FullName = info.FullName.Replace(orgDBName, newDBName)

            nodeName = name2OutputDataInfo.Keys(I)
            If nodeName <> info.Name Then
                name2OutputDataInfo.Insert(I, info.Name, info)
                name2OutputDataInfo.Remove(nodeName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keys stay as they are; each value is replaced by index, and the database name derived from
    ''' the key is passed as the oldOwner argument.
    ''' </summary>
    Private Sub replaceDataInfo2DeleteScriptDict()
        Dim info As DataInfo, oldDB As String = ""
        For I As Integer = 0 To dataInfo2DeleteScript.Count - 1
            info = dataInfo2DeleteScript.Keys(I)
            oldDB = getResultName(info.Name)
            oldDB = getDBName(oldDB)
            Dim script As String = changeScriptForRun(dataInfo2DeleteScript(I), oldDB)
            dataInfo2DeleteScript(I) = script
        Next

    End Sub

    ''' <summary>
    ''' Splits the script into blocks at blank lines and inserts replaceLine at the position
    ''' recorded after the last "}" of each block, or at the block start if it has none.
    ''' </summary>
    Private Function insertScriptOutputFolder(ByVal script As String) As String
        Dim insertScript As String = "", sr As StringReader = Nothing
        Dim line As String, index As Integer = 0, addLine As Boolean = False
        Dim outputFolder As String = modCommon.BigDataProperty.OutputFolder
        Dim sqlList As ArrayList = New ArrayList
        Dim replaceLine As String = ""

        Try

            sr = New StringReader(script)
            addLine = False
            While sr.Peek >= 0
                line = sr.ReadLine
                ' The position is taken before the "}" line is appended, so adding its length and
                ' the line break points just past it. index starts again at 0 in each block;
                ' replaceLine carries over from block to block.
                If line = "}" Then
                    index = insertScript.Length + line.Length + vbCrLf.Length
                ElseIf line = "" Then
                    ' The blank line is not kept, but every block ends with CRLF and Join adds
                    ' another, so the blank line comes back. Consecutive blank lines make an empty
                    ' block, which still receives replaceLine once it is set.
                    addLine = True
                ElseIf line.IndexOf("( ""vdtFiles"" )") >= 0 Then
                    replaceLine = "outputFolder = " & quote(outputFolder) & ";" & vbCrLf
                End If

                If addLine Then
                    sqlList.Add(insertScript.Insert(index, replaceLine))
                    addLine = False
                    insertScript = ""
                    index = 0
                Else
                    insertScript = insertScript & line & vbCrLf
                End If
            End While

            sqlList.Add(insertScript.Insert(index, replaceLine))
            Dim resultString As String = String.Join(vbCrLf, CType(sqlList.ToArray(GetType(String)), String()))

            Return resultString

        Catch ex As Exception
            ' On any exception the original script is returned.
            insertScript = script
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

        Return insertScript
    End Function

    ''' <summary>
    ''' Writes a two-line script that sets result to OK and dumps it to resultFile, then runs it
    ''' from a temp file. It returns True only if runMyScript succeeds, and an exception leaves
    ''' False.
    ''' </summary>
    Private Function makeResultOK(ByRef resultFile As String) As Boolean
        makeResultOK = False

        Dim rSampleScript As String
        Dim tempWork As String

        Try
            tempWork = m_vmsObj.getOneTempFile()

            Dim xmlDoc As XElement = <VAPScript>
result = "OK";
dump_to_file(result, "<%= resultFile %>" );
</VAPScript>
            '2015/02/05:日本語用の文字コードと引数を追加
            rSampleScript = xmlDoc.Value

            '書き込む
            My.Computer.FileSystem.WriteAllText(tempWork, rSampleScript, False, SJISencode)

            If Not m_vmsObj.runMyScript(tempWork, myName) Then
                Exit Function
            End If

            makeResultOK = True

        Catch ex As Exception

        End Try

    End Function

    Private Function makeResultVDT(ByVal result As String, ByVal txtFile As String, ByVal scriptFile As String, ByVal resultFile As String, ByVal kind As String) As Boolean
        makeResultVDT = False

        Dim rSampleScript As String

        Try
            '結果を作る
            If kind = "R" Then
                ' Kinds other than R and DB write no parameter file, so txtFile must already exist
                ' for the read_file line to work.
                If Not makeResultTxtForR(result, txtFile) Then
                    Exit Function
                End If
            ElseIf kind = "DB" Then
                If Not makeResultTxtForDB(result, txtFile) Then
                    Exit Function
                End If
            End If

            '書く
            Dim xmlDoc As XElement = <VAPScript>
result = read_file( "<%= txtFile %>" );
dump_to_file(result, "<%= resultFile %>" );
</VAPScript>
            '2015/02/05:日本語用の文字コードと引数を追加
            rSampleScript = xmlDoc.Value

            '書き込む
            My.Computer.FileSystem.WriteAllText(scriptFile, rSampleScript, False, SJISencode)

            ' Returns True only if the parameter file, the script file and the run all succeed.
            If Not m_vmsObj.runMyScript(scriptFile, myName) Then
                Exit Function
            End If

            makeResultVDT = True

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' For result r1 and resultFile out.vdt, this returns an if(not is.null(r1)) guard around
    ''' dump_to_file(r1, …) with out.vdt passed through quote, ending with CRLF.
    ''' </summary>
    Private Function getMakeResultForVAP(ByVal result As String, ByVal resultFile As String) As String

        getMakeResultForVAP = "if(not is.null(" & result & ")){ dump_to_file( " & result & ", " & quote(resultFile) & " ); }" & vbCrLf

    End Function

    ''' <summary>
    ''' Writes a parameter,value text file that holds the connection details, the table name, the
    ''' row and column counts, one name,type line per column and a closing end-mark line.
    ''' </summary>
    Private Function makeResultTxtForDB(ByVal result As String, ByRef resultFile As String) As Boolean
        makeResultTxtForDB = False

        Dim sw As StreamWriter = Nothing
        Dim driver As String = "", id As String = "", DSN As String = "", pwd As String = ""
        Dim colName() As String = New String(0) {}, colNo() As Short = New Short(0) {}, sqltype() As String = New String(0) {}
        Dim nrow As Integer, ncol As Integer

        Try
            sw = New StreamWriter(resultFile, False, SJISencode)

            sw.WriteLine("parameter,value")

            m_dbScript.getDBInfo(DSN, id, pwd, driver)

            sw.WriteLine("id," & id)
            sw.WriteLine("password," & pwd)
            sw.WriteLine("DSN," & DSN)
            sw.WriteLine("tblname," & modCommon.getResultName(result))
            sw.WriteLine("encoding,cp932")

            ' If the sheet information cannot be read, the file keeps only the lines written so
            ' far and the function returns False.
            If Not getDataSheetInfo(result, 100, nrow, ncol, colName, colNo, sqltype) Then Exit Try

            sw.WriteLine("nrow," & CStr(nrow))
            sw.WriteLine("ncol," & CStr(ncol))

            ' sqltype must have at least as many entries as colName, otherwise the exception makes
            ' the function return False.
            For I As Integer = 0 To colName.Length - 1
                sw.WriteLine(colName(I) & "," & sqltype(I).ToString)
            Next

            sw.WriteLine(gv2EndMark & "," & gv2EndMark)

            makeResultTxtForDB = True

        Catch ex As Exception
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try

    End Function

    ''' <summary>
    ''' Writes a VRPparam,value file for the object named by result, with channel 0, the counts, one
    ''' name,number line per column and the end-mark line.
    ''' </summary>
    Private Function makeResultTxtForR(ByVal result As String, ByRef resultFile As String) As Boolean
        makeResultTxtForR = False

        Dim sw As StreamWriter = Nothing
        Dim colName() As String = New String() {}, colNo() As Integer = New Integer() {}
        Dim nrow As Integer, ncol As Integer

        Try
            sw = New StreamWriter(resultFile, False, SJISencode)

            sw.WriteLine("VRPparam,value")
            sw.WriteLine("objname," & result)
            sw.WriteLine("channel,0")
            sw.WriteLine("encoding,cp932")

            ' If getRDfInfo fails, the partly written file is closed and False is returned.
            If Not RModCommon.m_RUtils.getRDfInfo(result, nrow, ncol, colName, colNo, False) Then Exit Try

            sw.WriteLine("nrow," & CStr(nrow))
            sw.WriteLine("ncol," & CStr(ncol))

            For I As Integer = 0 To colName.Length - 1
                sw.WriteLine(colName(I) & "," & colNo(I).ToString)
            Next

            sw.WriteLine(gv2EndMark & "," & gv2EndMark)

            makeResultTxtForR = True

        Catch ex As Exception
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try

    End Function

End Class
