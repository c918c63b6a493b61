' Loads a data-handling dialog's saved state from an info file, runs its stored processing script
' either through the host object or through an R environment, and keeps the result tree and the
' display in step with what the user selects, checks, deletes or closes. loadObject must run
' first: it captures the host object, resolves the info file path, derives its sibling file names
' and loads the saved settings. start then runs once silently if the info exists but no output
' data does, and shows the dialog modally. run hands R mode to runForR; otherwise it builds a
' script from the info definition, adds result-export steps for table and view outputs, writes it
' to a temporary file and executes it. Shared fields such as name2OutputDataInfo, ActiveDataInfo,
' m_success and m_cancelPushed connect these steps, and the closing handler removes hidden outputs
' and rewrites the info before releasing the displays.
Imports System.Collections.Specialized
Imports System.IO
Imports BDMCommon

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Infragistics.Win.UltraWinGrid
Imports System.Text

Imports VRPCore.RCommon
Imports VRPCore.RCom

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    'INFOファイルの内容を保持しておく

    Public Function loadObject(ByVal vmsObj As Object, ByVal iconKey As Short) As Boolean
        ' Starts as False so that an early Exit Function, or any exception caught below, reports
        ' failure; callers should check the result before calling start.
        loadObject = False
        Try

            m_vmsObj = vmsObj
            m_myIconKey = iconKey
            m_myCaption = m_vmsObj.getMyCaption(m_myIconKey, True).ToString()

            ' m_cancelPushed starts True so that a dialog closed without running reports a cancel;
            ' run and runForR clear it. start only proceeds while m_startMainForm is True and
            ' m_DBCancelPushed is False.
            m_startMainForm = True
            m_success = False
            m_cancelPushed = True
            m_DBCancelPushed = False

            ' The R helper is only created in R mode; runForR and its makeVdtForR calls depend on
            ' it.
            If isForR Then m_RUtils = New VRPCore.RUtils(m_vmsObj)

            Me.StartPosition = FormStartPosition.CenterScreen
            ifoFile = m_vmsObj.getMyInfoFile()

            ' When the info file is missing, the directory tree is searched for "<name up to first
            ' dot>.result.ifo" and a single match is moved into place; for C:\w\job.ifo that is
            ' C:\w\**\job.result.ifo. Zero or several matches leave the file missing, and a name
            ' without a dot makes Substring throw, ending with False.
            If Not (System.IO.File.Exists(ifoFile)) Then
                Dim srchDir As String = Path.GetDirectoryName(ifoFile)
                Dim orgIfoFile As String = Path.GetFileName(ifoFile)
                orgIfoFile = orgIfoFile.Substring(0, orgIfoFile.IndexOf(".")) & ".result.ifo"
                Dim resultIfo() As String = Directory.GetFiles(srchDir, orgIfoFile, System.IO.SearchOption.AllDirectories)
                If (resultIfo.Length = 1) Then
                    File.Move(resultIfo(0), ifoFile)
                End If
            End If

            ' Sibling files share the info path: job.ifo gives job.ifoData, job.ifoSpt, job.ifoGUI
            ' and job.actInfo in the same folder.
            ifoDataFile = ifoFile & "Data"
            ifoSptFile = ifoFile & "Spt"
            ifoGUIFile = ifoFile & "GUI"
            ifoActFile = System.IO.Path.GetDirectoryName(ifoFile) & "\" & System.IO.Path.GetFileNameWithoutExtension(ifoFile) & ".actInfo"

            remakeIfo = True

            xmlFile = m_vmsObj.getOneTempFile
            selXmlFile = m_vmsObj.getOneTempFile
            ' With gv2Sync on, selecting a tree node loads that data's file into the display.
            gv2Sync = True

            ErrMsgLabel.Text = ""
            ErrMsgLabel.BackColor = System.Drawing.SystemColors.Control

            ''ユーザコントロールのプロパティを初期化
            setInitialize()

            ' If the input file settings cannot be read, loading stops here and returns False.
            If Not setInfoFromInputFile(False) Then Exit Function

            ' Big data properties are only loaded when such input exists; run and the closing
            ' handler read BigDataProperty.OutputFolder.
            If existBDInput() Then BigDataProperty.loadObject()

            loadInfoFile()
            ' Marks the first tree selection after loading (set only now: the tree may select
            ' while loading). AfterSelect uses it once to replay the top visible result and then
            ' clears it.
            m_initStart = True

            If RModCommon.isForR Then
                m_myIcon = quote(m_vmsObj.systemIcon() & "\VRPv13.ico")
                Me.Icon = My.Resources.VRP
            Else
                m_myIcon = quote(m_vmsObj.systemIcon() & "\vap32_3.ico")
                Dim res As New System.ComponentModel.ComponentResourceManager(GetType(frmDataHandling))
                Me.Icon = CType(res.GetObject("$this.Icon"), System.Drawing.Icon)
            End If

        Catch ex As Exception
            Exit Function
        End Try

        loadObject = True
    End Function

    ''' <summary>
    ''' Returns True only when the script and every follow-up step succeed; failures jump to
    ''' errorEnd, which resets parameters, clears m_success and returns False. The silent argument
    ''' is only used in R mode.
    ''' </summary>
    Public Function run(Optional ByVal silent As Object = False) As Boolean
        Dim DataInfo As DataInfo
        Dim ddir As String = BigDataProperty.OutputFolder
        Dim deleteTable As String = ""
        Dim dsn As String = ""
        Dim uid As String = ""
        Dim DBStr As String = ""
        Dim scriptStr As String = ""
        Dim Tscript As String = ""
        Dim pswd As String = ""
        Dim driver As String = ""
        Dim DBhost As String = ""
        Dim needDBCheck As Boolean = False
        Dim RunSuccess As Boolean = False

        Try
            ' Entering a run means the dialog is no longer treated as cancelled, whatever the
            ' outcome.
            m_cancelPushed = False

            If isForR Then
                If Not runForR(silent) Then GoTo errorEnd
                RunSuccess = True
                Return RunSuccess

            Else
                ' The driver and user id obtained here feed the renaming step below, where the
                ' user id is upper-cased.
                m_dbScript.getDBInfo(dsn, uid, pswd, driver)

                If Not checkInfoMainODBC() Then GoTo errorEnd

                ' The info definition is written to a fresh temporary file and read back with
                ' SJISencode to obtain the script text.
                Dim ifoTempXML As String = m_vmsObj.getOneTempFile
                If Not loadInfoMain(ifoTempXML) Then
                    GoTo errorEnd
                End If

                scriptStr = My.Computer.FileSystem.ReadAllText(ifoTempXML, SJISencode)

                Tscript = changeScriptForRun(scriptStr, "")

                '結果が上書きされるチェックを行う
                If Not m_vmsObj.calledFromSysProc Then
                    ' Only the first table or view output triggers the overwrite prompt; No aborts
                    ' and Yes ends the loop, so at most one prompt appears. When the host is
                    ' called from a system process the loop is skipped, needDBCheck stays False
                    ' and neither the renaming nor the definition script below is applied.
                    For i As Integer = 0 To name2OutputDataInfo.Count - 1
                        DataInfo = name2OutputDataInfo(i)
                        If DataInfo.Type = DataType.IsTable Or DataInfo.Type = DataType.IsView Then
                            needDBCheck = True
                            DBStr = getResultName(DataInfo.Name)
                            If MsgBoxQueModal("データの上書きが行われる場合があります。処理を続けてよろしいですか？", False) = vbNo Then
                                GoTo errorEnd
                            Else
                                Exit For
                            End If
                        End If
                    Next
                End If


                ' Rewrites the result, delete-script and output dictionaries for the current
                ' driver, host and user before any name is put into the script.
                If needDBCheck Then
                    replaceResult2SnGDict(driver, DBhost, uid.ToUpper())
                    replaceDataInfo2DeleteScriptDict()
                    replaceName2OutputDataInfoDict(driver, DBhost, uid.ToUpper())
                End If

                ' First pass: visible table or view outputs that already have a vdt get an export
                ' step appended to the script, with dots in the name turned into underscores, so
                ' "S.T1" becomes "S_T1". Outputs without a DataPath get a temporary ".vdt" path
                ' first.
                For i As Integer = 0 To name2OutputDataInfo.Count - 1
                    DataInfo = name2OutputDataInfo(i)
                    If DataInfo.Type = DataType.IsTable Or DataInfo.Type = DataType.IsView Then
                        If DataInfo.Visible = False Or DataInfo.ExistVdt = False Then Continue For
                        If DataInfo.DataPath Is Nothing Then
                            DataInfo.DataPath = m_vmsObj.getOneTempFile & ".vdt"
                        End If
                        DBStr = DataInfo.Name
                        DBStr = DBStr.Replace(".", "_")

                        Tscript = Tscript & getMakeResultForVAP(DBStr, DataInfo.DataPath)
                    End If
                Next

                If (needDBCheck) Then
                    ' The definition script is placed before everything else so the exports run
                    ' after it.
                    Tscript = m_dbScript.getDefScript(False) & vbCrLf & Tscript
                End If

                Dim res As String = m_vmsObj.getOneTempFile
                ' The third argument False overwrites the temporary file instead of appending.
                My.Computer.FileSystem.WriteAllText(res, Tscript, False, SJISencode) '3つめの引数がApendかどうか
                ' Output settings are changed before the script runs; a failure aborts the run.
                If Not changeOutput(False) Then GoTo errorEnd

                If m_vmsObj.runScript(res) = False Then GoTo errorEnd

                ' Second pass, after the script has run: visible table or view outputs with
                ' ExistVdt False are converted into vdt files from the DB text and script files,
                ' so together the two passes cover every visible table or view output once.
                For i As Integer = 0 To name2OutputDataInfo.Count - 1

                    DataInfo = name2OutputDataInfo(i)
                    If DataInfo.Type = DataType.IsTable _
                        Or DataInfo.Type = DataType.IsView Then
                        If DataInfo.Visible = False Or DataInfo.ExistVdt = True Then
                            Continue For
                        End If
                        If DataInfo.DataPath Is Nothing Then
                            DataInfo.DataPath = m_vmsObj.getOneTempFile & ".vdt"
                        End If
                        If Not makeResultVDT(DataInfo.Name, DBTxtFile, DBScriptFile, DataInfo.DataPath, "DB") Then Return RunSuccess
                    End If
                Next

            End If

            ' Removes the folders named in the "削除テーブル名" info message, a comma-separated list:
            ' "A,B" deletes OutputFolder\A and OutputFolder\B. An empty value leaves the Try early
            ' and the run still counts as successful. The R branch has already returned, so this
            ' only happens outside R mode.
            If m_vmsObj.readInfoMsg("削除テーブル名", deleteTable) Then
                If deleteTable = "" Then Exit Try
                Dim deleteTableArray() As String = Split(deleteTable, ",")
                For Each delTable As String In deleteTableArray
                    Dim ddTable As String = BigDataProperty.OutputFolder & "\" & delTable
                    If Directory.Exists(ddTable) Then
                        Directory.Delete(ddTable, True)
                    End If
                Next

                Dim DataDir As String = BigDataProperty.OutputFolder
                ' The output folder itself is removed once no subdirectory remains under it.
                If Directory.Exists(DataDir) Then
                    Dim tmpTbl() As String = Directory.GetDirectories(DataDir, "*", System.IO.SearchOption.AllDirectories)
                    If tmpTbl.Length = 0 Then
                        Directory.Delete(DataDir, True)
                    End If
                End If
            End If
        Catch ex As Exception
            GoTo errorEnd
        End Try

        ' Reached after normal completion of the Try, including the early exit on an empty delete
        ' list.
        m_vmsObj.runIsOK = True
        m_success = True

        Return True

    errorEnd:
        resetParam(False)
        m_success = False
        Return RunSuccess
    End Function

    ''' <summary>
    ''' Makes sure the R object info exists for the current environment and id, then builds a script
    ''' that resets a global list named vrp&lt;id&gt; (CurrRID 3 gives vrp3), runs the converted
    ''' definition, collects each visible output into that list, and writes each visible output to a
    ''' vdt file.
    ''' </summary>
    Public Function runForR(Optional ByVal silent As Object = False) As Boolean
        Dim DataInfo As DataInfo
        Dim scriptStr As String = ""
        Dim Vscript As String = ""
        Dim rObjInfo As String = ""
        Dim rObjName As String = ""

        Try
            m_cancelPushed = False

            If Not m_RUtils.RObjExists(CurrREnvID, CurrRID, "") Then
                If Not m_RUtils.createRObjInfo(CurrREnvID, CurrRID) Then GoTo errorEnd
            End If

            rObjName = "vrp" & CurrRID.ToString
            m_vmsObj.readInfoMsg("定義", scriptStr)
            ' In R, "<<-" assigns in an enclosing environment, so the list survives beyond the
            ' script's own scope.
            scriptStr = rObjName & " <<- list()" & vbCrLf & scriptStr

            Vscript = changeScriptForRunForR(scriptStr)

            '実行結果スクリプトの追加
            For index As Integer = 0 To name2OutputDataInfo.Count - 1
                DataInfo = name2OutputDataInfo(index)
                If DataInfo.Visible Then
                    ' Builds name=name pairs for visible outputs: visible outputs a and b give
                    ' "a=a,b=b", which becomes the argument list of the final list assignment.
                    If rObjInfo <> "" Then rObjInfo = rObjInfo & ","
                    rObjInfo = rObjInfo & DataInfo.Name & "=" & DataInfo.Name
                End If
            Next
            Vscript = Vscript & rObjName & " <<- list" & parentheses(rObjInfo) & vbCrLf
            If Not runScript(Vscript, rObjName, True, silent) Then GoTo errorEnd
            For index As Integer = 0 To name2OutputDataInfo.Count - 1
                DataInfo = name2OutputDataInfo(index)
                If DataInfo.Visible Then
                    If DataInfo.DataPath Is Nothing Then
                        DataInfo.DataPath = m_vmsObj.getOneTempFile & ".vdt"
                    End If
                    ' A failed vdt conversion returns False at once, without running changeOutput.
                    If Not m_RUtils.makeVdtForR(CurrREnvID, CurrRID, DataInfo.Name, DataInfo.DataPath) Then
                        runForR = False
                        Exit Function
                    End If
                End If
            Next
            ' In R mode the output settings change after the vdt files exist, whereas run changes
            ' them before executing its script.
            If Not changeOutput(False) Then GoTo errorEnd

        Catch ex As Exception
            runForR = False
            Exit Function
        End Try
        m_vmsObj.runIsOK = True
        m_success = True
        Return True

    errorEnd:
        resetParam(False)
        m_success = False
    End Function

    ''' <summary>
    ''' Runs silently first only when the info file exists and no output vdt is found, then fills
    ''' the display and blocks in ShowDialog until the form closes.
    ''' </summary>
    Public Sub start()
        If m_startMainForm = False Then Exit Sub
        If m_DBCancelPushed = True Then Exit Sub

        '起動時に実行
        If System.IO.File.Exists(ifoFile) And Not existOutputVdt(m_vmsObj) Then
            run(True)
        End If

        displayGv2()
        ShowDialog()
    End Sub

    ''' <summary>
    ''' Reflects the last run or runForR outcome.
    ''' </summary>
    Public Function isSuccessed() As Boolean
        isSuccessed = m_success
    End Function
    ''' <summary>
    ''' Stays True from loadObject until a run is started.
    ''' </summary>
    Public Function isCancellPushed() As Boolean
        isCancellPushed = m_cancelPushed
    End Function

    Private Sub VMSHelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VMSHelpButton.Click
        m_vmsObj.showHelp(Me.Handle.ToInt32())
    End Sub


    Private Sub NewExeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewExeButton.Click
        ' The date-time processing tab is refused for table or view data.
        If (ActiveDataInfo.Type = DataType.IsTable Or ActiveDataInfo.Type = DataType.IsView) And m_activeTab Is m_datetimeProc Then
            MsgBoxExclaModal("日付時刻処理はデータベースに対応しておりません。")
            Exit Sub
        End If

        doExe(True)

    End Sub
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Collects hidden outputs, plus views under hidden tables or views, asks once for confirmation
    ''' unless NoAgain is set, and cancels the close on No. It then deletes each collected item's
    ''' stored data by type, removes an empty output folder, drops the whole R list when every
    ''' output was deleted, and rewrites the info with makeInfo.
    ''' </summary>
    Private Sub frmDataHandling_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim flag As Boolean = False
        Dim DeleteArray As New ArrayList
        Dim DataInfo As DataInfo
        Dim delTable As Integer
        Dim msgStr As String = "正しく終了することができませんでした。"
        Dim msgSpan1 As String = "非表示データ"
        Dim msgSpan2 As String = "および非表示データ以下の View "
        Dim msgSpan3 As String = "は全て削除されます。よろしいですか？"
        Dim delMsg As String

        Try
            delMsg = msgSpan1
            ' The clause about Views is only added when DBTblList is set.
            If DBTblList IsNot Nothing Then delMsg &= msgSpan2
            delMsg &= msgSpan3

            If name2OutputDataInfo.Count > 0 Then

                'チェック機能
                For i As Integer = 0 To name2OutputDataInfo.Count - 1
                    DataInfo = name2OutputDataInfo(i)
                    ' Items already added by searchViewData under a hidden parent are not
                    ' collected twice.
                    If DeleteArray.Contains(DataInfo) Then Continue For

                    If DataInfo.Visible = False Then
                        If DataInfo.Type = DataType.IsTable Or DataInfo.Type = DataType.IsView Then
                            'みえないテーブル以下のviewテーブルは消す
                            searchViewData(DataInfo.Node.Nodes, DeleteArray)

                        End If
                        flag = True
                        DeleteArray.Add(DataInfo)
                    End If
                Next

                If flag Then

                    'メッセージ出力
                    If Not commonModalMsgBox.NoAgain Then
                        If MsgBoxQueModal(delMsg, True) = vbNo Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                    'view以下のucchecknodeをとる
                    For i As Integer = 0 To DeleteArray.Count - 2
                        DataInfo = DeleteArray(i)
                        DataInfo.Node.Checked = False
                        DataInfo.Visible = False
                    Next

                    For i As Integer = 0 To DeleteArray.Count - 1
                        DataInfo = DeleteArray(i)
                        ' An item without a DataPath has nothing stored to delete.
                        If DataInfo.DataPath Is Nothing Then
                            Continue For
                        End If
                        Select Case DataInfo.Type
                            Case DataType.IsVAP

                            Case DataType.IsBD
                                ' Big data output: the folder under OutputFolder is deleted, its
                                ' name recorded in deleteBDDir, and a script that deletes the same
                                ' folder is registered in dataInfo2DeleteScript under this
                                ' DataInfo.
                                Dim delBigData As String = BigDataProperty.OutputFolder & "\" & DataInfo.Name
                                If Directory.Exists(delBigData) Then
                                    Directory.Delete(delBigData, True)
                                    deleteBDDir.Add(DataInfo.Name)

                                    Dim deleteScript = "outputFolder1 = paste( outputFolder, ""\"", " & quote(DataInfo.Name) & ");" & vbCrLf
                                    deleteScript &= "if( folder_exist( outputFolder1 ) == 1 ) { delete_folder( outputFolder1 ); }" & vbCrLf

                                    dataInfo2DeleteScript.Add(DataInfo, deleteScript)
                                End If

                            Case DataType.IsTable
                                ' Tables and views are not dropped here; m_dbScript adds their
                                ' delete scripts to dataInfo2DeleteScript.
                                m_dbScript.deleteTable(DataInfo, dataInfo2DeleteScript)
                            Case DataType.IsView
                                m_dbScript.deleteView(DataInfo, dataInfo2DeleteScript)
                            Case DataType.IsRData

                                ' The R data file sits beside DataPath with an .RData extension,
                                ' so C:\t\a.vdt gives C:\t\a.RData; if removing the R variable
                                ' fails, control jumps to cleanup and the info is not rewritten.
                                Dim deleteRdata = Path.ChangeExtension(DataInfo.DataPath, ".RData")
                                If File.Exists(deleteRdata) Then
                                    File.Delete(deleteRdata)
                                End If
                                Dim removeVarScript = getRemoveVarNameScript(DataInfo.RName)
                                If Not runScript(removeVarScript, DataInfo.RObjectName, True, False) Then GoTo step1
                        End Select


                    Next
                    Dim DataDir As String = BigDataProperty.OutputFolder
                    If Directory.Exists(DataDir) Then
                        Dim tmpTbl() As String = Directory.GetDirectories(DataDir, "*", System.IO.SearchOption.AllDirectories)
                        If tmpTbl.Length = 0 Then
                            Directory.Delete(DataDir, True)
                        End If
                    End If
                    ' The visible remakeIfo flag is set here only when delTable is positive.
                    If delTable > 0 Then
                        remakeIfo = True
                    End If
                End If
            End If

            '全削除
            If isForR AndAlso DeleteArray.Count = name2OutputDataInfo.Count Then
                Dim RObj As String = "vrp" & CurrRID.ToString
                Dim removeScript = getRemoveObjScript(RObj)
                If Not runScript(removeScript, RObj, False, False) Then GoTo step1
            End If

            'info作成
            If Not makeInfo() Then
                printMsgToVMS(msgStr)
                GoTo step1
            End If

        Catch ex As Exception
            ' Exceptions get the same message and fall through to the cleanup.
            printMsgToVMS(msgStr)

        End Try
    step1:
        ' Reached after success, after failures and after exceptions, so the display is closed, the
        ' table selection and overwrite dialogs released and runIsOK set on every path except a
        ' cancelled close, after which the dialog is still in use.
        frmTableSelection.Dispose()
        frmConfirmResult.Dispose()
        closeDisplayGv2()
        m_vmsObj.runIsOK = True

    End Sub

    Private Sub frmDataHandling_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Lets the dialog drop back behind other windows once it has appeared.
        Me.TopMost = False
    End Sub

    Private Sub frmDataHandling_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Enter runs the same execution as the run button and is marked handled so no further key
        ' processing happens.
        If e.KeyChar = ControlChars.Cr Then
            doExe(True)
            e.Handled = True
        End If
    End Sub

    Private Sub TargetTableTreeView_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TargetTableTreeView.AfterLabelEdit

    End Sub

    Private Sub TargetTableTreeView_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TargetTableTreeView.DrawNode
        ' Nodes are owner-drawn, with the colours set by SetColorNode.
        Call m_dataTree.DrawNode(sender, e)
    End Sub

    Private Sub TargetTableTreeView_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TargetTableTreeView.BeforeSelect
        ' With no previous selection there is no node colour to restore.
        If m_dataTree.SelectedNode Is Nothing Then Exit Sub

        Dim TreeNode_IsCheck As Boolean

        ' Restores the colour of the node being left based on its check state: HealthCheck for
        ' checked, UnActive for unchecked. AfterSelect then sets the new node to Active.
        TreeNode_IsCheck = m_dataTree.SelectedNode.Checked
        If TreeNode_IsCheck = True Then
            m_dataTree.SetColorNode(m_dataTree.SelectedNode, EnumActiveState.HealthCheck)
        Else
            m_dataTree.SetColorNode(m_dataTree.SelectedNode, EnumActiveState.UnActive)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the selected node among inputs first, then outputs, shows its file when gv2Sync is
    ''' on, and updates the row and column labels. During the first selection after loading it also
    ''' replays the parameters of the latest visible output; any exception is swallowed so the
    ''' selection itself still completes.
    ''' </summary>
    Private Sub TargetTableTreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTableTreeView.AfterSelect
        Try
            Dim selectNode As TreeNode
            Dim selectDataInfo As DataInfo

            selectNode = m_dataTree.SelectedNode
            ActiveDataInfo = getDataInfoFromTreeNode(name2InputDataInfo, selectNode)

            If ActiveDataInfo Is Nothing Then
                ActiveDataInfo = getDataInfoFromTreeNode(name2OutputDataInfo, selectNode)
            End If

            If gv2Sync And ActiveDataInfo.DataPath <> "" Then
                selectDisplayGv2(ActiveDataInfo.DataPath)
            End If

            'visibleファイルの場合
            If ActiveDataInfo.Visible Then
                setSelectedDataInfo()
            End If

            '元データでvdtもない
            If ActiveDataInfo.Visible = False And StrComp(ActiveDataInfo.DataPath, "") = 0 Then
                DataInfoRowLabel.Text = "*** 行"
                DataInfoColLabel.Text = "*** 列"
                NewExeButton.Enabled = False
            Else
                ' The format adds thousands separators: 12345 rows shows as "12,345 行".
                DataInfoRowLabel.Text = String.Format("{0:#,##0} 行", ActiveDataInfo.DataSheetInfo.nRow)
                DataInfoColLabel.Text = String.Format("{0:#,##0} 列", ActiveDataInfo.DataSheetInfo.nCol)
                NewExeButton.Enabled = True
            End If

            m_dataTree.SetColorNode(m_dataTree.SelectedNode, EnumActiveState.Active) 'set the Color of select NODE to Black 


            '起動時
            If File.Exists(ifoFile) And m_initStart Then
                '最上位のvisibleをとる。
                Dim setTopDinfo As DataInfo = Nothing
                ' Scans from the last output backwards to find the newest visible one; if none is
                ' visible the loop ends on the first item, which the Visible check below rejects.
                For i As Integer = name2OutputDataInfo.Count - 1 To 0 Step -1
                    setTopDinfo = name2OutputDataInfo(i)
                    If setTopDinfo.Visible Then
                        Exit For
                    End If
                Next
                If setTopDinfo IsNot Nothing AndAlso setTopDinfo.Visible Then
                    ' ActiveDataInfo is swapped temporarily so replayParameter works on the top
                    ' result, then restored so the user's selection stays active.
                    selectDataInfo = ActiveDataInfo

                    ActiveDataInfo = getDataInfoFromTreeNode(name2OutputDataInfo, setTopDinfo.Node)
                    replayParameter(False)
                    selectDisplayGv2(setTopDinfo.DataPath)

                    ActiveDataInfo = selectDataInfo
                End If
            End If

            m_initStart = False
        Catch ex As Exception
            '例外を無視する
        End Try

    End Sub

    Private Sub TargetTableTreeView_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TargetTableTreeView.MouseDown
        '右クリックでコンテキストメニュー表示時にselectnodeにする
        Dim P As Point = TargetTableTreeView.PointToClient(System.Windows.Forms.Cursor.Position)
        Dim RightClickNode As System.Windows.Forms.TreeNode = TargetTableTreeView.GetNodeAt(P)
        If Not RightClickNode Is Nothing Then m_dataTree.SelectedNode = RightClickNode
    End Sub


    ''' <summary>
    ''' Matches the checked node to an output by FullPath and copies the check state into Visible.
    ''' Checking adds the name and file to the display; unchecking removes that file. A node with no
    ''' matching output leaves the name empty and the path unset.
    ''' </summary>
    Private Sub TargetTableTreeView_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TargetTableTreeView.AfterCheck
        Dim tmpDataInfo As DataInfo
        Dim selectImage(0) As String
        Dim i As Integer
        Dim name As String = ""
        Dim selectNode As TreeNode
        Dim selectDict As OrderedDictionary

        Try
            selectNode = e.Node

            For i = 0 To name2OutputDataInfo.Count - 1
                tmpDataInfo = name2OutputDataInfo(i)
                If tmpDataInfo.Node.FullPath = selectNode.FullPath Then
                    selectImage(0) = tmpDataInfo.DataPath
                    name = tmpDataInfo.Name
                    tmpDataInfo.Visible = selectNode.Checked
                    Exit For
                End If
            Next

            '追加する場合
            If selectNode.Checked Then
                selectDict = New OrderedDictionary
                selectDict.Add(name, selectImage(0))

                addDisplayGv2(selectDict)
                m_dataTree.SetColorNode(selectNode, EnumActiveState.HealthCheck) '黒色
            Else '削除する場合
                deleteDisplayGv2(selectImage)
                m_dataTree.SetColorNode(selectNode, EnumActiveState.UnActive)    '灰色
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub TargetTableTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TargetTableTreeView.KeyDown
        ' Delete only acts on outputs; names found among the inputs are ignored.
        If e.KeyCode = Keys.Delete And Not name2InputDataInfo.Contains(ActiveDataInfo.Name) Then
            deleteData("", True)
        End If
    End Sub

    Private Sub TargetContextMenu_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetContextMenu.Opened
        ' Delete is only offered for checked nodes, and the menu text toggles between hide and
        ' show.
        If m_dataTree.SelectedNode.Checked Then
            TargetMenuItem_visible.Text = "非表示"
            TargetMenuItem_delete.Enabled = True
        Else
            TargetMenuItem_visible.Text = "表示"
            TargetMenuItem_delete.Enabled = False
        End If

        Dim DataInfo As DataInfo = getDataInfoFromTreeNode(name2OutputDataInfo, m_dataTree.SelectedNode)
        If DataInfo Is Nothing Then
            TargetMenuItem_createTbl.Enabled = False
            Exit Sub
        End If

        ' Creating a table is only offered for a visible view; tables, hidden views, other types
        ' and nodes that are not outputs get it disabled.
        If DataInfo.Type = DataType.IsTable Then
            TargetMenuItem_createTbl.Enabled = False
        ElseIf DataInfo.Type = DataType.IsView And DataInfo.Visible Then
            TargetMenuItem_createTbl.Enabled = True
        Else
            TargetMenuItem_createTbl.Enabled = False
        End If

    End Sub

    Private Sub TargetMenuItem_createTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetMenuItem_createTbl.Click
        If Not changeViewToTable() Then MsgBoxInfoModal("テーブルの作成に失敗しました。")
    End Sub

    Private Sub TargetMenuItem_delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetMenuItem_delete.Click
        deleteData("", True)
    End Sub

    Private Sub TargetMenuItem_replay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetMenuItem_replay.Click
        ' Replay needs the parent data; otherwise the user is told and nothing is replayed.
        If Not existParentData() Then
            MsgBoxInfoModal("親データが存在しないデータは再現できません。")
            Exit Sub
        End If
        If Not replayParameter(True) Then MsgBoxInfoModal("パラメータの再現に失敗しました。")
    End Sub

End Class
