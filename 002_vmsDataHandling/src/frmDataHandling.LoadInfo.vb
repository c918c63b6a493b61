' Restores the saved state of the data handling form from Shift-JIS key=value info files and from
' info messages held by m_vmsObj. Each loader returns False on a missing file, a count mismatch or
' any exception. loadInfoFile fixes the order of the loaders. The data loader builds result
' DataInfo objects in name2OutputDataInfo and links each one to its parent. loadInfoSpt then maps
' result names in result2SnG to script pairs and result DataInfo objects to delete scripts, and
' loadInfoGUI fills the second slot of each pair with that result's GUI text. The main-info
' loaders check the ODBC driver, take the DB name from the selected tables, and write a script
' file that reads the VAP and BD inputs ahead of the stored definitions.
Imports VRPCore
Imports BDMCommon.VAPCommon
Imports System.Collections.Specialized
Imports System.Text

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    '==============================================================================
    ' functionName: loadInfoData
    ' 機能        : データ情報取得
    ' 返り値      : 読込可否
    '==============================================================================
    Private Function loadInfoData() As Boolean
        Dim index As Integer
        Dim dataName As String                                          'データ名
        Dim parentName As String
        Dim light_Flag As Integer                                       '軽処理フラグ
        Dim O_Flag As Boolean                                           '統合スクリプトフラグ
        ' Index of the next output VDT file taken from m_vmsObj. Only integrated results outside
        ' the light table/view case advance it, so their result lines must appear in the same
        ' order as the output VDT files.
        Dim outCount As Integer
        Dim resultCount As Integer                                      '結果数
        Dim num As Integer
        Dim index2 As Integer
        Dim parentDir As String
        Dim tmp As DataInfo
        Dim infoList() As DataInfo
        Dim tmpDataPath As String

        Dim sReader As System.IO.StreamReader = Nothing
        Dim line As String
        Dim tmpPosition_Size() As String = New String(3) {}             '位置とサイズ配列
        Dim existVdt As Boolean = True
        Dim prjFlow As Object

        ' The result stays False on every early Exit Function and becomes True only after the
        ' whole file has been read.
        loadInfoData = False
        outCount = 0                                                    'VDTファイルカウント

        Try

            ' A missing file returns False and leaves all state unchanged.
            If System.IO.File.Exists(ifoDataFile) = False Then
                Exit Function
            End If

            '1> データ情報(出力数・入力数)を読み込む

            prjFlow = m_vmsObj.getVmsPrjFlow(m_myIconKey)

            ' Placeholder so that infoList is never Nothing. The 結果数 line resizes it and must come
            ' before any 結果N line; otherwise writing past index 0 throws and the load fails.
            ReDim infoList(0)

            '初期設定ファイル読込
            sReader = New System.IO.StreamReader(ifoDataFile, SJISencode)

            Do While sReader.Peek() >= 0

                Dim key As String = Nothing
                Dim val As String = Nothing

                line = sReader.ReadLine()
                getBothSides(line, key, val, "=")

                ' The exact match must be tested before the Like pattern, because 入力数 also matches
                ' 入力*. The same holds for 結果数 and 結果*.
                If StrComp(key, "入力数") = 0 Then                              '入力数取得

                    num = CInt(val)
                    ' The stored input count must equal the number of inputs already in
                    ' name2InputDataInfo. For example, a file saying 3 while two inputs are loaded
                    ' ends the load with False.
                    If num <> name2InputDataInfo.Count Then
                        Exit Function
                    End If

                ElseIf key Like "入力*" Then                                    '入力情報取得

                    Dim tmpArr() As String = New String(0) {}
                    Dim dataIdx As Integer

                    ' Input numbers are 1-based, so 入力2 addresses item 1 of name2InputDataInfo.
                    ' Only the second field, the visibility, is used.
                    dataIdx = CInt(Replace(key, "入力", ""))
                    tmpArr = Split(val, ifoJoinDelm)

                    tmp = CType(name2InputDataInfo.Item(dataIdx - 1), DataInfo)

                    tmp.Visible = CBool(tmpArr(1))

                ElseIf StrComp(key, "結果数") = 0 Then                          '結果数取得

                    resultCount = CInt(val)
                    ' 結果数=0 gives an empty array, and any later 結果N line then exits through the
                    ' range check below.
                    ReDim infoList(resultCount - 1)

                ElseIf key Like "結果*" Then

                    Dim tmpArr() As String = New String(0) {}
                    Dim dtSt() As String = New String(0) {}
                    Dim dataIdx As Integer
                    Dim fullName As String

                    ' Result numbers are also 1-based. A number above 結果数 returns False, and 結果0
                    ' yields index -1, which throws and is turned into False by the Catch.
                    dataIdx = CInt(Replace(key, "結果", ""))
                    If dataIdx > resultCount Then
                        Exit Function
                    End If

                    tmpArr = Split(val, ifoJoinDelm)                            '項目区切りで分割
                    fullName = tmpArr(0)                                        '、ツリー情報取得
                    dtSt = Split(fullName, ifoTreeDelm)
                    ' The data name is the last segment of the tree path; writing the delimiter as
                    ' /, the full name in/x/y gives y.
                    dataName = dtSt(dtSt.Count - 1)

                    ' A line with only two fields keeps light_Flag and existVdt from the previous
                    ' result line; for the first line these are 0 and True. A line with exactly
                    ' three fields throws on the fourth field.
                    If tmpArr.Length > 2 Then

                        light_Flag = CInt(tmpArr(2))
                        existVdt = CBool(tmpArr(3))

                    End If

                    ' The second field is the integration flag. Results without it keep a Nothing
                    ' path and consume no output VDT index.
                    O_Flag = CBool(tmpArr(1))
                    tmpDataPath = Nothing

                    ' An integrated result gets its VDT in one of two ways: the light table/view
                    ' case below, or otherwise the next output VDT from m_vmsObj at outCount,
                    ' mapped to its real path through prjFlow, after which outCount advances.
                    If O_Flag Then
                        ' A light result that is a table or view and has no VDT of its own gets a
                        ' fresh temp .vdt built from DBTxtFile and DBScriptFile, but only when
                        ' existOutputVdt is True; otherwise its path stays Nothing. A failed build
                        ' returns False.
                        If (light_Flag = DataType.IsTable Or light_Flag = DataType.IsView) And existVdt = False Then

                            '軽処理の場合、結果がテーブルのdbtファイルならばスクリプトからvdtファイルを作成
                            If existOutputVdt(m_vmsObj) Then

                                tmpDataPath = m_vmsObj.getOneTempFile() & ".vdt"
                                If makeResultVDT(dataName, DBTxtFile, DBScriptFile, tmpDataPath, "DB") = False Then
                                    Exit Function
                                End If
                            End If
                        Else

                            '軽処理以外の場合、オリジナルVDTファイル
                            tmpDataPath = m_vmsObj.getOutputVdtFile(outCount)

                            '実体のVDTパス取得
                            tmpDataPath = prjFlow.getRealVdtPath(tmpDataPath)

                            '結果vdt最大数に１加算
                            outCount += 1
                        End If
                    End If

                    '結果クラスの生成
                    infoList(dataIdx - 1) = New DataInfo(dataName, O_Flag, tmpDataPath, CType(light_Flag, DataType))
                    ' FullName is what later result lines compare against when they name this
                    ' result as their parent.
                    infoList(dataIdx - 1).FullName = fullName
                    infoList(dataIdx - 1).ExistVdt = existVdt

                    'データの親子関係
                    index = fullName.LastIndexOf(ifoTreeDelm)
                    ' parentDir is the full name without its last segment, so in/x/y gives in/x. A
                    ' full name with no delimiter gives index -1, Substring throws and the load
                    ' returns False.
                    parentDir = fullName.Substring(0, index)

                    ' A parent path that still contains a delimiter names another result. That
                    ' result is found only if its line came earlier, because name2OutputDataInfo
                    ' is filled in file order. When nothing matches, ParentDataInfo is left unset.
                    If parentDir.IndexOf(ifoTreeDelm) >= 0 Then

                        '結果テーブル
                        For index2 = 0 To name2OutputDataInfo.Count - 1

                            '同じフルパスをもつ結果情報を見つける
                            tmp = CType(name2OutputDataInfo.Item(index2), DataInfo)
                            If StrComp(parentDir, tmp.FullName) = 0 Then
                                infoList(dataIdx - 1).ParentDataInfo = tmp
                                Exit For
                            End If
                        Next
                    Else

                        '入力テーブル
                        parentName = parentDir.Replace(ifoInputName, "")

                        ' A top-level parent is ifoInputName followed by an optional 1-based
                        ' number. With no number it refers to the first input key, and with N it
                        ' refers to key N - 1. A number past the end gives Nothing, so no parent
                        ' is set; a non-numeric suffix makes Integer.Parse throw.
                        If parentName = "" Then                                 '一番親の場合
                            parentDir = CStr(name2InputDataInfo.Keys.Cast(Of Object)().ElementAtOrDefault(0))
                        Else
                            parentDir = CStr(name2InputDataInfo.Keys.Cast(Of Object)().ElementAtOrDefault(Integer.Parse(parentName) - 1))
                        End If

                        For index2 = 0 To name2InputDataInfo.Count - 1
                            tmp = CType(name2InputDataInfo.Item(index2), DataInfo)

                            ' The key chosen from name2InputDataInfo is compared with each input's
                            ' Name, not with its key.
                            If StrComp(parentDir, tmp.Name) = 0 Then
                                infoList(dataIdx - 1).ParentDataInfo = tmp
                                Exit For
                            End If
                        Next
                    End If

                    ' Results are registered under their short data name, which loadInfoSpt later
                    ' uses to find delete targets.
                    name2OutputDataInfo.Add(dataName, infoList(dataIdx - 1))

                ElseIf key Like "画面情報" Then                                 '現在の位置とサイズ

                    ' Fields 0 to 3 are x, y, width and height. StartPosition is switched to
                    ' Manual so that Windows Forms uses the restored Location instead of its
                    ' default placement.
                    tmpPosition_Size = Split(val, ifoJoinDelm)

                    '位置とサイズ設定
                    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                    Me.Location = New Point(CInt(tmpPosition_Size(0)), CInt(tmpPosition_Size(1)))
                    Me.Size = New Size(CInt(tmpPosition_Size(2)), CInt(tmpPosition_Size(3)))

                ElseIf key Like "対象テーブル幅" Then

                    ' Pane sizes are restored from the raw pixel values stored in the file.
                    Me.BaseSplitContainer.SplitterDistance = CInt(val)

                ElseIf key Like "列追加グリッド幅" Then

                ElseIf key Like "集計グリッド高さ" Then

                    Agg_HSplitContainer.SplitterDistance = CInt(val)

                ElseIf key Like "集計キー列幅" Then

                    Agg_VSplitContainer.SplitterDistance = CInt(val)

                ElseIf key Like "非表示削除確認" Then

                    ' The flag is written to modCommon.commonModalMsgBox rather than to this form.
                    modCommon.commonModalMsgBox.NoAgain = CBool(val)

                End If

            Loop

        Catch ex As Exception
            ' Any parse or lookup failure lands here and returns False. Entries already added to
            ' name2OutputDataInfo and form settings already applied stay in place.
            Exit Function
        Finally

            ' Finally also runs on the early Exit Function calls inside the loop, so the reader is
            ' closed on each path.
            If sReader IsNot Nothing Then
                sReader.Close()
            End If
        End Try

        loadInfoData = True

    End Function

    '==============================================================================
    ' functionName: loadInfoSpt
    ' 機能        : スクリプト情報取得
    ' 返り値      : 読込可否
    '==============================================================================
    Private Function loadInfoSpt() As Boolean

        Dim outScriptCount As Integer                               '結果スクリプト数
        Dim deleteScriptCount As Integer                            '削除スクリプト数
        Dim i As Integer
        Dim lineNum As Integer
        Dim line As String
        Dim sReader As System.IO.StreamReader = Nothing
        Dim outDataInfo As DataInfo                                 '結果情報
        ' Carries the result names of the latest 実行N line over to the following スクリプトN block, so
        ' each 実行 line must come before its script.
        Dim tmpStrings() As String = Nothing

        Dim scriptStr As String
        Dim bSptStart As Boolean
        ' Slot 0 holds the result script, and loadInfoGUI later supplies slot 1 with the GUI text.
        Dim scriptPair() As Object

        loadInfoSpt = False

        Try
            If System.IO.File.Exists(ifoSptFile) = False Then
                Exit Function
            End If

            sReader = New System.IO.StreamReader(ifoSptFile, SJISencode)

            Do While sReader.Peek() >= 0

                Dim key As String = Nothing
                Dim val As String = Nothing

                line = sReader.ReadLine()
                getBothSides(line, key, val, "=")

                ' As in loadInfoData, exact matches are tested before prefix patterns, since 実行数
                ' matches 実行* and 削除数 matches 削除*.
                If StrComp(key, "実行数") = 0 Then                      '結果スクリプト数取得

                    outScriptCount = CInt(val)

                ElseIf key Like "実行*" Then

                    tmpStrings = Split(val, ifoJoinDelm)

                    For i = 0 To tmpStrings.Length - 1
                        ' Each name gets an empty placeholder that the following script block
                        ' replaces with a pair.
                        result2SnG.Add(tmpStrings(i), "")
                    Next

                ElseIf key Like "スクリプト*" Then                      '結果スクリプト

                    lineNum = CInt(Replace(key, "スクリプト", ""))
                    scriptStr = ""
                    bSptStart = False

                    ' Lines before the start marker are skipped, the line after the marker is read
                    ' at once, and reading stops at the end marker or the end of the file. Writing
                    ' the markers as S and E, the lines S, a, b, E yield a, CRLF, b.
                    Do While sReader.Peek() >= 0

                        line = sReader.ReadLine()

                        If StrComp(line, ifoScriptSt) = 0 Then

                            bSptStart = True
                            line = sReader.ReadLine()

                        End If

                        ' Also right after the start marker, so an empty block stores nothing.
                        If StrComp(line, ifoScriptEd) = 0 Then

                            Exit Do

                        End If

                        ' In R mode each result script line is rewritten by changeLineForRunForR;
                        ' delete scripts below are not rewritten.
                        If isForR = True Then
                            line = changeLineForRunForR(line, True)
                        End If

                        If bSptStart Then
                            scriptStr &= line & vbCrLf
                        End If

                    Loop

                    ' Removes the CRLF added after the last line of the block.
                    scriptStr = deleteEndDelm(scriptStr, vbCrLf)

                    '結果スクリプト数分読み込み

                    scriptPair = New Object() {scriptStr, Nothing}

                    ' Every name on the preceding 実行 line receives the same pair array.
                    For i = 0 To tmpStrings.Length - 1
                        result2SnG.Item(tmpStrings(i)) = scriptPair
                    Next

                ElseIf StrComp(key, "削除数") = 0 Then                    '削除スクリプト数取得

                    deleteScriptCount = CInt(val)

                ElseIf key Like "削除*" Then                      '削除対象取得

                    ' The value is a result's short data name, looked up in name2OutputDataInfo as
                    ' filled by loadInfoData. The DataInfo itself becomes the key, with an empty
                    ' placeholder script.
                    outDataInfo = CType(name2OutputDataInfo.Item(val), DataInfo)
                    dataInfo2DeleteScript.Add(outDataInfo, "")

                ElseIf key Like "Dスクリプト*" Then                  '削除スクリプト

                    lineNum = CInt(Replace(key, "Dスクリプト", ""))
                    scriptStr = ""                                 'クリア
                    bSptStart = False

                    Do While sReader.Peek() >= 0

                        line = sReader.ReadLine()

                        If StrComp(line, ifoScriptSt) = 0 Then

                            bSptStart = True
                            line = sReader.ReadLine()

                        End If

                        ' Also right after the start marker, so an empty block stores nothing.
                        If StrComp(line, ifoScriptEd) = 0 Then

                            Exit Do

                        End If

                        If bSptStart Then
                            scriptStr &= line & vbCrLf
                        End If

                    Loop

                    scriptStr = deleteEndDelm(scriptStr, vbCrLf)

                    ' Dスクリプト N is written at position N - 1, pairing it by position with the
                    ' targets in the order the 削除 lines added them.
                    dataInfo2DeleteScript(lineNum - 1) = scriptStr

                End If

            Loop

        Catch ex As Exception
            ' Entries added before a failure remain in result2SnG and dataInfo2DeleteScript.
            Exit Function
        Finally

            If sReader Is Nothing = False Then
                sReader.Close()
            End If

        End Try

        loadInfoSpt = True
    End Function

    '==============================================================================
    ' functionName: checkInfoMainODBC
    ' 機能        : VAPメイン情報の読込(checkInfoMainODBC)
    ' 返り値      : OK/NG
    '==============================================================================
    Private Function checkInfoMainODBC() As Boolean
        Dim ret As String = ""

        checkInfoMainODBC = False
        Try
            Call m_vmsObj.readInfoMsg("ODBC", ret)
            ' With no recorded ODBC info the check passes. Otherwise the fourth field must name a
            ' driver that m_dbScript accepts, or the message is printed and False is returned. A
            ' value with fewer than four fields throws and also returns False.
            If ret <> "" Then
                Dim odbcInfo() As String
                odbcInfo = Split(ret, ifoJoinDelm)
                If m_dbScript.checkODBCDriver(odbcInfo(3)) = False Then
                    Call printMsgToVMS("ODBC が異なります。")
                    Exit Function
                End If
            End If
        Catch ex As Exception
            Exit Function
        End Try

        checkInfoMainODBC = True
    End Function

    '==============================================================================
    ' functionName: loadInfoMainDBTbl
    ' 機能        : テキストメイン情報の読込
    ' 返り値      : OK/NG
    '==============================================================================
    Private Function loadInfoMainDBTbl() As Boolean
        Dim tblName As String = String.Empty

        loadInfoMainDBTbl = False
        Try
            Call m_vmsObj.readInfoMsg("選択DBテーブル名", tblName)
            ' Entries are comma-separated qualified names, and the DB name is the text before the
            ' first dot of the first entry; for example, sales.orders,sales.items gives sales.
            ' With no recorded value, DBTblList and DBName keep their previous values and the
            ' result is True.
            If tblName <> "" Then
                DBTblList = Split(tblName, ",")
                DBName = Split(DBTblList(0), ".")(0)
            End If
        Catch ex As Exception
            Exit Function
        End Try

        loadInfoMainDBTbl = True
    End Function

    '==============================================================================
    ' functionName: loadInfoMain
    ' 機能        : VAPメイン情報の読込
    ' 返り値      : OK/NG
    '==============================================================================
    Private Function loadInfoMain(ByRef scriptFile As String) As Boolean
        Dim i As Integer
        Dim dataInfo As DataInfo
        Dim defineStr As String = String.Empty
        Dim sptStr As String = String.Empty
        Dim vmsNameList As String = ""
        Dim vmsNameList2() As String = Nothing
        Dim sptStr2() As String


        loadInfoMain = False
        Try

            '入力の数を取得
            m_vmsObj.readInfoMsg("入力テーブル名", vmsNameList)
            If vmsNameList <> "" Then
                vmsNameList2 = Split(vmsNameList, ifoJoinDelm)
            End If

            ' intAutoVAP counts the VAP and BD inputs, whose variable names come from the recorded
            ' input table names. inputDataCount counts the remaining inputs, which must match the
            ' selected DB tables.
            Dim intAutoVAP As Integer = 0
            Dim inputDataCount As Integer = 0
            For i = 0 To name2InputDataInfo.Count - 1

                dataInfo = CType(name2InputDataInfo.Item(i), DataInfo)

                Select Case dataInfo.Type
                    Case DataType.IsVAP
                        intAutoVAP += 1
                    Case DataType.IsBD
                        intAutoVAP += 1
                    Case Else
                        inputDataCount += 1
                End Select

            Next


            ' The number of recorded names must equal the VAP/BD input count, and having no names
            ' is accepted only when there are no such inputs. For example, two VAP inputs pass
            ' with the names a and b but fail with a single name.
            If vmsNameList2 Is Nothing Then
                If intAutoVAP > 0 Then
                    Exit Function
                End If
            ElseIf vmsNameList2.Length <> intAutoVAP Then
                Exit Function
            End If

            '出力の数を取得
            vmsNameList = ""                            'クリア
            m_vmsObj.readInfoMsg("出力テーブル名", vmsNameList)
            If vmsNameList <> "" Then
                '最初、統合スクリーン作成のDBの場合だけｗｒｉｔｅがない
                If vmsNameList2 Is Nothing And vmsNameList = "result" Then
                    makeVdtForDB = True
                End If
            End If

            '選択DBテーブル名を取得
            vmsNameList = ""                            'クリア
            m_vmsObj.readInfoMsg("選択DBテーブル名", vmsNameList)
            If vmsNameList <> "" Then
                sptStr2 = Split(vmsNameList, ifoJoinDelm)
                ' The selected DB table list must hold one entry per non-VAP/BD input; an empty
                ' list skips this check.
                If sptStr2.Length <> inputDataCount Then
                    Exit Function
                End If
            End If

            ' intAutoVAP is reused as a cursor, so the n-th VAP/BD input in name2InputDataInfo
            ' order gets the n-th recorded name and one line of the form name = read_file(path);.
            intAutoVAP = 0
            For i = 0 To name2InputDataInfo.Count - 1

                dataInfo = CType(name2InputDataInfo.Item(i), DataInfo)
                If dataInfo.Type = DataType.IsVAP Or dataInfo.Type = DataType.IsBD Then

                    'スクリプト文とVMS変数情報を作成
                    sptStr = sptStr & vmsNameList2(intAutoVAP) & " = read_file(" & quote(dataInfo.DataPath) & ");" & vbCrLf
                    intAutoVAP += 1
                End If
            Next

            '定義を取得し、スクリプトファイルに書き込み
            m_vmsObj.readInfoMsg("定義", defineStr)
            ' The read_file lines come first, followed by the stored definitions. WriteAllText
            ' with append False replaces any existing file and writes it in Shift-JIS.
            defineStr = sptStr & defineStr

            My.Computer.FileSystem.WriteAllText(scriptFile, defineStr, False, SJISencode)

        Catch ex As Exception
            ' A failure may leave the script file unwritten while makeVdtForDB has already been
            ' set.
            Exit Function
        End Try

        loadInfoMain = True

    End Function

    '==============================================================================
    ' functionName: loadInfoGUI
    ' 機能        : GUI情報を読み込む関数
    ' 返り値      : 読込可否
    '==============================================================================
    Private Function loadInfoGUI() As Boolean

        Dim tmpLines() As String = New String(0) {}
        Dim bscGUIInfo As Boolean
        Dim j As Integer
        Dim sReader As System.IO.StreamReader = Nothing
        Dim line As String
        Dim sptStr As String
        Dim savedScript As String
        Dim tmpKey As String                                            '一時的なキー
        Dim tmpStrings() As String


        tmpKey = Nothing

        loadInfoGUI = False

        Try

            '---------------------------------------------------  GUI情報ファイル読込
            If System.IO.File.Exists(ifoGUIFile) = False Then
                Exit Function
            End If


            sptStr = ""

            ' The file is split into blocks, each starting at a line that begins with ifoHeader.
            ' The rest of that header line lists result names joined by ifoJoinDelm, and the whole
            ' block, header included, becomes the GUI text for those results.
            sReader = New System.IO.StreamReader(ifoGUIFile, SJISencode)
            bscGUIInfo = False

            ' The loop ends only through Exit Do at the end of the stream. An empty file leaves
            ' line as Nothing, line.IndexOf throws and the result is False.
            Do While True

                Dim key As String = Nothing
                Dim val As String = Nothing

                line = sReader.ReadLine()
                getBothSides(line, key, val, "=")

                ' Lines containing ifoBigDataHeader are left out of the block text.
                If line.IndexOf(ifoBigDataHeader) >= 0 Then
                    '削除対象
                    If sReader.Peek() >= 0 Then Continue Do
                    ' As the last line it still closes the pending block, adding no text.
                    line = ""
                End If

                ' A header line or the last line closes the open block. On the last line, its text
                ' is appended first without a trailing CRLF, so it stays part of the final block.
                If (InStr(line, ifoHeader) = 1) Or (sReader.Peek() < 0) Then

                    If bscGUIInfo = True And tmpKey IsNot Nothing Then

                        If sReader.Peek() < 0 Then
                            sptStr = sptStr & line
                        End If

                        tmpLines = Split(tmpKey, ifoJoinDelm)                'テーブル名取り出し
                        For j = 0 To tmpLines.Length - 1
                            ' Only names registered by loadInfoSpt are updated. The script in slot
                            ' 0 is kept, and a new pair with this block's text in slot 1 replaces
                            ' the entry; other names are ignored.
                            If result2SnG.Contains(tmpLines(j)) Then
                                savedScript = result2SnG.Item(tmpLines(j))(0)
                                tmpStrings = New String() {savedScript, sptStr}
                                result2SnG.Item(tmpLines(j)) = tmpStrings
                            End If
                        Next
                        sptStr = ""
                        bscGUIInfo = False
                    End If

                    ' The close above has reset the flag, so this toggle opens a new block for the
                    ' header just read.
                    bscGUIInfo = Not bscGUIInfo

                    '区切り名取り出し
                    tmpKey = Replace(line, ifoHeader, "")
                    ' The header line starts the new block's text. Any non-empty lines before the
                    ' first header are still in sptStr and end up at the front of the first block.
                    sptStr = sptStr & line & vbCrLf

                    If 0 <= sReader.Peek() Then
                        Continue Do
                    End If

                    ' At the end of the file, the block opened just above is never stored; the
                    ' pending block was already closed before it.
                    Exit Do

                End If

                ' Blank lines are skipped, so they never reach the GUI text.
                If line <> "" Then
                    sptStr = sptStr & line & vbCrLf
                End If

            Loop

        Catch ex As Exception
            Exit Function
        Finally

            If sReader Is Nothing = False Then
                sReader.Close()
            End If

        End Try

        loadInfoGUI = True
    End Function

    '==============================================================================
    ' functionName: loadInfoFile
    ' 機能        : フォルダパスを指定して情報を読み込む関数
    ' 返り値      : 読込可否
    '==============================================================================
    Private Function loadInfoFile() As Boolean
        Dim i As Integer                            'カウント
        Dim delBDList As String                     '削除ビッグデータリスト
        Dim delBDArr() As String                    '削除ビッグデータ配列
        loadInfoFile = False

        Try
            'データ情報を取得
            If isForR = False Then
                If loadInfoData() = False Then
                    Exit Function
                End If
            Else
                If loadInfoDataForR() = False Then
                    Exit Function
                End If
            End If

            'ツリーの取得
            If loadDataTree() = False Then
                Exit Function
            End If

            'スクリプト情報を取得
            If loadInfoSpt() = False Then
                Exit Function
            End If
            'VB.Netによる作成した情報取得
            If loadInfoGUI() = False Then
                Exit Function
            End If

            '削除テーブル名の取得
            delBDList = ""
            ' Deleted table names are comma-separated, and each one is appended to deleteBDDir; an
            ' empty value adds nothing.
            m_vmsObj.readInfoMsg("削除テーブル名", delBDList)

            If delBDList <> "" Then
                'フォルダ名を取得
                delBDArr = Split(delBDList, ",")
                For i = 0 To delBDArr.Length - 1
                    deleteBDDir.Add(delBDArr(i))
                Next

            End If

        Catch ex As Exception
            ' A failure at any step returns False without undoing what the earlier steps loaded.
            Exit Function
        End Try

        loadInfoFile = True
    End Function


End Class
