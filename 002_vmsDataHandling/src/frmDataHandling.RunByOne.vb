' The partial form class runs one data-handling script for the active tab and registers what it
' produces. runByOne asks the active tab for script lines and output names, runs the script
' through m_vmsObj, builds or checks each output file, and records every output in
' name2OutputDataInfo, result2SnG, the display and the data tree. runByOneForR follows the same
' path through the R module. It stores results under an R object named from CurrRID. Before
' running, both delete existing outputs listed in OverwriteResult. createAncData later replays the
' stored script lines to rebuild a chain of results, and the remaining helpers search the input
' and output dictionaries by type or tree path.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Collections.Specialized

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed as the run name to runMyScript and written as icon_name and memo in the script header
    ''' built by the constructor.
    ''' </summary>
    Private myName As String = "データハンドリング"
    Private m_startMainForm As Boolean = False
    Private gv2PrefParam As String = "rect=0,50,50,600,500"
    Private gv2EndMark As String = "$$$$$$$$$$"
    Private xmlCommands As String = "Commands"
    Private xmlFrameId As String = "frameId"
    Private xmlFilePath As String = "TargetFilePath"
    Private xmlTableName As String = "TableName"
    Private ifoHeader As String = "## "
    Private ifoScriptSt As String = "$$$start"
    Private ifoScriptEd As String = "$$$end"
    ''' <summary>
    ''' Base input variable name: createAncData uses it bare when there is one input and with a
    ''' 1-based suffix otherwise.
    ''' </summary>
    Private ifoInputName As String = "table"
    ''' <summary>
    ''' Set as the tree's PathSeparator, so every FullPath compared in getDataInfoFromTreeNode uses
    ''' a backslash.
    ''' </summary>
    Private ifoTreeDelm As String = "\"
    Private ifoJoinDelm As String = ","
    Private ifoBigDataHeader As String = "## BigData フォルダ出力プロパティ"
    ''' <summary>
    ''' Encoding used when runByOne writes the script file for m_vmsObj to run.
    ''' </summary>
    Private SJISencode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
    Private UTF8encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
    Private DBtoken As String = "ea758bd7b8babe20b56cc0ce6863ae42"
    Private cTypeString As New List(Of String)(New String() {"str", "str", "int", "dbl"})
    Private RinputName As String = "input"
    Private ROrgInputName As String = "VRPOriginalInput"

    ''' <summary>
    ''' Creates the dictionaries and helper forms that the run and rebuild methods use, so they must
    ''' exist before runByOne or runByOneForR is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        TargetTableTreeView.PathSeparator = ifoTreeDelm
        m_vmsObj = Nothing
        gv2 = Nothing
        ifoGv2File = Nothing
        ' The plain header starts with "## Script", but the R header on the following lines starts
        ' with "## " and only a line break.
        ifoMainHeader = ifoHeader & "Script" & vbCrLf
        ifoMainHeader &= "function=Script" & vbCrLf
        ifoMainHeader &= "key=1" & vbCrLf
        ifoMainHeader &= "icon_name=" & myName & vbCrLf
        ifoMainHeader &= "memo=" & myName & vbCrLf
        ifoMainHeader &= "関数名=Script" & vbCrLf
        ifoMainHeader &= "タイプ=スクリプト" & vbCrLf
        ifoMainHeaderForR = ifoHeader & vbCrLf
        ifoMainHeaderForR &= "function=AddOn:prjCommonActiveX.clsStart:VRPScript.RScript" & vbCrLf
        ifoMainHeaderForR &= "key=1" & vbCrLf
        ifoMainHeaderForR &= "icon_name=RScript" & vbCrLf
        ifoMainHeaderForR &= "memo=RScript" & vbCrLf
        ifoMainHeaderForR &= "関数名=RScript" & vbCrLf
        ifoMainHeaderForR &= "タイプ=R-スクリプト" & vbCrLf
        name2InputDataInfo = New OrderedDictionary()
        name2OutputDataInfo = New OrderedDictionary()
        result2SnG = New OrderedDictionary()
        dataInfo2DeleteScript = New OrderedDictionary()
        deleteBDDir = New ArrayList()
        BigDataProperty = New frmBigDataProperty()
        commonModalMsgBox = New frmModalMsgBox()
        Me.frmTableSelection = New frmTableSelection()
        m_dbScript = New clsDBScript()
        DBName = ""
        DBTblList = Nothing
        Me.frmConfirmResult = New frmConfirmResult(Me)
        RScriptFile = Nothing
        RTxtFile = Nothing
        CurrREnvID = 0
        CurrRID = 0
        AddHandler TargetTableTreeView.MouseDown, AddressOf TargetTableTreeView_MouseDown
    End Sub

    ''' <summary>
    ''' Returns True only when the script runs and at least one output is registered; any failed
    ''' step or exception jumps to ExitLabel, which restores the cursor and tree layout and leaves
    ''' the result False.
    ''' </summary>
    Private Function runByOne(ByRef msg As String) As Boolean

        Dim scriptIn As String = Nothing
        Dim scriptOut As String = Nothing
        Dim result() As String
        Dim errMsg As String = String.Empty
        Dim dataInfoType As DataType

        runByOne = False
        ' dbTable is the combo index. 0 forces outputs to IsTable and 1 to IsView; 2 is forced
        ' when the combo is disabled and leaves the type taken from the data path.
        Dim dbTable As Integer = MakeDBComboBox.SelectedIndex
        If MakeDBComboBox.Enabled = False Then dbTable = 2
        Dim ExistVdt As Boolean = OutputVdtCheckBox.Checked
        ' A disabled checkbox counts as checked, so outputs are marked as having a vdt unless
        ' their file is later found missing.
        If OutputVdtCheckBox.Enabled = False Then ExistVdt = True

        Dim c As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Try

            TargetTableTreeView.SuspendLayout()
            m_cancelPushed = False
            Dim dcmd As OrderedDictionary = New OrderedDictionary()
            Dim dsrc As ArrayList = New ArrayList()
            ' makeScriptFile fills dcmd with output name to file path or the marker "DB", and
            ' fills dsrc with one script line per output in the same order; later steps rely on
            ' dcmd and dsrc being index-aligned.
            If m_activeTab.makeScriptFile(dcmd, dsrc, scriptOut, msg, dbTable, ExistVdt) = False Then
                GoTo ExitLabel
            End If
            scriptIn = String.Join(vbCrLf, CType(dsrc.ToArray(GetType(String)), String()))
            scriptIn = changeScriptForRun(scriptIn, "")
            ' The appended write_to_text_file call makes a successful run leave resFile behind. If
            ' that file is missing afterwards, the run is treated as failed.
            Dim resFile As String = m_vmsObj.getOneTempFile & ".txt"
            scriptIn += "write_to_text_file(1, " & quote(resFile) & ");"
            Dim scriptFile As String
            scriptFile = m_vmsObj.getOneTempFile()
            My.Computer.FileSystem.WriteAllText(scriptFile, scriptIn, False, SJISencode)
            ' Results named in OverwriteResult that are already registered are deleted first.
            ' Otherwise name2OutputDataInfo.Add and result2SnG.Add below would throw on the
            ' duplicate key.
            Dim outputlst() As String = CType(m_activeTab.OverwriteResult, String())
            If outputlst.Length > 0 Then
                For Each item In outputlst
                    For Each rltkey As String In name2OutputDataInfo.Keys
                        Dim rlt As DataInfo = CType(name2OutputDataInfo(rltkey), DataInfo)
                        If item = rlt.Name Then
                            deleteData(item, False)
                            Exit For
                        End If
                    Next
                Next
            End If
            If m_vmsObj.runMyScript(scriptFile, myName) = False Then
                GoTo ExitLabel
            End If
            If System.IO.File.Exists(resFile) = False Then
                GoTo ExitLabel
            End If
            Cursor.Current = Cursors.WaitCursor
            For i = 0 To dcmd.Count - 1
                ' An output marked "DB" gets a fresh temp .vdt path, and makeResultVDT writes it
                ' from DBTxtFile and DBScriptFile.
                If dcmd.Item(i) = "DB" Then
                    dcmd.Item(i) = m_vmsObj.getOneTempFile & ".vdt"
                    If makeResultVDT(dcmd.Keys(i), DBTxtFile, DBScriptFile, CType(dcmd.Item(i), String), "DB") = False Then
                        GoTo ExitLabel
                    End If
                ElseIf (dbTable <> 2) And System.IO.File.Exists(CType(dcmd.Item(i), String)) = False Then
                    If makeResultVDT(dcmd.Keys(i), DBTxtFile, DBScriptFile, CType(dcmd.Item(i), String), "DB") = False Then
                        GoTo ExitLabel
                    End If
                End If
            Next
            ' result collects the keys of outputs whose file was not produced. They are removed in
            ' a second pass so that dcmd is not changed while it is walked by index, each with its
            ' script line in dsrc, so that dcmd and dsrc keep the same order.
            ReDim result(dcmd.Count - 1)
            Dim key As String
            For i = 0 To dcmd.Count - 1
                key = CType(dcmd.Keys(i), String)
                If System.IO.File.Exists(CType(dcmd.Item(key), String)) = False Then
                    If errMsg IsNot String.Empty Then
                        errMsg &= ","
                    End If
                    errMsg &= key
                    result(i) = key
                Else
                    result(i) = Nothing
                End If
            Next
            ' Removal walks backwards so that dsrc.RemoveAt does not shift indexes that are still
            ' to be visited.
            For i = result.Count - 1 To 0 Step -1
                If result(i) IsNot Nothing Then
                    dcmd.Remove(result(i))
                    dsrc.RemoveAt(i)
                End If
            Next
            ' result still has one slot per original output. With a single output, an empty result
            ' stops the run. With several, for example a, b and c with b missing, the run reports
            ' "b" and continues with a and c.
            If result.Count = 1 Then
                'output result file
                If dcmd.Count = 0 Then
                    MsgBoxInfoModal("実行結果が空のデータです。")
                    GoTo ExitLabel
                End If
            Else
                If (dcmd.Count = 0) Then
                    MsgBoxInfoModal("実行結果が全て空のデータです。")
                    GoTo ExitLabel
                ElseIf errMsg IsNot String.Empty Then
                    MsgBoxInfoModal("実行結果 " & errMsg & " が空のデータです。")
                End If
            End If

            Dim count As Integer = dcmd.Count - 1
            For i = 0 To dcmd.Count - 1
                ' Each key keeps its own script line and scriptOut. createAncData reads element 0
                ' to replay the line.
                Dim sng() As String = {CType(dsrc(i), String), scriptOut}
                result2SnG.Add(dcmd.Keys(i), sng)
            Next

            ' count is dcmd.Count - 1, so output has exactly one slot per remaining output.
            Dim output(count) As DataInfo
            For i = 0 To count
                ' The type is first derived from the path and then overridden when table or view
                ' mode is selected.
                getTypeFromDataPath(CType(dcmd.Item(i), String), dataInfoType)
                If dbTable = 0 Then
                    dataInfoType = DataType.IsTable
                ElseIf dbTable = 1 Then
                    dataInfoType = DataType.IsView
                End If
                key = CType(dcmd.Keys(i), String)
                output(i) = New DataInfo(key, True, CType(dcmd.Item(i), String), dataInfoType)
                output(i).ExistVdt = ExistVdt
                If (System.IO.File.Exists(CType(dcmd.Item(i), String)) = False) Then
                    output(i).ExistVdt = False
                End If
                ' The active data becomes the parent. createAncData follows this link upward when
                ' it rebuilds scripts.
                output(i).ParentDataInfo = ActiveDataInfo
                name2OutputDataInfo.Add(key, output(i))
            Next
            If (addDisplayGv2(dcmd) = False) Then
                GoTo ExitLabel
            End If
            m_dataTree.AddNode(output)
            ' The last registered output becomes the selected display.
            selectDisplayGv2(output(output.Length - 1).DataPath)
            TargetTableTreeView.ResumeLayout(False)

        Catch e As Exception
            GoTo ExitLabel
        End Try

        runByOne = True
        m_success = True
        remakeIfo = True
        Exit Function

ExitLabel:
        Cursor.Current = c
        TargetTableTreeView.ResumeLayout(False)
    End Function

    ''' <summary>
    ''' Mirrors runByOne for R. It returns True only after the R script runs and every output has
    ''' been converted to a vdt and registered. On failure it restores the cursor and layout through
    ''' ExitLabel.
    ''' </summary>
    Private Function runByOneForR(ByRef msg As String) As Boolean
        Dim c As Cursor = Cursor.Current
        Dim scriptFile As String = Nothing
        Dim outputFile As String = Nothing
        runByOneForR = False

        Cursor.Current = Cursors.WaitCursor
        Try
            TargetTableTreeView.SuspendLayout()

            m_cancelPushed = False

            ' The R environment and object ids must validate before anything is built or run.
            If RModCommon.m_RUtils.validateRObjInfo(CurrREnvID, CurrRID, True) = False Then
                GoTo ExitLabel
            End If

            Const rprefix As String = "vrp"
            ' For example, CurrRID 3 gives "vrp3". createAncData builds the same name when it
            ' appends R results.
            Dim rObjName As String = rprefix & CurrRID.ToString

            Dim dcmd As OrderedDictionary = New OrderedDictionary()
            Dim sngList As ArrayList = New ArrayList()
            ' makeScriptFileRData fills dcmd with output names and sngList with one script line
            ' per output, in matching order.
            If (m_activeTab.makeScriptFileRData(rObjName, dcmd, sngList, outputFile, msg) = False) Then
                GoTo ExitLabel
            End If


            scriptFile = getRunScript(rObjName, sngList)

            'OverwriteResult
            Dim outputlst() As String = CType(m_activeTab.OverwriteResult, String())
            If outputlst.Length > 0 Then
                For Each item In outputlst
                    For Each rltkey As String In name2OutputDataInfo.Keys
                        Dim rlt As DataInfo = CType(name2OutputDataInfo(rltkey), DataInfo)
                        If item = rlt.Name Then
                            deleteData(item, False)
                            Exit For
                        End If
                    Next
                Next
            End If
            If RModCommon.runScript(scriptFile, rObjName, True, False) = False Then
                GoTo ExitLabel
            End If

            Cursor.Current = Cursors.WaitCursor

            For i = 0 To dcmd.Count - 1
                ' Every R output gets a new temp .vdt path, and makeVdtForR exports the named R
                ' object into it; one failure ends the run.
                dcmd.Item(i) = m_vmsObj.getOneTempFile & ".vdt"
                If RModCommon.m_RUtils.makeVdtForR(CurrREnvID, CurrRID, CType(dcmd.Keys(i), String), CType(dcmd.Item(i), String)) = False Then
                    GoTo ExitLabel
                End If
            Next


            Dim count As Integer = dcmd.Count - 1
            For i = 0 To dcmd.Count - 1
                Dim sng() As String = {CType(sngList(i), String), outputFile}
                result2SnG.Add(dcmd.Keys(i), sng)
            Next

            Dim output(count) As DataInfo
            Dim rname As String
            For i = 0 To count
                rname = CType(dcmd.Keys(i), String)
                ' R outputs carry the R object name so that makeRDataFile can later read
                ' RObjectName.
                output(i) = New DataInfo(rname, True, CType(dcmd.Item(i), String), DataType.IsRData, rObjName)
                output(i).ExistVdt = True
                If (System.IO.File.Exists(CType(dcmd.Item(i), String)) = False) Then
                    output(i).ExistVdt = False
                End If
                output(i).ParentDataInfo = ActiveDataInfo
                name2OutputDataInfo.Add(rname, output(i))
            Next


            If addDisplayGv2(dcmd) = False Then
                GoTo ExitLabel
            End If
            m_dataTree.AddNode(output)
            selectDisplayGv2(output(output.Length - 1).DataPath)
            TargetTableTreeView.ResumeLayout(False)

        Catch e As Exception
            GoTo ExitLabel
        End Try

        runByOneForR = True
        m_success = True
        remakeIfo = True
        Exit Function
