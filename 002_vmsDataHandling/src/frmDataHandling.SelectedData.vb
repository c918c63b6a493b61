' Reads column metadata for the active data item and writes the form's state out to info files.
' getDataSheetInfo runs a generated script that queries a table or view and dumps the result to a
' temporary .vdt file, then reads row and column counts, titles and type codes from it.
' setSelectedDataInfo picks that route, a direct file read, a big-data read or an R read by data
' type, caches the result on ActiveDataInfo, then updates the controls and info tabs. makeInfoData
' and makeInfoSpt use makeInfoWindowParam to build key=value text, write it to a temp file and
' copy it over ifoDataFile or ifoSptFile.
Imports BDMCommon
Imports VRPCore
Imports System.Text
Imports System.Math
Imports System.Xml.Linq
Imports System.Collections.Specialized

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the script runs, the dump file exists and its info can be read. When
    ''' the query returns nothing, no .vdt file is written, so a missing file is reported as an
    ''' empty record and gives False.
    ''' </summary>
    Private Function getDataSheetInfo(ByVal name As String, ByVal rowNum As Integer, _
                                               ByRef nRow As Integer, ByRef nCol As Integer, _
                                               ByRef titles() As String, ByRef colTypes() As Short, _
                                               ByRef colTypesStr() As String) As Boolean
        Dim ret = False

        Try
            Dim script As String
            Dim defScript = m_dbScript.getDefScript(False)
            Dim dataQuery = m_dbScript.getDataQuery(name, rowNum)

            Dim tmpFile As String = m_vmsObj.getOneTempFile & ".vdt"

            Dim runScriptFile As String = m_vmsObj.getOneTempFile
            ' The XML literal splices the definition script, the query for name and rowNum, and
            ' the dump path into the script text; .Value takes the element's text content.
            script = _
            <VAPScript><%= defScript %>
run_sql_on_db(def, "<%= dataQuery %>", ?result);
if(not is.null(result)){dump_to_file(result, "<%= tmpFile %>" );}
</VAPScript>.Value

            ' The script is saved in SJISencode and then run through m_vmsObj.runMyScript; failure
            ' to run ends with False.
            My.Computer.FileSystem.WriteAllText(runScriptFile, script, False, SJISencode)

            If Not m_vmsObj.runMyScript(runScriptFile, myName) Then
                GoTo EndProc
            End If

            If Not IO.File.Exists(tmpFile) Then
                printMsgToVMS("空のレコードです。")
                GoTo EndProc
            End If

            If Not m_vmsObj.getDataSheetInfoByFileName(tmpFile, nRow, nCol, titles, colTypes) Then
                printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                GoTo EndProc
            End If

            '必要な分だけ表示
            ReDim Preserve titles(nCol - 1)
            ' Trims the arrays to exactly nCol entries, with Preserve keeping the values already
            ' read. colTypesStr is allocated fresh because the loop below fills it from colTypes.
            ReDim Preserve colTypes(nCol - 1)
            ReDim colTypesStr(nCol - 1)

            For j As Integer = 0 To colTypes.Length - 1
                colTypesStr(j) = cTypeString(colTypes(j))
            Next
            ' With a positive rowNum, the nRow read from the dump file is replaced by the count
            ' m_dbScript.getNRow gives for name.
            If rowNum > 0 Then
                If Not m_dbScript.getNRow(name, nRow) Then
                    printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                    GoTo EndProc
                End If
            End If


        Catch ex As Exception
            ' Any exception ends the same way as the other failures, with ret still False.
            GoTo EndProc
        End Try
        ret = True
EndProc:
        Return ret
    End Function

    ''' <summary>
    ''' Enables controls by the active data type. VAP, big-data and R data all disable the DB-making
    ''' controls and keep Agg_GridColumnPro visible, and only big data enables BigDataPropButton.
    ''' Any other type enables the DB-making controls and BackSelTblButton and hides that grid
    ''' column.
    ''' </summary>
    Private Sub setGUIForDataType()
        Select Case ActiveDataInfo.Type
            Case DataType.IsVAP
                BigDataPropButton.Enabled = False
                MakeDBLabel.Enabled = False
                MakeDBComboBox.Enabled = False
                OutputVdtCheckBox.Enabled = False
                BackSelTblButton.Enabled = False

                Agg_DataGridView.Columns("Agg_GridColumnPro").Visible = True


            Case DataType.IsBD
                BigDataPropButton.Enabled = True
                MakeDBLabel.Enabled = False
                MakeDBComboBox.Enabled = False
                OutputVdtCheckBox.Enabled = False
                BackSelTblButton.Enabled = False

                '集計に残す
                Agg_DataGridView.Columns("Agg_GridColumnPro").Visible = True

            Case DataType.IsRData
                BigDataPropButton.Enabled = False
                MakeDBLabel.Enabled = False
                MakeDBComboBox.Enabled = False
                OutputVdtCheckBox.Enabled = False
                BackSelTblButton.Enabled = False

                Agg_DataGridView.Columns("Agg_GridColumnPro").Visible = True


            Case Else
                BigDataPropButton.Enabled = False
                MakeDBLabel.Enabled = True
                MakeDBComboBox.Enabled = True
                ' The VDT output checkbox is unavailable only while the third combo item (index 2)
                ' is selected.
                If MakeDBComboBox.SelectedIndex = 2 Then
                    OutputVdtCheckBox.Enabled = False
                Else
                    OutputVdtCheckBox.Enabled = True
                End If
                BackSelTblButton.Enabled = True

                '集計予備に移動
                Agg_DataGridView.Columns("Agg_GridColumnPro").Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' AllDataNames is cleared before any tab's setInfo runs.
    ''' </summary>
    Private Sub setInfoTabs()

        AllDataNames = Nothing
        For Each tab As clsBase In m_tabs
            tab.setInfo()
        Next
    End Sub

    ''' <summary>
    ''' Sheet info is read only while ActiveDataInfo.DataSheetInfo is Nothing, so a cached value is
    ''' reused, but the GUI and info tabs are refreshed on every successful call.
    ''' </summary>
    Private Function setSelectedDataInfo() As Boolean
        ' One-element placeholders that getDsColStringsAndCount fills through its ByRef arguments.
        Dim bigDataList As String() = {""}
        Dim listNum As Integer() = {0}
        Dim nCol As Integer
        Dim nRow As Integer
        Dim titles() As String
        Dim colTypes() As Short
        Dim colTypesStr() As String


        ' Gives the ByRef readers non-null arrays to work with.
        ReDim titles(0)
        ReDim colTypes(0)
        ReDim colTypesStr(0)


        Dim ret = False
        Dim preCursor As Cursor
        ' The cursor saved here is restored on both the success and failure paths.
        preCursor = Cursor.Current

        Try
            If ActiveDataInfo.DataSheetInfo Is Nothing Then
                Cursor.Current = Cursors.WaitCursor

                Select Case ActiveDataInfo.Type
                    Case DataType.IsVAP, DataType.IsBD
                        If Not m_vmsObj.getDataSheetInfoByFileName(ActiveDataInfo.DataPath, nRow, nCol, titles, colTypes) Then
                            printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                            GoTo EndProc
                        End If

                        '必要分だけ表示
                        ReDim Preserve titles(nCol - 1)
                        ReDim Preserve colTypes(nCol - 1)
                    Case DataType.IsTable, DataType.IsView

                        ' Tables and views are read through the dump script with rowNum 100.
                        ' getDataSheetInfo already trims the arrays, and its string type names are
                        ' not used here.
                        If Not getDataSheetInfo(ActiveDataInfo.Name, 100, nRow, nCol, titles, colTypes, colTypesStr) Then
                            printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                            GoTo EndProc
                        End If

                    Case DataType.IsRData
                        ' The R reader returns Integer type codes, which are copied into the Short
                        ' colTypes array.
                        Dim colType(0) As Integer

                        If Not m_RUtils.getRDfInfo(ActiveDataInfo.RName, nRow, nCol, titles, colType, False) Then
                            printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                            GoTo EndProc
                        End If

                        ReDim colTypes(colType.Length - 1)
                        For j As Integer = 0 To colType.Length - 1
                            ' Codes 0 to 3 are kept, and any larger code becomes IsString, so a
                            ' code of 5 is stored as clsCommon.etype.IsString.
                            If (colType(j) > 3) Then colType(j) = clsCommon.etype.IsString
                            colTypes(j) = colType(j)
                        Next

                    Case Else
                        printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                        GoTo EndProc
                End Select


                ' The cache stays Nothing unless a branch below sets it. For a non-big-data item
                ' that is hidden or has an empty DataPath, the info is read again on the next
                ' call.
                ActiveDataInfo.DataSheetInfo = Nothing

                ' For big data, the counts read from the file above are discarded. The column
                ' strings for rows 0 to Int32.MaxValue of DataPath are listed, and
                ' getBigDataColInfo rebuilds nCol, nRow, titles and colTypes from that list.
                If ActiveDataInfo.Type = DataType.IsBD Then
                    ReDim titles(0)
                    ReDim colTypes(0)
                    m_vmsObj.getDsColStringsAndCount(ActiveDataInfo.DataPath, 0, System.Int32.MaxValue, bigDataList, listNum)

                    If Not BDMCommon.getBigDataColInfo(m_vmsObj, bigDataList, nCol, nRow, titles, colTypes, True) Then
                        printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                        GoTo EndProc
                    End If

                    ActiveDataInfo.DataSheetInfo = New DataSheetInfo(nCol, nRow, titles, colTypes)

                    ' ActPath becomes the directory of the first listed entry.
                    ActiveDataInfo.ActPath = System.IO.Path.GetDirectoryName(bigDataList(0))

                ElseIf ActiveDataInfo.Visible And Not ActiveDataInfo.DataPath = "" Then
                    ActiveDataInfo.DataSheetInfo = New DataSheetInfo(nCol, nRow, titles, colTypes)

                End If
            End If

            setGUIForDataType()
            setInfoTabs()

        Catch ex As Exception
            GoTo EndProc
        End Try
        Cursor.Current = preCursor
        ret = True
        Return True

