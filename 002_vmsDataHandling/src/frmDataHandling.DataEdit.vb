' Manages the form's result data: it builds the list of result and database table names, deletes a
' result together with the results made from it, replays a result's stored run parameters, turns a
' view result into a table, and rewrites R script lines so input names point at actual input
' objects. Results are kept in three places. name2OutputDataInfo holds them keyed by name,
' result2SnG holds their stored scripts (index 0 is the create script and index 1 the parameter
' text), and m_dataTree holds their nodes. deleteData and changeViewToTable keep these, the
' display grid and the database in step. Deletion calls showDeleteMsg first, which fills the node
' array that every later step walks.
Imports Microsoft.VisualBasic

Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Linq

Imports System.Collections.Specialized
Imports System.Text
Imports System.Text.RegularExpressions
Imports vmsDataHandling.modCommon

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

#Region "共通処理"

    ''' <summary>
    ''' 結果名と表・ビュー名の一覧を取得する
    ''' </summary>
    ''' <param name="existOnly"></param>
    ''' <remarks></remarks>
    Private Sub getAllDataNames(Optional ByVal existOnly As Boolean = False)
        '結果名と表・ビュー, dataframe名
        ReDim AllDataNames(name2OutputDataInfo.Count - 1)
        ' When existOnly is True, a hidden result leaves its slot as Nothing instead of shrinking
        ' the array, so each index still matches name2OutputDataInfo.
        For cnt = 0 To name2OutputDataInfo.Count - 1
            Dim info = DirectCast(name2OutputDataInfo.Item(cnt), DataInfo)

            If existOnly = True Then
                If info.Visible = True Then
                    AllDataNames(cnt) = getResultName(name2OutputDataInfo.Keys(cnt))
                End If
            Else
                AllDataNames(cnt) = getResultName(name2OutputDataInfo.Keys(cnt))
            End If

        Next

        Dim addList As New System.Collections.ArrayList
        Dim larray As Integer
        ' Database table names are added only when the active result is a table or view, and only
        ' those no result already carries. A failed name lookup ends the sub here and skips the
        ' empty-array fallback below.
        If ActiveDataInfo.Type = DataType.IsTable Or ActiveDataInfo.Type = DataType.IsView Then

            Dim tblList() As String = Nothing

            If m_dbScript.getTableNameList(True, False, tblList) = False Then Exit Sub
            For cnt = 0 To tblList.Length - 1
                If AllDataNames.Contains(tblList(cnt)) = False Then
                    addList.Add(tblList(cnt))
                End If
            Next

            ' New names go after the existing ones: with 3 result names and 2 new tables, the
            ' array grows to 5 and the tables fill indices 3 and 4.
            larray = AllDataNames.Length
            ReDim Preserve AllDataNames(AllDataNames.Length + addList.Count - 1)
            For cnt = 0 To addList.Count - 1
                AllDataNames(larray + cnt) = CStr(addList.Item(cnt))
            Next
        End If

        ' An empty list becomes one Nothing entry, so callers get at least one element whenever
        ' this point is reached.
        If AllDataNames.Length = 0 Then
            ReDim AllDataNames(0)
            AllDataNames(0) = Nothing
        End If

    End Sub

    ''' <summary>
    ''' 削除ダイアログでの表示を分ける
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="name"></param>
    ''' <param name="showConfirm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function showDeleteMsg( _
        ByRef target() As TreeNode, _
        ByVal name As String, _
        Optional ByVal showConfirm As Boolean = True) As Boolean

        ' Returns True when deletion should go ahead, and False on No, on no matching node or on
        ' any exception. On return, target holds each descendant of the node and then the node
        ' itself in the last slot.
        showDeleteMsg = False

        Dim children As ArrayList = Nothing
        Dim child As TreeNode = Nothing
        Dim childrenString As String = Nothing
        Dim enterMsg As String = String.Empty

        Dim sp As String = ","

        Dim messageStr As String

        Dim result As Windows.Forms.DialogResult

        Try

            Dim targetNode As TreeNode = Nothing
            ' An empty name means the node selected in the tree; otherwise the node comes from the
            ' first output result whose Name equals name.
            If name = "" Then
                targetNode = m_dataTree.SelectedNode
            Else
                For Each key As String In name2OutputDataInfo.Keys
                    Dim outputData = DirectCast(name2OutputDataInfo.Item(key), DataInfo)
                    If name = outputData.Name Then
                        targetNode = outputData.Node
                        Exit For
                    End If
                Next
            End If

            If targetNode Is Nothing Then
                showDeleteMsg = False
                Exit Function
            End If

            '子ノード名を取得
            children = m_dataTree.GetAllNodes(targetNode.Nodes)

            '子ノードが存在する場合
            If children.Count > 0 Then


                For Each child In children
                    childrenString = childrenString & child.Text & sp

                    ' Each child grows target by one and takes the slot that was last before
                    ' growing, so the final slot stays free for the node itself. Starting from
                    ' deleteData's one-element array with children A and B: the length becomes 2
                    ' with A at 0, then 3 with B at 1, and the node goes to index 2.
                    ReDim Preserve target(target.Count - 1 + 1)
                    target(target.Count - 2) = child

                Next

            End If

            If childrenString IsNot Nothing Then
                childrenString = deleteEndDelm(childrenString, sp)
            End If

            ' The list of dependent results is shown only when there are descendants; otherwise
            ' the question stands alone.
            If childrenString IsNot Nothing Then
                enterMsg = "この結果を削除すると、この結果から作成された結果も削除されます。" & vbNewLine _
                & vbNewLine _
                    & "削除対象結果: " & targetNode.Text & "," & childrenString _
                    & vbNewLine _
                    & vbNewLine
            End If

            messageStr = enterMsg & "削除しますか？"

            If showConfirm = True Then
                result = MsgBoxQueModal(messageStr, False)
            Else
                'showConfirm = falseの場合、無条件でokにする
                result = Windows.Forms.DialogResult.OK
            End If

            ' The node is stored before the answer is checked, so target is complete even when the
            ' user declines.
            target(target.Count - 1) = targetNode

            ' Only an explicit No cancels; any other dialog result counts as consent.
            If result = Windows.Forms.DialogResult.No Then
                showDeleteMsg = False
                Exit Function
            End If

        Catch ex As Exception
            Exit Function
        End Try

        showDeleteMsg = True

    End Function

    Private Function deleteData( _
        Optional ByVal name As String = "", _
        Optional ByVal showConfirm As Boolean = True) As Boolean

        ' Deletes a result and everything made from it, in this order: display rows, the stored
        ' data of each node, the flow's child results, then the dictionaries and the tree. It sets
        ' remakeIfo on success and returns False when the user declines or a step fails.
        deleteData = False
        Dim success As Boolean = False

        Dim info As DataInfo
        Dim target() As TreeNode = Nothing

        Try
            target = New TreeNode(0) {}
            '削除確認
            If showDeleteMsg(target, name, showConfirm) = False Then
                deleteData = False
                Exit Function
            End If

            '表から削除
            Dim deleteTable(target.Count - 1) As String

            '表から削除
            For cnt = 0 To target.Count - 1
                ' Each node's DataPath names its row in the display, and all rows leave in one
                ' deleteDisplayGv2 call.
                info = getDataInfoFromTreeNode(name2OutputDataInfo, target(cnt))

                deleteTable(cnt) = info.DataPath
            Next

            If deleteDisplayGv2(deleteTable) = False Then
                deleteData = False
                Exit Function
            End If

            ' Past this point a failure means the display rows are already gone, so the handler
            ' uses this flag to put them back.
            success = True

            For Each node In target
                info = getDataInfoFromTreeNode(name2OutputDataInfo, node)
                Select Case info.Type
                    ' A failed drop or R removal goes to the handler below, which puts the display
                    ' rows back; the dictionaries and the tree are not touched before this loop ends.
                    Case DataType.IsTable
                        If m_dbScript.deleteTable(info, Nothing) = False Then Throw New Exception(info.Name)

                    Case DataType.IsView
                        If m_dbScript.deleteView(info, Nothing) = False Then Throw New Exception(info.Name)

                    Case DataType.IsBD
                        ' A big-data result is a folder named after the result under the output
                        ' folder, and it is removed with all its contents.
                        Directory.Delete(BigDataProperty.OutputFolder & "\" & info.Name, True)

                    Case DataType.IsRData
                        Dim rDataPath As String
                        ' Only the extension changes, so "a.vdt" becomes "a.RData".
                        rDataPath = Path.ChangeExtension(info.DataPath, ".RData")
                        If File.Exists(rDataPath) = True Then
                            File.Delete(rDataPath)
                        End If

                        'オブジェクト削除
                        Dim rm_vars As String
                        ' The R object is removed by running a generated script; on failure the
                        ' exception carries that script text.
                        rm_vars = getRemoveVarNameScript(info.RName)
                        If runScript(rm_vars, info.RObjectName, True, False) = False Then
                            Throw New Exception(rm_vars)
                        End If

                End Select

            Next

            '親結果の更新など
            Dim flowData As Object
            Dim childNodeCount As Short
            Dim nodeList() As Short = New Short() {}

            ' The project flow for this form's icon supplies the keys of its child icons and their
            ' count.
            flowData = m_vmsObj.getVmsPrjFlow(m_myIconKey)

            Call flowData.getMyChildrenNodeKey(m_myIconKey, childNodeCount, nodeList)

            ' childNodeCount is the number of child keys filled into nodeList, and each of
            ' those child icons has its result forgotten.
            For cnt = 0 To childNodeCount - 1


                Call m_vmsObj.forgetVdmNodeResult(nodeList(cnt))


            Next

            '結果辞書内の削除
            For Each node In target
                ' Stored scripts and parameters are dropped for each deleted result, looked up by
                ' name.
                info = getDataInfoFromTreeNode(name2OutputDataInfo, node)
                '結果内容削除
                If result2SnG.Contains(info.Name) = True Then
                    result2SnG.Remove(info.Name)
                End If
            Next

            '削除用辞書内の削除
            For cnt = 0 To target.Count - 1
                ' This dictionary is keyed by the DataInfo object itself, not by its name.
                info = getDataInfoFromTreeNode(name2OutputDataInfo, target(cnt))
                If Not info Is Nothing Then
                    If dataInfo2DeleteScript.Contains(info) = True Then
                        dataInfo2DeleteScript.Remove(info)
                    End If
                End If
            Next

            ' The loops above find each node's DataInfo through name2OutputDataInfo, so its
            ' entries are removed last.
            For Each node In target
                info = getDataInfoFromTreeNode(name2OutputDataInfo, node)
                name2OutputDataInfo.Remove(info.Name)
            Next

            ' Only the last slot, the node the user chose, is passed to DeleteNode; its
            ' descendants are not passed separately.
            m_dataTree.DeleteNode(target(target.Count - 1))

        Catch ex As Exception

            ' Display rows are restored only when they had been removed, rebuilt as name to
            ' DataPath pairs in target order.
            If success = True Then
                Dim addedOutputData2 As New OrderedDictionary
                For cnt = 0 To target.Count - 1
                    info = getDataInfoFromTreeNode(name2OutputDataInfo, target(cnt))
                    addedOutputData2.Add(info.Name, info.DataPath)
                Next

                addDisplayGv2(addedOutputData2)

            End If

            Exit Function
        End Try

        remakeIfo = True

        Return True

    End Function

    ''' <summary>
    ''' 再現ボタンがおされた時の処理
    ''' </summary>
    ''' <param name="confirm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function replayParameter(Optional ByVal confirm As Boolean = True) As Boolean
        ' A No answer and a result without parameters return True; a failed setParameter or an
        ' exception (no stored entry, an invalid tab number) returns False.
        replayParameter = False

        Dim variableLeft As String
        Dim variableRight As String

        Dim paramText As String = String.Empty
        Dim paramSR As System.IO.StringReader = Nothing
        Dim paramLine As String

        Try
            Dim resultName As String
            Dim messageStr As String
            resultName = ActiveDataInfo.Name

            If confirm = True Then
                messageStr = resultName & " の実行パラメータを再現しますか？"
                If MsgBoxQueModal(messageStr) = vbNo Then Return True
            End If
            'パラメータ取得
            paramText = result2SnG.Item(resultName)(1)

            'パラメータがない場合は抜ける
            If paramText Is String.Empty Then Exit Try
            If m_dataTree(ActiveDataInfo.Node) IsNot Nothing AndAlso m_dataTree(ActiveDataInfo.Node) IsNot m_dataTree.SelectedNode Then
                m_dataTree.SelectedNode = m_dataTree(ActiveDataInfo.Node)
            End If

            '２．再現
            paramSR = New System.IO.StringReader(paramText)
            Dim targetTab As Integer

            ' Only the first line whose left side is 操作 matters, and its right side is the 1-based
            ' tab number, so 操作=2 selects tab index 1.
            Do
                paramLine = paramSR.ReadLine
                If paramLine Is Nothing Then Exit Do

                variableLeft = Nothing
                variableRight = Nothing

                Call getBothSides(paramLine, variableLeft, variableRight, "=")
                If StrComp(variableLeft, "操作", CompareMethod.Binary) = 0 Then
                    targetTab = CInt(variableRight)
                    Exit Do
                End If

            Loop
            'tabIndexを設定するとタブが切りかわるので常に設定する
            TabControl.SelectedIndex = targetTab - 1
            ' If selecting the index did not already make the chosen tab active, ChangeActiveTab
            ' switches to it.
            If TabControl.SelectedIndex <> m_activeTab.TabIndex Then
                ChangeActiveTab(targetTab - 1)
            End If

            ' The whole parameter text goes to the active tab, not just the 操作 line.
            If m_activeTab.setParameter(paramText) = False Then Return False

        Catch ex As Exception
            Return False
        Finally
            If paramSR IsNot Nothing Then paramSR.Close()
        End Try
        Return True

    End Function

    ''' <summary>
    ''' ビューからテーブルを作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function changeViewToTable() As Boolean

        Dim createTable As String = Nothing
        Dim sNameR As String = Nothing

        ' The stored create script carries its SQL between these two markers.
        Const beginStr As String = "createSQL=#begin"
        Const endStr As String = "#end;"
        Dim selectSQL As String
        Dim endIndexOfSelect As Integer
        Dim asSelectPos As Integer
        Dim startIndexOfSelect As Integer

        'テーブル、インデックス削除文、作成文生成
        Dim tblName As String
        Dim viewQuery As String
        Dim sqlCode As String

        'ビューを削除する
        Dim deleteTable(0) As String

        ' Converts the active view result into a table. It rewrites the stored create script,
        ' drops the view and runs the new script. If the run fails, the stored script is run again
        ' to make the view back. Returns False when no script is stored or any step fails.
        Try
            'sNameを入力する、作成文を取り出す
            For Each sNameR In result2SnG.Keys
                ' Only the key equal to the name is taken, as in deleteData.
                If StrComp(sNameR, ActiveDataInfo.Name) = 0 Then
                    ' After Exit For, sNameR still holds the matched key, which later lines use to
                    ' read and update the stored script.
                    createTable = result2SnG.Item(sNameR)(0)
                    Exit For
                End If
            Next

            If createTable = "" Then
                Return False
            End If

            tblName = getResultName(ActiveDataInfo.Name)

            ' Throughout the script, the text getDeleteTableScript gives for flag 1 is replaced by
            ' the text it gives for flag 0.
            Dim deleteTableString = m_dbScript.getDeleteTableScript(tblName, 1)
            Dim deleteViewString = m_dbScript.getDeleteTableScript(tblName, 0)
            createTable = createTable.Replace(deleteTableString, deleteViewString)

            ' InStr is 1-based, so adding the marker length gives a 0-based index one past the
            ' character after the marker. With the marker at the very start, InStr gives 1, the
            ' start is 17, and the character at index 16 is skipped. The length is set so the
            ' slice ends just before the last #end;.
            startIndexOfSelect = InStr(createTable, beginStr) + beginStr.Length()

            endIndexOfSelect = InStrRev(createTable, endStr)

            selectSQL = createTable.Substring(startIndexOfSelect, endIndexOfSelect - startIndexOfSelect - 1)


            'as以降のselect文を取り出す
            asSelectPos = InStr(selectSQL, "as select")

            'sql文作成
            viewQuery = selectSQL.Substring(asSelectPos + "as".Length())

            ' InStr gives the 1-based position of "as select", so skipping "as" and one more
            ' character lands on "select". In "create x as select a" the match is at 10 and the
            ' query becomes "select a". The table script built from it then replaces the original
            ' slice in the full script.
            sqlCode = m_dbScript.getCreateTableScript(getResultName(ActiveDataInfo.Name), viewQuery, 0, True)

            createTable = createTable.Replace(selectSQL, sqlCode)

            'テーブル作成
            Dim fName As String = m_vmsObj.getOneTempFile()

            ' The script is written with SJISencode to a temp file, since runMyScript takes a file
            ' name.
            My.Computer.FileSystem.WriteAllText(fName, createTable, False, SJISencode)

            deleteTable(0) = ActiveDataInfo.DataPath
            ' The view leaves the display and is dropped only once its table script is written.
            If deleteDisplayGv2(deleteTable) = False Then Return False

            If m_dbScript.deleteView(ActiveDataInfo, Nothing) = False Then Return False

            'フォームへ追加
            Dim addedOutputData As New OrderedDictionary
            addedOutputData.Add(ActiveDataInfo.Name, ActiveDataInfo.DataPath)

            If m_vmsObj.runMyScript(fName, myName) = False Then
                ' The stored script makes the view again, and it goes back to the display.
                My.Computer.FileSystem.WriteAllText(fName, result2SnG.Item(sNameR)(0), False, SJISencode)
                m_vmsObj.runMyScript(fName, myName)
                addDisplayGv2(addedOutputData)
                Return False
            End If

            addDisplayGv2(addedOutputData)

            ' The stored script becomes the table version only after the run succeeds, so a failed
            ' run leaves the view script in place.
            result2SnG.Item(sNameR)(0) = createTable

            '種類変更
            ActiveDataInfo.Type = DataType.IsTable
            m_dataTree.setIsTable()

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Private Function getNewDatainfoName(ByVal id As String, ByVal oldName As String) As String

        ' Swaps the part between the first and last dot for id: "a.12.b" with id "7" becomes
        ' "a.7.b", and in "a.b.c.d" the part "b.c" is replaced. Every occurrence of the dotted
        ' part changes. A name with one dot or none comes back as is, because both indexes are
        ' then equal.
        getNewDatainfoName = ""

        Dim firstDot As Integer
        Dim lastDot As Integer
        Dim currentId As String
        Dim newName As String

        firstDot = oldName.IndexOf(".")
        lastDot = oldName.LastIndexOf(".")

        '１つしかなかったらreturn
        If firstDot = lastDot Then Return oldName

        currentId = oldName.Substring(firstDot + 1, lastDot - firstDot - 1)
        newName = oldName.Replace("." & currentId & ".", "." & id & ".")

        Return newName

    End Function

    Private Function getDBReplaceScript(ByVal tblList() As String, ByRef scriptList() As String) As Boolean
        ' Fills scriptList with three search strings per table, in table order. With two tables
        ' the list has six entries, and the second table's entries sit at indices 3 to 5.
        getDBReplaceScript = False

        '成分数、結果名、表名
        Const scriptLen = 3
        ReDim scriptList(tblList.Length * scriptLen - 1)

        Dim tblVar As String
        Dim index = 0

        For cnt = 0 To tblList.Length - 1
            '結果名
            tblVar = getResultName(tblList(cnt))

            'tblVarに完全に一致する文字列
            scriptList(index) = " from " & tblVar & " "

            'tblVarで始まる文字列
            scriptList(index + 1) = tblVar & ".*"

            'tblVarで終わる文字列
            scriptList(index + 2) = "(select @i:=0) as dummy," & tblVar

            index = index + scriptLen
        Next

    End Function

    Private Function changeLineForRunForR(ByVal line As String, _
                                          Optional ByVal rightChange As Boolean = True) As String


        ' Rewrites one R assignment whose left side is exactly RinputName. It splits on "<-", or
        ' on "=" if that fails, and rebuilds the line with "<-". Any other line, and any line that
        ' raises an error, comes back unchanged.
        Dim rLine As String

        Dim replaceName As String = Nothing
        Dim lName As String = Nothing
        Dim rName As String = Nothing

        Dim num As Integer
        Dim tmp As String

        Dim info As DataInfo = Nothing
        rLine = line

        Try
            '"<-"で分割
            Call getBothSides(line, lName, rName, "<-")
            lName = lName.Trim
            rName = rName.Trim

            If Not getBothSides(line, lName, rName, "<-") Then
                '"="で分割
                If Not getBothSides(line, lName, rName, "=") Then
                    Return line
                End If
            End If

            lName = lName.Trim
            rName = rName.Trim

            If StrComp(lName, RinputName) = 0 Then

                'rNameがrname1
                If InStr(rName, RinputName) > 0 Then
                    'rNameがrname1~n
                    '~が空かチェック,nを取得
                    tmp = Replace(rName, RinputName, "")
                    If tmp = "" Then
                        tmp = "1"
                    End If

                    num = CInt(tmp) - 1
                    info = DirectCast(name2InputDataInfo.Item(num), DataInfo)

                    replaceName = info.RName

                ElseIf InStr(rName, ROrgInputName) > 0 Then

                    '~が空かチェック,nを取得
                    tmp = Replace(rName, ROrgInputName, "")
                    If tmp = "" Then
                        tmp = "1"
                    End If

                    num = CInt(tmp) - 1
                    info = DirectCast(name2InputDataInfo.Item(num), DataInfo)

                    replaceName = info.RName

                ElseIf rightChange = True Then
                    replaceName = "vrp" & CurrRID.ToString & "[[" & quote(rName) & "]]" & ""
                Else
                    replaceName = rName
                End If

                rLine = lName & " <- " & replaceName

            End If
        Catch ex As Exception
            Return line
        End Try

        Return rLine

    End Function

    Private Function changeScriptForRunForR(ByVal script As String) As String
        ' Passes each line through changeLineForRunForR with rightChange False and ends each kept
        ' line with vbNewLine. Lines that assign RinputName to ROrgInputName, either one
        ' optionally followed by digits, are dropped. An empty script gives Nothing, and an error
        ' returns the script unchanged.
        Dim chrScript As String = Nothing
        Dim sTr As String

        Dim sr As System.IO.StringReader = Nothing

        Try
            sr = New System.IO.StringReader(script)
            Do Until sr.Peek() < 0
                sTr = sr.ReadLine()

                If System.Text.RegularExpressions.Regex.IsMatch(sTr, "^" & ROrgInputName & "(|[0-9]*) <- " & RinputName & "(|[0-9]*)$") Then
                Else
                    sTr = changeLineForRunForR(sTr, False)

                    chrScript = chrScript & sTr & vbNewLine
                End If
            Loop
        Catch ex As Exception
            Return script
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

        Return chrScript

    End Function

#End Region

End Class