ExitLabel:
        Cursor.Current = c
        TargetTableTreeView.ResumeLayout(False)
    End Function
    Private Function checkBDDefaultFolder() As Boolean
        Dim result As Boolean

        checkBDDefaultFolder = result
    End Function
    ''' <summary>
    ''' ext runs from the first dot to the last dot inclusive. For "a.b.vdt" with newname "x", ext
    ''' is ".b.", giving "a.x.vdt". For "a.vdt", ext is "." and every dot is replaced, also giving
    ''' "a.x.vdt". A name with no dot gives Mid a start of 0, which raises an exception.
    ''' </summary>
    Private Function changeFileResultName(ByVal filefullname As String, ByVal newname As String) As String
        Dim dirname As String = Path.GetDirectoryName(filefullname)
        Dim filename As String = Path.GetFileName(filefullname)
        Dim ext As String = Mid(filename, InStr(filename, ".", CompareMethod.Binary), InStrRev(filename, ".", -1, CompareMethod.Binary) - InStr(filename, ".", CompareMethod.Binary) + 1)
        changeFileResultName = dirname & "\" & Replace(filename, ext, "." & newname & ".")
    End Function

    ''' <summary>
    ''' This rebuilds the script that recreates a result. Ancestors without a data path are rebuilt
    ''' first through recursion on the parent node. Because script is passed by reference, their
    ''' steps come before this node's step. It returns Nothing when the node has no parent data
    ''' or no stored script.
    ''' </summary>
    Private Function createAncData(ByVal node As TreeNode, ByRef script As String, ByRef dataInfoList As ArrayList) As DataInfo
        Dim output As DataInfo = Nothing
        Dim resultfile As String
        Dim script2 As String = Nothing
        Dim key As String
        Dim info As DataInfo = Nothing

        ' The node is matched to its DataInfo by full tree path. Its parent link decides whether
        ' an ancestor must be rebuilt first.
        output = getDataInfoFromTreeNode(name2OutputDataInfo, node)
        If output IsNot Nothing Then info = output.ParentDataInfo
        If output Is Nothing Or info Is Nothing Then
            createAncData = Nothing
            Exit Function
        End If
        ' A parent without a data path has not been materialised yet, so its own chain is appended
        ' to script before this node's line.
        If info.DataPath Is Nothing Then
            info = createAncData(node.Parent, script, dataInfoList)
        End If
        output.Visible = Not output.Visible
        ' script2 is the stored script line for this output. Without one, nothing is appended and
        ' Nothing is returned.
        For Each key In result2SnG.Keys
            If key = output.Name Then
                script2 = result2SnG.Item(key)(0) & vbCrLf
                Exit For
            End If
        Next
        If script2 Is Nothing Then
            createAncData = Nothing
            Exit Function
        End If

        Dim inputname As String = Nothing
        ' For a VAP or BD parent, the input variable is "table" when there is one input, otherwise
        ' "table" plus the 1-based position. For example, the second of three inputs is "table2".
        ' A parent not among the inputs keeps its own name.
        If output.Type = DataType.IsVAP Or output.Type = DataType.IsBD Then
            info = output.ParentDataInfo
            If info.Type = DataType.IsVAP Or info.Type = DataType.IsBD Then
                inputname = output.ParentDataInfo.Name
                If (name2InputDataInfo.Contains(inputname)) = True Then
                    If name2InputDataInfo.Count = 1 Then
                        inputname = ifoInputName
                    Else
                        For i = 0 To name2InputDataInfo.Count - 1
                            If inputname = name2InputDataInfo.Keys(i) Then
                                inputname = ifoInputName & (i + 1).ToString
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
            resultfile = m_vmsObj.getOneTempFile() & ".vdt"
            ' "table" is always read from the parent path. Other names are read only if the
            ' accumulated script does not yet assign them, so each input is loaded once across the
            ' chain.
            If (inputname IsNot Nothing) Then
                Dim inputscript As String = inputname & " = read_file(" & quote(output.ParentDataInfo.DataPath) & ");"
                If inputname = "table" Then
                    script2 = inputscript & vbCrLf & script2
                Else
                    If script Is Nothing Then
                        script2 = inputscript & vbCrLf & script2
                    ElseIf script.IndexOf(inputname & " = ") < 0 Then
                        script2 = inputscript & vbCrLf & script2
                    End If
                End If
            End If
            ' The variable named by the node text is dumped to a new temp vdt. That path is stored
            ' so that descendants see this node as materialised.
            script2 &= "dump_to_file(" & node.Text & ", " & quote(resultfile) & ");" & vbCrLf
            output.DataPath = resultfile
        ElseIf output.Type = DataType.IsRData Then
            Dim rd As String = "vrp" & CurrRID.ToString
            ' Creates the R list vrp<id> when it is empty, otherwise appends this output to it as
            ' a named element.
            script2 &= "if(length(" & rd & ")==0){" & rd & " <<- list(" & output.Name & "=" & output.Name & ")}else{" & rd & " <<- c(" & rd & "," & output.Name & "=list(" & output.Name & "))}" & vbCrLf
        End If
        dataInfoList.Add(output)
        ' Appending after any recursive call keeps ancestors' lines ahead of this node's line.
        script = script & script2 & vbCrLf
        createAncData = output
    End Function

    ''' <summary>
    ''' Expects ActiveDataInfo and its parent to be set, and returns False when the parent path is
    ''' empty or Nothing.
    ''' </summary>
    Private Function existParentData() As Boolean
        If ActiveDataInfo.ParentDataInfo.DataPath = "" Or ActiveDataInfo.ParentDataInfo.DataPath Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Collects view outputs without duplicates and descends only below view nodes, so children of
    ''' a non-view node are not visited. A node name missing from name2OutputDataInfo raises an
    ''' exception, which makes the result False.
    ''' </summary>
    Private Function searchViewData(ByVal nodes As TreeNodeCollection, ByRef deleteList As ArrayList) As Boolean
        ' viewと子孫を対象にする
        Dim output As DataInfo
        Dim i As Integer
        Dim node As TreeNode
        searchViewData = False

        Try
            For i = 0 To nodes.Count - 1
                node = nodes(i)
                output = CType(name2OutputDataInfo(node.Name), DataInfo)
                If output.Type = DataType.IsView Then
                    If deleteList.Contains(output) = False Then
                        deleteList.Add(output)
                    End If
                    If node.GetNodeCount(False) > 0 Then
                        searchViewData(node.Nodes, deleteList)
                    End If
                End If
            Next
        Catch e As Exception
            GoTo ExitLabel
        End Try
        searchViewData = True
