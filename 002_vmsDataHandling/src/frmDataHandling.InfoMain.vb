' Writes the definition files for a data-processing step, and reads a saved step back into the
' form. makeInfo drives the write side. It always builds the data information, then builds the
' script, GUI and main files when remakeIfo is set, picking the R or standard main layout by
' isForR, and it finishes with changeOutput. The three writers shown here each build text from
' name2InputDataInfo and name2OutputDataInfo, write it to a temp file from m_vmsObj, copy that
' over the target and return False on any exception. The load side rebuilds the DataTree from the
' output map, and fills that map and the R object ids from ifoDataFile.
Imports System.Windows.Forms
Imports System.IO

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

#Region "info.ifo作成"

    'R用info.ifo作成
    Private Function makeInfoMainForR() As Boolean
        ' Builds the R-variant main ifo: the ifoMainHeaderForR header, then the input names, the
        ' visible output names, a fixed data-format line and the merged script. Since the text
        ' goes to a temp file that is copied over ifoFile only at the end, a failure leaves
        ' ifoFile as it was.
        Dim infoMainTempFile As String
        Dim ifoMainHeaderTemp As String
        Dim RinputNameTemp As String
        Dim RoutputNameTemp As String
        Dim scriptForR As String
        Dim temp As String = ""
        Dim i As Integer
        Dim outKey As String
        Dim info As DataInfo = Nothing

        scriptForR = ""
        makeInfoMainForR = False

        Try
            'Outputがない場合
            If name2OutputDataInfo.Count = 0 Then
                ' With no outputs there is nothing to describe, so the function reports success
                ' without writing ifoFile.
                makeInfoMainForR = True
                Exit Function
            End If

            'tempファイル
            infoMainTempFile = m_vmsObj.getOneTempFile()

            '入力テーブル名・出力テーブル名
            ifoMainHeaderTemp = ifoMainHeaderForR
            RinputNameTemp = ""
            ' A single input gets the bare RinputName. Otherwise each input gets a 1-based suffix,
            ' so three inputs give RinputName1, RinputName2 and RinputName3 joined by ifoJoinDelm,
            ' and the trailing delimiter is then removed.
            If name2InputDataInfo.Count = 1 Then
                RinputNameTemp = RinputName
            Else
                i = 1
                For index As Integer = 0 To name2InputDataInfo.Count - 1
                    RinputNameTemp &= RinputName & i.ToString & ifoJoinDelm
                    i += 1
                Next
                If i = 2 Then
                    RinputNameTemp = RinputName
                ElseIf RinputNameTemp <> "" Then
                    RinputNameTemp = deleteEndDelm(RinputNameTemp, ifoJoinDelm)
                End If
            End If
            ifoMainHeaderTemp &= "入力テーブル名=" & RinputNameTemp & vbCrLf

            RoutputNameTemp = ""
            ' Output names are the map keys with dots replaced by underscores, so a key a.b is
            ' written as a_b. Outputs whose Visible is False are left out.
            For index As Integer = 0 To name2OutputDataInfo.Count - 1
                outKey = name2OutputDataInfo.Keys(index)
                info = DirectCast(name2OutputDataInfo.Item(outKey), DataInfo)
                temp = outKey.Replace(".", "_")
                If info.Visible Then
                    RoutputNameTemp &= temp & ifoJoinDelm
                End If
            Next
            If RoutputNameTemp <> "" Then
                RoutputNameTemp = deleteEndDelm(RoutputNameTemp, ifoJoinDelm)
            End If
            ifoMainHeaderTemp &= "出力テーブル名=" & RoutputNameTemp & vbCrLf
            ifoMainHeaderTemp &= "出力データ形式=R" & vbCrLf

            'データ処理ステップ(定義内容)
            ifoMainHeaderTemp &= "定義=" & vbCrLf
            scriptForR = ""
            ' If merging the step scripts fails, the function returns False before any file is
            ' written.
            If getMergedIfoScript(scriptForR) = False Then
                Exit Function
            End If
            ifoMainHeaderTemp &= scriptForR
            My.Computer.FileSystem.WriteAllText(infoMainTempFile, ifoMainHeaderTemp, False, SJISencode)
            My.Computer.FileSystem.CopyFile(infoMainTempFile, ifoFile, True)

        Catch ex As Exception
            Exit Function
        End Try
        makeInfoMainForR = True
    End Function

    'info.ifo作成
    Private Function makeInfoMain() As Boolean
        ' Builds the standard main ifo. Unlike the R variant, it names only VAP/BD inputs and
        ' requires both Visible and ExistVdt for a listed output. It also collects DB table and
        ' view outputs, and adds optional DB and output-folder sections plus a max_memory line.
        Dim infoMainTempFile As String
        Dim ifoMainHeaderTemp As String
        Dim RinputNameTemp As String
        Dim RoutputNameTemp As String
        Dim outRdbTblNameTemp As String
        Dim outRdbViwNameTemp As String
        Dim outFolderType As String

        Dim scriptConv As String
        Dim i As Integer
        Dim outKey As String
        Dim temp As String
        Dim info As DataInfo = Nothing
        ' Set when any input is IsVAP or IsBD. Without such an input, the input-name line is
        ' written empty, and the result fallback below may apply.
        Dim existBDInput As Boolean = False
        Dim inDsn As String = "", inUserId As String = "", inPassword As String = "", inDriver As String = ""

        outRdbTblNameTemp = ""
        outRdbViwNameTemp = ""
        makeInfoMain = False

        Try
            'Outputがない場合
            If name2OutputDataInfo.Count = 0 Then
                makeInfoMain = True
                Exit Function
            End If

            'tempファイル
            infoMainTempFile = m_vmsObj.getOneTempFile()

            '入力テーブル名・出力テーブル名
            ifoMainHeaderTemp = ifoMainHeader
            RinputNameTemp = ""
            ' A single input uses the bare ifoInputName, but that name is blanked afterwards
            ' unless the input is VAP or BD.
            If name2InputDataInfo.Count = 1 Then
                info = DirectCast(name2InputDataInfo(0), DataInfo)
                If info.Type = DataType.IsVAP Or info.Type = DataType.IsBD Then
                    existBDInput = True
                End If
                RinputNameTemp = ifoInputName
            Else
                i = 1
                ' Numbering counts only VAP/BD inputs, not positions. Inputs [table, BD, VAP] give
                ' ifoInputName1 and ifoInputName2, while exactly one such input leaves i = 2 and
                ' uses the bare name.
                For index As Integer = 0 To name2InputDataInfo.Count - 1
                    info = DirectCast(name2InputDataInfo(index), DataInfo)
                    If info.Type = DataType.IsVAP Or info.Type = DataType.IsBD Then
                        RinputNameTemp &= ifoInputName & i.ToString & ifoJoinDelm
                        existBDInput = True
                        i += 1
                    End If
                Next
                If i = 2 Then
                    RinputNameTemp = ifoInputName
                ElseIf RinputNameTemp <> "" Then
                    RinputNameTemp = deleteEndDelm(RinputNameTemp, ifoJoinDelm)
                End If
            End If
            If existBDInput = False Then
                RinputNameTemp = ""
            End If

            ifoMainHeaderTemp &= "入力テーブル名=" & RinputNameTemp & vbCrLf

            RoutputNameTemp = ""
            For Each k As String In name2OutputDataInfo.Keys
                outKey = k
                info = DirectCast(name2OutputDataInfo.Item(outKey), DataInfo)
                temp = outKey.Replace(".", "_")

                ' A result table needs Visible and ExistVdt. Table and view outputs go into the DB
                ' lists whatever their visibility.
                If info.Visible And info.ExistVdt Then
                    RoutputNameTemp &= temp & ifoJoinDelm
                End If
                If info.Type = DataType.IsTable Then
                    outRdbTblNameTemp &= temp & ifoJoinDelm
                ElseIf info.Type = DataType.IsView Then
                    outRdbViwNameTemp &= temp & ifoJoinDelm
                End If
            Next
            If RoutputNameTemp <> "" Then
                RoutputNameTemp = deleteEndDelm(RoutputNameTemp, ifoJoinDelm)
            End If
            'DB出力テーブル
            If outRdbTblNameTemp <> "" Then
                outRdbTblNameTemp = deleteEndDelm(outRdbTblNameTemp, ifoJoinDelm)
            End If
            'DB出力ビュー
            If outRdbViwNameTemp <> "" Then
                outRdbViwNameTemp = deleteEndDelm(outRdbViwNameTemp, ifoJoinDelm)
            End If

            ' makeVdtForDB is a form-level flag, reset on each call. It is set when no input is
            ' VAP/BD, DB tables or views are written, and no result table is listed. The output
            ' name then becomes result. For example, one DB table input with one hidden table
            ' output gives 出力テーブル名=result.
            makeVdtForDB = False
            If (existBDInput = False And ((outRdbTblNameTemp <> "" Or outRdbViwNameTemp <> ""))) _
                And RoutputNameTemp = "" Then
                makeVdtForDB = True
            End If
            If makeVdtForDB Then
                RoutputNameTemp = "result"
            End If
            ifoMainHeaderTemp &= "出力テーブル名=" & RoutputNameTemp & vbCrLf

            '選択DBテーブル名・出力DBテーブル名・出力RDBビュー名
            If DBTblList IsNot Nothing Then
                ' The DB section appears only when DBTblList is set. The ODBC line carries the
                ' getDBInfo values comma-separated, in the order dsn, user id, password, driver.
                ifoMainHeaderTemp &= "選択DBテーブル名=" & Join(DBTblList, ",") & vbCrLf
                m_dbScript.getDBInfo(inDsn, inUserId, inPassword, inDriver)
                ifoMainHeaderTemp &= "ODBC=" & _
                                        inDsn & "," & inUserId & "," & inPassword & "," & inDriver & vbCrLf
                ifoMainHeaderTemp &= "出力DBテーブル名=" & outRdbTblNameTemp & vbCrLf
                ifoMainHeaderTemp &= "出力DBビュー名=" & outRdbViwNameTemp & vbCrLf
            End If

            '出力フォルダ指定方法・出力フォルダ
            If existBDOutput() = True Then
                ' The folder section appears only when existBDOutput is True. The mode is 自動
                ' unless BigDataProperty.IsAuto is False, and the deleteBDDir entries are
                ' converted to a String array and joined with commas.
                outFolderType = "自動"
                If BigDataProperty.IsAuto = False Then
                    outFolderType = "ユーザ指定"
                End If
                ifoMainHeaderTemp &= "出力フォルダ指定方法=" & outFolderType & vbCrLf
                ifoMainHeaderTemp &= "出力フォルダ=" & BigDataProperty.OutputFolder & vbCrLf
                ifoMainHeaderTemp &= "削除テーブル名=" & String.Join(",", DirectCast(deleteBDDir.ToArray(GetType(String)), String())) & vbCrLf
            End If

            'データ処理ステップ(定義内容)
            ifoMainHeaderTemp &= "定義=" & vbCrLf
            scriptConv = ""
            If getMergedIfoScript(scriptConv) = False Then
                Exit Function
            End If
            If makeVdtForDB Then
                ' Puts result="OK"; before every occurrence of ifoScriptEd, so the fallback result
                ' output is assigned inside the script.
                scriptConv = scriptConv.Replace(ifoScriptEd, "result=""OK"";" & vbCrLf & ifoScriptEd)
            End If
            ifoMainHeaderTemp &= scriptConv
            ' max_memory follows the script block and takes m_vmsObj.memory_size as it is at write
            ' time.
            ifoMainHeaderTemp &= "max_memory=" & m_vmsObj.memory_size & vbCrLf
            My.Computer.FileSystem.WriteAllText(infoMainTempFile, ifoMainHeaderTemp, False, SJISencode)
            My.Computer.FileSystem.CopyFile(infoMainTempFile, ifoFile, True)

        Catch ex As Exception
            Exit Function
        End Try
        makeInfoMain = True
    End Function

    'info_gui.ifo作成
    Private Function makeInfoGUI() As Boolean
        ' Writes ifoGUIFile from the second element of each result2SnG entry and drops only
        ' consecutive repeats, so a, a, b, a gives the lines a, b, a. deleteEndDelm strips the
        ' final CRLF.
        Dim i As Integer
        Dim infoGUITempStr As String = ""
        Dim infoGUITempFile As String

        makeInfoGUI = False

        Try
            '結果出力条件
            If name2OutputDataInfo.Count = 0 Then
                makeInfoGUI = True
                Exit Function
            End If

            ' The first entry is always read, so result2SnG must hold an entry whenever outputs
            ' exist. If it does not, the indexing throws and the function returns False.
            infoGUITempStr &= result2SnG.Item(0)(1) & vbCrLf

            If result2SnG.Count > 1 Then
                For i = 1 To result2SnG.Count - 1
                    If result2SnG.Item(i - 1)(1) <> result2SnG.Item(i)(1) Then
                        infoGUITempStr &= result2SnG.Item(i)(1) & vbCrLf
                    End If
                Next
            End If
            infoGUITempStr = deleteEndDelm(infoGUITempStr, vbCrLf)
            infoGUITempFile = m_vmsObj.getOneTempFile()
            My.Computer.FileSystem.WriteAllText(infoGUITempFile, infoGUITempStr, False, SJISencode)
            My.Computer.FileSystem.CopyFile(infoGUITempFile, ifoGUIFile, True)
        Catch ex As Exception
            Exit Function
        End Try
        makeInfoGUI = True
    End Function

    'info.ifo/editor.ifo作成
    Private Function makeInfo() As Boolean
        ' Data information is always built first. The script, GUI and main files follow only when
        ' remakeIfo is True, and changeOutput(True) runs last in both cases. Any False stops the
        ' chain, and an exception is also reported through printMsgToVMS.
        makeInfo = False

        Try
            'データ情報の作成
            If makeInfoData() = False Then
                Exit Function
            End If

            '再作成しない場合は、データ情報のみ作る
            If remakeIfo = True Then
                'スクリプト情報の作成
                If makeInfoSpt() = False Then
                    Exit Function
                End If
                'GUI情報の作成
                If makeInfoGUI() = False Then
                    Exit Function
                End If
                'R処理向けの場合
                If isForR Then
                    ' The two main-file builders are exclusive, and both target ifoFile.
                    If makeInfoMainForR() = False Then
                        Exit Function
                    End If
                Else
                    'メイン情報の作成
                    If makeInfoMain() = False Then
                        Exit Function
                    End If
                End If
            End If

            '出力定義ファイル置換
            If changeOutput(True) = False Then
                Exit Function
            End If

        Catch ex As Exception
            printMsgToVMS(ex.Message)
            Exit Function
        End Try

        makeInfo = True
    End Function