' Reached only on failure, where ret is still False.
EndProc:
        Cursor.Current = preCursor
        Return ret
    End Function

    ''' <summary>
    ''' Builds the "Window Param" section. For example, a form at (100, 50) sized 800×600 gives
    ''' 画面情報=100, 50, 800, 600 joined by ifoJoinDelm. Splitter distances and the NoAgain flag as 0
    ''' or 1 follow, and a blank line closes the section.
    ''' </summary>
    Private Function makeInfoWindowParam(ByRef script As String) As Boolean
        Dim ret As Boolean
        Dim data(3) As String

        script = ifoHeader & "Window Param" & vbCrLf
        data(0) = Me.Location.X.ToString
        data(1) = Me.Location.Y.ToString
        data(2) = Me.Size.Width.ToString
        data(3) = Me.Size.Height.ToString
        script = script & "画面情報=" & String.Join(ifoJoinDelm, data) & vbCrLf
        script = script & "対象テーブル幅=" & BaseSplitContainer.SplitterDistance.ToString & vbCrLf
        script = script & "集計グリッド高さ=" & Agg_HSplitContainer.SplitterDistance.ToString & vbCrLf
        script = script & "集計キー列幅=" & Agg_VSplitContainer.SplitterDistance.ToString & vbCrLf
        script = script & "非表示削除確認=" & CStr(Convert.ToInt32(commonModalMsgBox.NoAgain)) & vbCrLf
        script = script & vbCrLf
        Return ret
    End Function

    ''' <summary>
    ''' Writes the window section, then one line per input and one per output. Each line holds a
    ''' name or path, the node's checked state as 0 or 1, the DataType as an integer, and a VDT
    ''' flag.
    ''' </summary>
    Private Function makeInfoData() As Boolean
        Dim dataText As String = Nothing
        Dim inputData As DataInfo = Nothing
        Dim outputData As DataInfo = Nothing

        Dim Ids() As String
        Dim dbName As String

        Dim i As Integer
        Dim st As String
        Dim str As String
        Dim existVdt As Boolean
        Dim j As Integer
        Dim str2 As String
        Dim node As TreeNode
        Dim ret = False

        Try
            Dim tmpFile As String = m_vmsObj.getOneTempFile

            ' makeInfoWindowParam assigns its ByRef argument, so dataText starts out as the window
            ' section; its return value is not checked.
            makeInfoWindowParam(dataText)

            ' With no outputs, only the window section is written, because OutFunc1 still writes
            ' the file.
            If name2OutputDataInfo.Count = 0 Then
                GoTo OutFunc1
            End If

            dataText = dataText & ifoHeader & "Data(名前,表示の有無,データタイプ,VAP形式出力の有無)" & vbCrLf
            dataText = dataText & "入力数=" & name2InputDataInfo.Count.ToString & vbCrLf
            ' A single input is keyed ifoInputName with no number. Several inputs become
            ' ifoInputName1, ifoInputName2 and so on in key order. Tables and views get a VDT flag
            ' of 0, and every other type gets 1.
            If name2InputDataInfo.Count = 1 Then
                st = ifoInputName
                inputData = name2InputDataInfo.Item(0)
                str = Convert.ToInt32(inputData.Node.Checked)
                st = st & ifoJoinDelm & str
                str2 = CInt(inputData.Type)
                st = st & ifoJoinDelm & str2
                existVdt = True
                If inputData.Type = DataType.IsTable Or inputData.Type = DataType.IsView Then existVdt = False
                st = st & ifoJoinDelm & Convert.ToInt32(existVdt)

                dataText = dataText & "入力1=" & st & vbCrLf
            Else
                i = 0
                For Each inputDataName As String In name2InputDataInfo.Keys
                    inputData = name2InputDataInfo.Item(inputDataName)
                    st = ifoInputName & (i + 1).ToString

                    str = Convert.ToInt32(inputData.Node.Checked)
                    st = st & ifoJoinDelm & str
                    str2 = CInt(inputData.Type)
                    st = st & ifoJoinDelm & str2
                    existVdt = True
                    If inputData.Type = DataType.IsTable Or inputData.Type = DataType.IsView Then existVdt = False
                    st = st & ifoJoinDelm & Convert.ToInt32(existVdt)

                    dataText = dataText & "入力" & (i + 1).ToString & "=" & st & vbCrLf
                    i = i + 1
                Next
            End If

            dataText = dataText & "結果数=" & name2OutputDataInfo.Count.ToString & vbCrLf
            i = 0

            For Each outputDataName As String In name2OutputDataInfo.Keys
                outputData = name2OutputDataInfo.Item(outputDataName)
                node = outputData.Node
                str2 = CInt(outputData.Type)
                existVdt = outputData.ExistVdt
                st = ""

                '期間粒度によってはパスが一致しない為、ノードを分割して、"." を含む部分に DB 名を付ける
                Dim tempIds As String()
                ' The output's tree path is split into segments. For each prefix of the first j+1
                ' original segments, if an output node has exactly that path and is a table or
                ' view, segment j gets the DB name of the root prepended. For example,
                ' "In\T1\Agg", with a table output at "In\T1" and getDBName("In") = "db", becomes
                ' "In\db.T1\Agg".
                Ids = Split(node.FullPath, ifoTreeDelm)
                ' Prefixes are rebuilt from this unmodified copy, because Ids gains DB prefixes
                ' during the loop and would no longer match node paths.
                tempIds = CType(Ids.Clone, String())

                dbName = getDBName(Ids(0))
                For j = 1 To Ids.Length - 1
                    str = String.Join(ifoTreeDelm, tempIds, 0, j + 1)
                    For Each inputDataName As String In name2OutputDataInfo.Keys
                        inputData = name2OutputDataInfo.Item(inputDataName)
                        If inputData.Node.FullPath <> str Then
                            Continue For
                        End If
                        If inputData.Type = DataType.IsTable Or inputData.Type = DataType.IsView Then
                            Ids(j) = dbName & "." & Ids(j)
                            Exit For
                        End If
                    Next
                Next

                ' The root segment is replaced by the input's numbered key, looked up by position
                ' among the inputs. A root that matches no input name is left unchanged.
                If name2InputDataInfo.Count = 1 Then
                    Ids(0) = ifoInputName
                Else
                    For j = 0 To name2InputDataInfo.Count - 1
                        inputData = name2InputDataInfo.Item(j)

                        If StrComp(Ids(0), inputData.Name) = 0 Then
                            Ids(0) = ifoInputName & (j + 1).ToString
                            Exit For
                        End If
                    Next
                End If


                st = String.Join(ifoTreeDelm, Ids)
                str = Convert.ToInt32(node.Checked)
                st = st & ifoJoinDelm & str
                st = st & ifoJoinDelm & str2
                st = st & ifoJoinDelm & Convert.ToInt32(existVdt)

                dataText = dataText & "結果" & (i + 1).ToString & "=" & st & vbCrLf
                i = i + 1
            Next