ExitLabel:
    End Function
    ''' <summary>
    ''' Scans inputs by index and stops at the first BigData entry; an empty dictionary gives False.
    ''' </summary>
    Private Function existBDInput() As Boolean
        Dim output As DataInfo
        Dim j As Integer
        existBDInput = False
        For j = 0 To name2InputDataInfo.Count - 1
            output = CType(name2InputDataInfo(j), DataInfo)
            If output.Type = DataType.IsBD Then
                existBDInput = True
                Exit For
            End If
        Next
    End Function
    Private Function existBDOutput() As Boolean
        Dim output As DataInfo
        Dim j As Integer
        existBDOutput = False
        For j = 0 To name2OutputDataInfo.Count - 1
            output = CType(name2OutputDataInfo(j), DataInfo)
            If output.Type = DataType.IsBD Then
                existBDOutput = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' True as soon as any output is a database table or view.
    ''' </summary>
    Private Function existDBOutput() As Boolean
        Dim output As DataInfo
        Dim j As Integer
        existDBOutput = False
        For j = 0 To name2OutputDataInfo.Count - 1
            output = CType(name2OutputDataInfo(j), DataInfo)
            If output.Type = DataType.IsTable Or output.Type = DataType.IsView Then
                existDBOutput = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the first entry whose node has the same full path, or Nothing. Every entry must have
    ''' a Node.
    ''' </summary>
    Private Function getDataInfoFromTreeNode(ByVal dict As OrderedDictionary, ByVal node As TreeNode) As DataInfo
        Dim output As DataInfo = Nothing
        For i = 0 To dict.Count - 1
            output = CType(dict(i), DataInfo)
            If output.Node.FullPath = node.FullPath Then
                Return output
            End If
        Next
        Return Nothing
    End Function
    Private Function isDataFrame(ByVal name As String) As Boolean
        Dim script As String = ModRScript.getIsDataFrameScript(name)
        Dim result = RModCommon.runScriptAndGetBool(script)
        Return result
    End Function
    ''' <summary>
    ''' Backslashes become forward slashes so that the path can be embedded in the R script, which
    ''' runs under the output's R object name.
    ''' </summary>
    Private Function makeRDataFile(ByVal datainfo As DataInfo, ByVal rdataPath As String) As Boolean
        Dim rname As String = datainfo.RName
        Dim pname As String = datainfo.RObjectName
        rdataPath = Replace(rdataPath, "\", "/")
        Dim script As String
        script = ModRScript.getMakeRDataFileScript(rname, rdataPath)
        Return RModCommon.runScript(script, pname, True, False)
    End Function
    ''' <summary>
    ''' An empty message clears the label and restores the control colour; any other text is shown
    ''' on a light pink background.
    ''' </summary>
    Private Sub writeErrMsg(ByVal msg As String)
        If msg = "" Then
            ErrMsgLabel.Text = ""
            ErrMsgLabel.BackColor = SystemColors.Control
        Else
            ErrMsgLabel.Text = msg
            ErrMsgLabel.BackColor = Color.LightPink
        End If
    End Sub
End Class