#End Region

#Region "終了情報のロード"


    'データ処理ステップ情報に基づき、DataTreeをロードする
    Private Function loadDataTree() As Boolean
        ' Adds tree nodes for the outputs in map order. Each output's FullName is split on
        ' ifoTreeDelm, and the second-to-last part names its parent. Each parent must come before
        ' its children, because the node just added becomes the default parent of the next output.
        Dim fp() As String
        Dim infos() As DataInfo
        Dim i As Integer
        Dim inputNode As TreeNode
        Dim inputDataInfo As DataInfo
        Dim parentNode As TreeNode
        Dim beforeName As String
        Dim currName As String
        Dim NumStr As String

        loadDataTree = False

        Try
            '先にInputを描画
            ReDim infos(0)
            For i = 0 To name2InputDataInfo.Keys.Count - 1
                infos(0) = DirectCast(name2InputDataInfo(i), DataInfo)
                inputNode = infos(0).Node
            Next

            parentNode = Nothing
            For i = 0 To name2OutputDataInfo.Count - 1
                infos(0) = DirectCast(name2OutputDataInfo(i), DataInfo)

                fp = Split(infos(0).FullName, ifoTreeDelm)

                currName = fp(fp.Count - 2)
                ' Two parts mean the parent is an input label. The bare ifoInputName maps to input
                ' index 0, and ifoInputName3 maps to index 2, since the suffix is 1-based.
                If fp.Count = 2 Then
                    beforeName = Replace(currName, ifoInputName, "")
                    If StrComp(beforeName, "", CompareMethod.Binary) = 0 Then
                        NumStr = CType(0, String)
                    Else
                        NumStr = CType(CType(beforeName, Integer) - 1, String)
                    End If
                    inputDataInfo = DirectCast(name2InputDataInfo(CType(NumStr, Integer)), DataInfo)
                    parentNode = inputDataInfo.Node
                Else
                    ' A deeper output keeps the previous node as parent while its text matches the
                    ' parent name, and otherwise uses ParentDataInfo's node. The first output must
                    ' sit directly under an input, because parentNode starts as Nothing.
                    If StrComp(parentNode.Text, currName) <> 0 Then
                        parentNode = infos(0).ParentDataInfo.Node
                    End If
                End If
                ' The parent is selected before AddNode is called. The first node it returns
                ' becomes the chain parent for the next output.
                m_dataTree.SelectedNode = parentNode
                inputNode = m_dataTree.AddNode(infos)(0)
                ' Only hidden outputs have their check cleared here.
                If infos(0).Visible = False Then
                    inputNode.Checked = infos(0).Visible
                End If
                parentNode = inputNode
            Next
            ' Reselects the first input's node at the end, which needs at least one input.
            infos(0) = DirectCast(name2InputDataInfo(0), DataInfo)
            m_dataTree.SelectedNode = infos(0).Node
        Catch ex As Exception
            Exit Function
        End Try
        loadDataTree = True
    End Function

    ''' <summary>
    ''' Reads ifoDataFile as key=value lines and restores input visibility, the output map with vdt
    ''' paths and parent links, the window geometry, the splitter positions and the NoAgain flag of
    ''' commonModalMsgBox. It then gets the environment id and starting id from m_RUtils and names
    ''' every output from that id. A missing file, a mismatched input count or a failed helper
    ''' returns False.
    ''' </summary>
    Private Function loadInfoDataForR() As Boolean
        Dim fp() As String
        Dim fp2() As String
        Dim outputCount As Integer
        Dim info As DataInfo
        Dim isVisible As Boolean
        Dim inputCount As Integer
        Dim outputDataInfo() As DataInfo
        Dim chkName As String
        Dim outputFullNameTree As String
        Dim outputFullName As String
        Dim dataNo As Integer
        Dim i As Integer
        Dim j As Integer
        Dim targetString As String
        Dim parentFullName As String
        Dim outputVdtDir As String
        Dim existVdt As Boolean
        Dim outputVdtPath() As String
        Dim sr As System.IO.StreamReader = Nothing
        Dim rEnvId As Long
        Dim startRid() As Integer
        Dim actionType() As Boolean
        Dim inputVdt() As String
        Dim windowInfo() As String
        Dim dataTypeCode As Integer
        Dim value As String
        Dim vdtCount As Integer
        Dim prjFlow As Object

        ReDim windowInfo(3)
        isVisible = True
        ReDim outputVdtPath(0)
        rEnvId = 0
        ReDim startRid(-1)
        ReDim inputVdt(-1)
        actionType = Nothing
        vdtCount = 0

        loadInfoDataForR = False
        Try
            '読み込み対象がない場合
            If System.IO.File.Exists(ifoDataFile) = False Then
                Exit Function
            End If
            'フロー制御情報ファイル取得
            prjFlow = m_vmsObj.getVmsPrjFlow(m_myIconKey)
            ReDim outputDataInfo(0)
            sr = New System.IO.StreamReader(ifoDataFile, SJISencode)
            While sr.Peek() >= 0
                targetString = Nothing
                value = Nothing
                Dim data As String = sr.ReadLine()
                Call getBothSides(data, targetString, value, "=")
                '入力件数の場合
                If StrComp(targetString, "入力数") = 0 Then
                    inputCount = CType(value, Integer)
                    If inputCount = name2InputDataInfo.Count Then
                    Else
                        Exit Function
                    End If
                ElseIf targetString Like "入力*" Then
                    ReDim fp(0)
                    'データ区分を取得
                    dataNo = CType(Replace(targetString, "入力", ""), Integer)
                    fp = Split(value, ifoJoinDelm)
                    info = DirectCast(name2InputDataInfo(dataNo - 1), DataInfo)
                    info.Visible = CType(fp(1), Boolean)
                ElseIf StrComp(targetString, "結果数") = 0 Then
                    outputCount = CType(value, Integer)
                    ' The arrays are sized from 結果数, so that line must come first. Any result
                    ' number above outputCount aborts the load, and this includes a result read
                    ' before the count, because outputCount is still 0 then.
                    ReDim outputDataInfo(outputCount - 1)
                    ReDim outputVdtPath(outputCount - 1)
                ElseIf targetString Like "結果*" Then
                    ReDim fp(0)
                    ReDim fp2(0)
                    'データ区分を取得
                    dataNo = CType(Replace(targetString, "結果", ""), Integer)
                    'チェック
                    If dataNo > outputCount Then
                        Exit Function
                    End If
                    ' The value fields are the full tree name, the vdt flag and, when present, the
                    ' type code and visibility. The map key is the last tree segment, while
                    ' FullName keeps the whole path.
                    fp = Split(value, ifoJoinDelm)
                    outputFullNameTree = fp(0)
                    fp2 = Split(outputFullNameTree, ifoTreeDelm)
                    outputFullName = fp2(fp2.Count - 1)
                    ' With only two fields, dataTypeCode and isVisible keep the values from the previous
                    ' result line (0 and True before the first one), not fresh defaults.
                    If fp.Length > 2 Then
                        dataTypeCode = CType(fp(2), Integer)
                        isVisible = CType(fp(3), Boolean)
                    End If
                    existVdt = CType(fp(1), Boolean)
                    outputVdtDir = Nothing
                    If existVdt Then
                        ' Outputs with a vdt take files numbered by vdtCount in file order,
                        ' rewritten by getRealVdtPath before they are stored.
                        outputVdtDir = m_vmsObj.getOutputVdtFile(vdtCount)
                        'R向け置き換え
                        If getRealVdtPath(prjFlow, outputVdtDir) = False Then
                            Exit Function
                        End If
                        outputVdtPath(vdtCount) = outputVdtDir
                        vdtCount += 1
                    End If
                    outputDataInfo(dataNo - 1) = New DataInfo(outputFullName, existVdt, outputVdtDir, _
                                                                CType(dataTypeCode, DataType), "")
                    outputDataInfo(dataNo - 1).FullName = outputFullNameTree
                    outputDataInfo(dataNo - 1).ExistVdt = isVisible

                    ' The parent path is the text before the last ifoTreeDelm. Without a further
                    ' delimiter it is an input label, resolved through its 1-based suffix, where
                    ' no suffix means the first input. Otherwise it is matched against outputs
                    ' already added, so parents must be listed before children.
                    j = outputFullNameTree.LastIndexOf(ifoTreeDelm)
                    parentFullName = outputFullNameTree.Substring(0, j)
                    If parentFullName.IndexOf(ifoTreeDelm) < 0 Then
                        chkName = parentFullName.Replace(ifoInputName, "")
                        If chkName = "" Then
                            parentFullName = CType(name2InputDataInfo.Keys(0), String)
                        Else
                            parentFullName = CType(name2InputDataInfo.Keys(Integer.Parse(chkName) - 1), String)
                        End If
                        For i = 0 To name2InputDataInfo.Count - 1
                            info = DirectCast(name2InputDataInfo(i), DataInfo)
                            If StrComp(parentFullName, info.Name) = 0 Then
                                outputDataInfo(dataNo - 1).ParentDataInfo = info
                                Exit For
                            End If
                        Next
                    Else
                        For i = 0 To name2OutputDataInfo.Count - 1
                            info = DirectCast(name2OutputDataInfo(i), DataInfo)
                            If StrComp(parentFullName, info.FullName) = 0 Then
                                outputDataInfo(dataNo - 1).ParentDataInfo = info
                                Exit For
                            End If
                        Next
                    End If
                    name2OutputDataInfo.Add(outputFullName, outputDataInfo(dataNo - 1))
                ElseIf targetString Like "画面情報" Then
                    windowInfo = Split(value, ifoJoinDelm)
                    ' Manual start position is needed for the stored Location to be applied when
                    ' the form is shown.
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(windowInfo(0), windowInfo(1))
                    Me.Size = New Size(windowInfo(2), windowInfo(3))
                ElseIf targetString Like "対象テーブル幅" Then
                    Me.BaseSplitContainer.SplitterDistance = value
                ElseIf targetString Like "列追加グリッド幅" Then
                ElseIf targetString Like "集計グリッド高さ" Then
                    Me.Agg_HSplitContainer.SplitterDistance = value
                ElseIf targetString Like "集計キー列幅" Then
                    Me.Agg_VSplitContainer.SplitterDistance = value
                ElseIf targetString Like "非表示削除確認" Then
                    commonModalMsgBox.NoAgain = CType(value, Boolean)
                End If
            End While

            'VDTファイルが存在する場合
            If vdtCount > 0 Then
                ' Trims the array to the vdt files actually assigned. If the first file exists,
                ' realizeRObjByVdt fills the arrays; otherwise validateRObjInfo gives one id and
                ' action, which are copied to every slot.
                ReDim Preserve outputVdtPath(vdtCount - 1)
                'RオブジェクトID、RID,バージョン確認、RオブジェクトIDにより、新たにオブジェクトを作成する
                If System.IO.File.Exists(outputVdtPath(0)) Then
                    'ステップの実行数取得
                    If m_RUtils.realizeRObjByVdt(outputVdtPath, rEnvId, _
                                             startRid, inputVdt, actionType) = False Then
                        Exit Function
                    End If
                Else
                    ReDim startRid(vdtCount - 1)
                    ReDim actionType(vdtCount - 1)
                    If m_RUtils.validateRObjInfo(rEnvId, _
                                                       startRid(0), actionType(0)) = False Then
                        Exit Function
                    End If
                    For i = 1 To vdtCount - 1
                        startRid(i) = startRid(0)
                        actionType(i) = actionType(0)
                    Next
                End If

            Else
                ' With no vdt, one slot is validated.
                ReDim startRid(0)
                ReDim actionType(0)
                If m_RUtils.validateRObjInfo(rEnvId, _
                                                       startRid(0), actionType(0)) = False Then
                    Exit Function
                End If
            End If

            'RオブジェクトID
            For i = 0 To name2OutputDataInfo.Count - 1
                info = DirectCast(name2OutputDataInfo(i), DataInfo)
                info.RObjectName = "vrp" & startRid(0).ToString
            Next
            CurrREnvID = rEnvId
            CurrRID = startRid(0)
        Catch ex As Exception
            Exit Function
        Finally
            ' Runs on every exit, including the early Exit Function paths inside the Try.
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
        loadInfoDataForR = True

    End Function

#End Region

End Class