' Text goes to a temp file first and is then copied over ifoDataFile, replacing it.
OutFunc1:
            My.Computer.FileSystem.WriteAllText(tmpFile, dataText, False, SJISencode)
            My.Computer.FileSystem.CopyFile(tmpFile, ifoDataFile, True)
        Catch ex As Exception
            GoTo EndProc
        End Try
        ret = True


EndProc:

        Return ret
    End Function

    ''' <summary>
    ''' With no outputs, returns True without writing anything. Otherwise each result2SnG entry is
    ''' written with its key and merged script, the R variant when isForR is set, and each delete
    ''' script is written with its data name. A failed merge returns False before the file is
    ''' written.
    ''' </summary>
    Private Function makeInfoSpt() As Boolean
        Dim script As String
        Dim scriptBody As String
        Dim data As DataInfo
        Dim i As Integer
        Dim sptText As String = Nothing
        Dim ret = False

        Try

            If name2OutputDataInfo.Count = 0 Then
                ret = True
                GoTo EndProc
            End If

            Dim tmpFile As String = m_vmsObj.getOneTempFile
            sptText = ifoHeader & "Spt" & vbCrLf

            sptText = sptText & "実行数=" & result2SnG.Count.ToString & vbCrLf
            ' Entries are read by position, and the first element of each value is passed to the
            ' merge function.
            For i = 0 To result2SnG.Count - 1
                sptText = sptText & "実行" & (i + 1).ToString & "=" & _
                result2SnG.Keys(i) & vbCrLf

                scriptBody = Nothing
                If isForR Then
                    If Not getMergedIfoScriptByOneForR(CStr(result2SnG.Item(i)(0)), scriptBody) Then GoTo EndProc
                Else
                    If Not getMergedIfoScriptByOne(CStr(result2SnG.Item(i)(0)), scriptBody) Then GoTo EndProc
                End If

                'スクリプトの最後の余分な改行を削除する
                scriptBody = deleteEndDelm(scriptBody, vbCrLf)

                '最初に存在しない改行を入れる
                script = vbCrLf & ifoScriptSt & vbCrLf
                ' The trailing CRLF was stripped, so the end marker follows the body's last line
                ' directly, while the leading CRLF puts the start marker on its own line after the
                ' "=".
                script = script & scriptBody
                script = script & ifoScriptEd

                sptText = sptText & "スクリプト" & (i + 1).ToString & "=" & _
                script & vbCrLf
            Next

            sptText = sptText & "削除数=" & dataInfo2DeleteScript.Count.ToString & vbCrLf
            For i = 0 To dataInfo2DeleteScript.Count - 1
                ' Keys here are DataInfo objects, and their Name labels each delete entry.
                data = dataInfo2DeleteScript.Keys(i)

                sptText = sptText & "削除" & (i + 1).ToString & "=" & _
                data.Name & vbCrLf

                script = vbCrLf & ifoScriptSt & vbCrLf
                ' Unlike the execution scripts, a CRLF is appended after the delete script, so its
                ' end marker starts a new line.
                script = script & dataInfo2DeleteScript(i) & vbCrLf
                script = script & ifoScriptEd

                sptText = sptText & "Dスクリプト" & (i + 1).ToString & "=" & _
                script & vbCrLf
            Next

            ' Same temp-then-copy step as makeInfoData, overwriting ifoSptFile.
            My.Computer.FileSystem.WriteAllText(tmpFile, sptText, False, SJISencode)
            My.Computer.FileSystem.CopyFile(tmpFile, ifoSptFile, True)

        Catch ex As Exception
            GoTo EndProc
        End Try
        ret = True
EndProc:

        Return ret
    End Function

End Class
