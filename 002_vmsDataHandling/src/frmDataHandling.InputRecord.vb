' Builds the form's input bookkeeping and merges the scripts stored per result into one script.
' recordInputFile reads the parent icons and gives duplicate captions unique names. It allows at
' most one database input, detected either from the project flow or, through IsDBImportData, from
' a marker CSV. It then checks data types against R mode and fills name2InputDataInfo with one
' DataInfo per file, per selected table or per R data frame. getMergedIfoScript later joins a
' header, optional database and output-folder lines, R input aliases, every script in result2SnG,
' the delete scripts and a footer; getMergedIfoScriptByOne renames input references so they match
' the numbering of name2InputDataInfo. resetParam empties these shared collections so they can be
' rebuilt.
Imports System.Collections.Specialized
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.ControlChars
Imports BDMCommon.BDMModCommon
Imports BDMCommon.VAPCommon


Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one cleaned copy of script to mergedScript. Commented dump_to_file( and def={ lines
    ''' are dropped, outputFolder1 assignments are rewritten, and ifoInputName is renamed after a
    ''' read_file line has been seen. The text is appended only at the end, so an exception leaves
    ''' mergedScript as it was and the function returns False.
    ''' </summary>
    Private Function getMergedIfoScriptByOne(ByVal script As String, _
               ByRef mergedScript As String) As Boolean

        ' Stays False unless the whole Try block finishes.
        getMergedIfoScriptByOne = False
        Dim srPlace As StringReader = Nothing
        Try
            Dim lineStr As String
            Dim tmpScript As String = Nothing
            Dim nameR As String = Nothing
            Dim resName As String = Nothing
            Dim index As Integer
            Dim r As Integer
            Dim q As Integer

            srPlace = New StringReader(script)
            Do
                lineStr = srPlace.ReadLine
                ' Reading stops at the end of the script only; a blank line is merged as it is.
                If lineStr Is Nothing Then Exit Do

                ' Lines that contain read_file are never copied into the merged script. They only
                ' set nameR and resName, which the lines after them use to rename input
                ' references.
                If InStr(1, lineStr, "read_file") > 0 Then

                    ' q and r are the first two double quotes, and nameR is the text between them.
                    ' Example: read_file("C:\w\vdmNode3.out.vdt") gives nameR =
                    ' C:\w\vdmNode3.out.vdt. Without two quotes, Mid gets a negative length and
                    ' throws, so the merge fails.
                    q = InStr(1, lineStr, Chr(34))
                    r = InStr(q + 1, lineStr, Chr(34))
                    nameR = Mid(lineStr, q + 1, r - q - 1)

                    ' Inputs are searched first and outputs only when the path is not an input, so
                    ' resName comes from whichever collection holds the data.
                    index = getNameFromDataPath(nameR, Me.name2InputDataInfo, resName)
                    If index < 0 Then index = getNameFromDataPath(nameR, Me.name2OutputDataInfo, resName)
                Else
                    ' InStrRev only tests whether "//" appears anywhere in the line; both
                    ' conditions are always evaluated.
                    If InStr(1, lineStr, "dump_to_file(") > 0 And InStrRev(lineStr, "//") > 0 Then
                        Continue Do
                    End If

                    ' Example: outputFolder1 = "C:\out\res1"; // becomes a paste of the
                    ' outputFolder variable, a backslash and res1 passed through quote. The text
                    ' taken is what lies between the last backslash and the last quote-semicolon;
                    ' if there is no quote-semicolon, Substring throws. The outputFolder variable
                    ' is the one getMergedIfoScript writes when existBDOutput is true.
                    If InStr(1, lineStr, "outputFolder1 = ") > 0 And InStrRev(lineStr, "//") > 0 Then 'Start 20091020
                        Dim scriptLast As String
                        scriptLast = lineStr.Substring(lineStr.LastIndexOf("\") + 1, lineStr.LastIndexOf(""";") - lineStr.LastIndexOf("\") - 1)
                        lineStr = "outputFolder1 = paste(outputFolder, ""\"", " + quote(scriptLast) + ");"
                    End If
                    If InStr(1, lineStr, "def={") > 0 And InStrRev(lineStr, "//") > 0 Then
                        Continue Do
                    End If  'End 20091020
                    ' No renaming happens until a read_file line has set both names, and lines
                    ' using as.table keep their names.
                    If (nameR IsNot Nothing) And (resName IsNot Nothing) And InStr(lineStr, "as.table") = 0 Then
                        ' The lookup is repeated for every line and always uses the most recent
                        ' nameR.
                        index = getNameFromDataPath(nameR, Me.name2InputDataInfo, resName)
                        If index >= 0 Then
                            ' With several inputs the name gets a 1-based suffix matching the
                            ' aliases in getMergedIfoScript. Example: index 2 turns ifoInputName
                            ' into ifoInputName3. With a single input the name is left unchanged.
                            If name2InputDataInfo.Count > 1 Then
                                lineStr = Replace(lineStr, ifoInputName, ifoInputName + (index + 1).ToString)
                            End If

                        Else
                            ' Data that is not among the inputs (found among the outputs or not at
                            ' all) is referred to by resName from the last read_file lookup.
                            lineStr = Replace(lineStr, ifoInputName, resName)
                        End If

                    End If

                    ' tmpScript starts as Nothing, which VB concatenation treats as an empty
                    ' string.
                    tmpScript = tmpScript + lineStr + vbCrLf
                End If
            Loop

            mergedScript = mergedScript + tmpScript + vbCrLf

        Catch ex As System.Exception
            Return False
        Finally
            If srPlace IsNot Nothing Then
                srPlace.Close()
            End If
        End Try

        getMergedIfoScriptByOne = True
    End Function

    ''' <summary>
    ''' Replaces mergedScript with the full script. The order is: header, optional database
    ''' definition, optional outputFolder line, R aliases, each stored script, delete scripts,
    ''' footer. If any single merge fails, mergedScript is set to Nothing and False is returned.
    ''' </summary>
    Private Function getMergedIfoScript(ByRef mergedScript As String) As Boolean

        getMergedIfoScript = False
        Try
            mergedScript = ifoScriptSt + vbCrLf

            ' The database definition comes before the merged scripts so that the scripts can use
            ' it.
            If existDBOutput() Then
                mergedScript = mergedScript + m_dbScript.getDefScript(True) + vbCrLf + vbCrLf
            End If

            ' Defines outputFolder from the script environment, with BigDataProperty.OutputFolder
            ' as the fallback argument. The rewritten outputFolder1 lines depend on it.
            If existBDOutput() Then
                mergedScript = mergedScript + "outputFolder=get_scr_env(""outputFolder""," + _
                               quote(BigDataProperty.OutputFolder) + ");" + vbCrLf
            End If

            Dim index As Integer
            ' Example: three inputs give ROrgInputName1 <- RinputName1 through ROrgInputName3 <-
            ' RinputName3, using the same numbering as the renaming in the merge functions.
            If RModCommon.isForR Then
                If name2InputDataInfo.Count > 1 Then
                    For index = 1 To name2InputDataInfo.Count
                        mergedScript = (mergedScript + ROrgInputName + index.ToString + _
                                        " <- " + RinputName + index.ToString + vbCrLf)
                    Next
                Else
                    mergedScript = mergedScript + ROrgInputName + " <- " + RinputName + vbCrLf
                End If
                mergedScript = mergedScript + vbCrLf
            End If

            Dim scriptPair As String()
            ' Only the first element of each stored pair is merged.
            For Each scriptPair In result2SnG.Values
                If RModCommon.isForR Then
                    ' In R mode the R variant does the merge, and Continue For skips the plain
                    ' merge below.
                    If getMergedIfoScriptByOneForR(scriptPair(0), mergedScript) Then Continue For
                    mergedScript = Nothing
                    Exit Function
                End If
                If getMergedIfoScriptByOne(scriptPair(0), mergedScript) Then Continue For

                mergedScript = Nothing
                Exit Function
            Next

            mergedScript = deleteEndDelm(mergedScript, vbCrLf)

            ' Each delete script is placed between line breaks, after every merged script and
            ' before ifoScriptEd.
            For index = 0 To Me.dataInfo2DeleteScript.Count - 1
                mergedScript = mergedScript & (vbCrLf & Me.dataInfo2DeleteScript(index) & vbCrLf)
            Next

            mergedScript = mergedScript + ifoScriptEd + vbCrLf
        Catch ex As System.Exception
            Exit Function
        End Try

        getMergedIfoScript = True
    End Function

    ''' <summary>
    ''' Splits a data file name into the parent icon key and the data name. Example:
    ''' C:\t\vdmNode12.out.vdt gives key "12" and dataName "out". The key matches the iconKey
    ''' strings used in name2Key. A file name without a dot makes arryFilename(1) throw.
    ''' </summary>
    Private Sub getKeyNName(ByVal path As String, ByRef key As String, ByRef dataName As String)

        Dim FName As String = System.IO.Path.GetFileNameWithoutExtension(path)
        Dim arryFilename As String() = Split(FName, ".")
        key = Replace(arryFilename(0), "vdmNode", "")
        dataName = arryFilename(1)
    End Sub

    ''' <summary>
    ''' Decides whether path holds database-import settings by having the VMS object dump the data
    ''' to a temporary CSV and reading it back. The first CSV line must be the marker pair; the
    ''' following key,value lines fill only the outputs whose keys appear, and the others keep the
    ''' caller's values. Any failure returns False.
    ''' </summary>
    Private Function IsDBImportData(ByVal path As String, ByVal idx As Integer, _
                                        ByRef dsn As String, ByRef uid As String, _
                                        ByRef pswd As String, ByRef driver As String) As Boolean

        Dim sr As System.IO.StreamReader = Nothing
        Dim line As String = Nothing
        Dim key As String = Nothing
        Dim value As String = Nothing

        IsDBImportData = False
        Try

            If Not System.IO.File.Exists(path) Then Exit Function

            ' Create outputData file Name
            Dim outputDataCSV As String = modCommon.m_vmsObj.getOneTempFile & ".csv"

            Dim scriptEx As String = modCommon.m_vmsObj.getOneTempFile

            ' The XElement only serves to join text. Its Value is the two-line script result =
            ' read_file("path"); dump_to_file(result, "csv"), with the two paths inserted.
            Dim scriptApp As New System.Xml.Linq.XElement("VAPScript")
            scriptApp.Add(ControlChars.Lf + "result = read_file( """)
            scriptApp.Add(path)
            scriptApp.Add(""" );" + ControlChars.Lf + "dump_to_file(result, """)
            scriptApp.Add(outputDataCSV)
            scriptApp.Add(""" );" + ControlChars.Lf)

            ' The script is written with SJISencode, the same encoding used to read the CSV back.
            My.Computer.FileSystem.WriteAllText(scriptEx, scriptApp.Value, False, SJISencode)
            If Not (modCommon.m_vmsObj.runMyScript(scriptEx, myName)) Then Exit Function

            If Not System.IO.File.Exists(outputDataCSV) Then Exit Function

            Dim enc As New Encryption.Encryption
            sr = New System.IO.StreamReader(outputDataCSV, SJISencode)
            line = sr.ReadLine()
            getBothSides(line, key, value, ",")

            ' The keys below are the Japanese labels for data source, user name, encrypted
            ' password and driver name. The password is decrypted before it is returned.
            If key = "VAPDBImportKey" And value = "VAPDBImportValue" Then
                IsDBImportData = True
                Do While (sr.Peek() >= 0)
                    line = sr.ReadLine()
                    getBothSides(line, key, value, ",")
                    If key = "データソース" Then
                        dsn = value
                    ElseIf key = "ユーザ名" Then
                        uid = value
                    ElseIf key = "暗号化パスワード" Then
                        pswd = value
                        pswd = enc.Decrypt(pswd)
                    ElseIf key = "ドライバ名" Then
                        driver = value
                    End If
                Loop
            End If
        Catch ex As System.Exception
            IsDBImportData = False
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills name2InputDataInfo from the parent icons and returns False on any failure. When
    ''' tblSelect is False and no output vdt exists, the table-selection dialog is shown; otherwise
    ''' loadInfoMainDBTbl restores the tables. Cancelling the dialog sets m_DBCancelPushed.
    ''' </summary>
    Private Function recordInputFile(ByVal tblSelect As Boolean) As Boolean

        Dim parentCount As Short
        Dim iconKey As Short
        Dim inputCount As Short
        Dim addonCaption As String = ""
        Dim dataPath As String = ""
        Dim dataRName As String = ""
        Dim inputType As DataType
        Dim i As Integer = 0
        Dim nameIndex As Integer = 0
        Dim entryCount As Integer = 0
        Dim isTableType As Boolean = False
        Dim keyList() As Short = New Short() {}

        Dim numOfDBIn As Integer = 0
        Dim serverName As String
        Dim databaseName As String
        Dim UID As String
        Dim captionCount As Integer
        Dim j As Integer
        Dim caption2Count As Hashtable
        Dim inputDataNames() As String
        Dim nameExisted As String
        Dim name2Key As OrderedDictionary
        Dim parentCaption As String = ""
        Dim inputKey As String
        Dim inputName As String = ""
        Dim inputDataInfo As DataInfo()
        Dim prjFlow As Object

        ''
        Dim lstRResults As Long
        Dim colResults() As Integer = New Integer(0) {}
        Dim partInfo As String() = New String() {}
        Dim arrEachPartValid As Boolean() = Nothing
        Dim indexOfResult As Integer
        ''
        recordInputFile = False

        Try
            m_vmsObj.getMyParentIconKey(m_myIconKey, parentCount, keyList)

            prjFlow = m_vmsObj.getVmsPrjFlow(m_myIconKey)
            ' get dataPath
            ReDim inputDataNames(0)
            ' inputCount and inputDataNames come back by reference. ReDim Preserve with an
            ' inputCount of 0 gives an empty array.
            m_vmsObj.getAddonCurrentInfo(m_myIconKey, inputCount, inputDataNames, addonCaption)
            ' The array is trimmed or extended to exactly inputCount entries.
            ReDim Preserve inputDataNames(inputCount - 1)

            caption2Count = New Hashtable
            name2Key = New OrderedDictionary
            ' Each parent is paired with inputDataNames at the same position.
            For i = 0 To parentCount - 1 Step 1
                iconKey = keyList(i)
                parentCaption = m_vmsObj.getMyCaption(iconKey, True).ToString
                dataPath = ""
                databaseName = ""
                serverName = ""
                UID = ""

                ' Both ways of detecting a database add to one counter. A second database input
                ' stops with a message asking for at most one input data icon.
                If prjFlow.GetDatabaseInfo(DBtoken, iconKey, dataPath, databaseName, serverName, UID) Then
                    numOfDBIn = numOfDBIn + 1
                    If numOfDBIn > 1 Then
                        MsgBoxExclaModal("入力データアイコンは 1 つ以下にしてください。")
                        Exit Function
                    End If
                    m_dbScript.setInitialize(dataPath, databaseName, serverName, UID)
                    DBScriptFile = modCommon.m_vmsObj.getOneTempFile
                    DBTxtFile = modCommon.m_vmsObj.getOneTempFile
                End If

                ' IsDBImportData fills dataPath, databaseName, serverName and UID in that order,
                ' and setInitialize receives them in that order.
                If IsDBImportData(inputDataNames(i), i, dataPath, databaseName, serverName, UID) Then
                    numOfDBIn = numOfDBIn + 1
                    If numOfDBIn > 1 Then
                        MsgBoxExclaModal("入力データアイコンは 1 つ以下にしてください。")
                        Exit Function
                    End If
                    m_dbScript.setInitialize(dataPath, databaseName, serverName, UID)
                    DBScriptFile = modCommon.m_vmsObj.getOneTempFile
                    DBTxtFile = modCommon.m_vmsObj.getOneTempFile
                End If

                'Start 20091028
                If caption2Count.Contains(parentCaption) Then
                    captionCount = CInt(caption2Count(parentCaption))
                    captionCount = captionCount + 1
                    caption2Count(parentCaption) = captionCount

                    nameIndex = getIndexValueOrderedDictionary(parentCaption, name2Key)
                    If nameIndex >= 0 Then
                        nameExisted = CStr(name2Key.Keys(nameIndex))
                        name2Key.RemoveAt(nameIndex)
                        name2Key.Insert(nameIndex, nameExisted, (parentCaption + "(1)"))
                    End If
                    name2Key.Add(iconKey.ToString, (parentCaption & "(" & CStr(captionCount) & ")"))
                Else
                    captionCount = 1
                    caption2Count.Add(parentCaption, captionCount)
                    name2Key.Add(iconKey.ToString, parentCaption)
                End If
                'End 20091028
            Next

            If numOfDBIn > 0 Then
                If Not tblSelect And Not existOutputVdt(m_vmsObj) Then
                    If Me.frmTableSelection.ShowDialog(Me, m_dbScript, DBTblList) = Windows.Forms.DialogResult.OK Then
                        DBTblList = CType(Me.frmTableSelection.TableList, String())
                        DBName = Split(DBTblList(0), ".")(0)
                    Else
                        m_DBCancelPushed = True
                        Exit Function
                    End If
                ElseIf Not loadInfoMainDBTbl() Then
                    Exit Function
                End If
            End If
            ''
            If isForR And Not getRealVdtPath(prjFlow, inputDataNames) Then Exit Function

            If numOfDBIn > 0 Then
                ' The single database input expands into one entry per selected table, so it takes
                ' DBTblList.Length slots instead of one. Example: inputCount = 3 with 4 tables
                ' gives 3 + 4 - 1 = 6 entries, indexes 0 to 5.
                ReDim inputDataInfo(inputCount + DBTblList.Length - 1 - 1)
            Else
                ReDim inputDataInfo(inputCount - 1)
            End If

            ' dataType
            Dim msg As String = "Rデータは入力として受け付けられません。"
            Dim msg2 As String = "Rデータ以外は入力として受け付けられません。"
            ' This first pass only validates. Outside R mode, table inputs (including a Nothing
            ' path) are skipped and R data is rejected. In R mode, anything that is not R data is
            ' rejected.
            For i = 0 To inputCount - 1 Step 1
                dataPath = inputDataNames(i)

                If dataPath Is Nothing Then
                    inputType = DataType.IsTable
                ElseIf Not getTypeFromDataPath(dataPath, inputType) Then
                    Exit Function
                End If

                If inputType = DataType.IsTable Then
                    If Not isForR Then
                        Continue For
                    Else
                        MsgBoxExclaModal(msg2)
                        Exit Function
                    End If
                End If

                If isRData(m_vmsObj, dataPath, 0, 0) And Not isForR Then
                    MsgBoxExclaModal(msg)
                    Exit Function
                End If

                If Not isRData(m_vmsObj, dataPath, 0, 0) And isForR Then
                    MsgBoxExclaModal(msg2)
                    Exit Function
                End If
            Next
            If isForR Then

                ' The temporary files and the R server connection are set up only on the first
                ' call, while RScriptFile is still Nothing.
                If (RScriptFile Is Nothing) Then
                    RScriptFile = modCommon.m_vmsObj.getOneTempFile
                    RTxtFile = modCommon.m_vmsObj.getOneTempFile
                    If Not m_RUtils.setupRSrvCh() Then
                        VRPCore.VRPLog.file.errLn("setupRSrvCh failed")
                        Return False
                    End If
                    If Not m_RUtils.connected Then
                        If Not (m_RUtils.connectRServerAlways(m_vmsObj.systemCmd.ToString, _
                                                         m_vmsObj.systemUserRoot.ToString)) Then
                            MsgBox("[ERROR] Failed to connect to RServer", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If
                End If

                ' realizeRObjByVdt returns one entry per data frame: colResults holds the RID of
                ' the owning object and partInfo the part name. inputDataInfo is resized to this
                ' count and replaces the earlier sizing.
                If Not m_RUtils.realizeRObjByVdt(inputDataNames, lstRResults, _
                                colResults, partInfo, arrEachPartValid) Then
                    Exit Function
                End If
                ReDim inputDataInfo(partInfo.Length - 1)
            End If

            ' indexOfResult runs across all inputs. It is the slot in inputDataInfo and also the
            ' position in colResults and partInfo.
            indexOfResult = 0
            For i = 0 To inputCount - 1 Step 1
                dataPath = inputDataNames(i)
                If (dataPath) Is Nothing Then
                    inputType = DataType.IsTable
                ElseIf Not (getTypeFromDataPath(dataPath, inputType)) Then
                    Exit Function
                End If

                If inputType = DataType.IsTable Then
                    isTableType = True
                    entryCount = DBTblList.Length
                Else
                    dataRName = ""
                    inputKey = ""
                    ' The parent caption is looked up by the key found in the file name. Example:
                    ' vdmNode5.out.vdt under caption Sales gives Sales.out; when the data name
                    ' equals ifoInputName, it gives just Sales.
                    getKeyNName(dataPath, inputKey, dataRName)
                    addonCaption = CStr(name2Key(inputKey))
                    inputName = addonCaption
                    If StrComp(dataRName, ifoInputName) <> 0 Then
                        inputName = inputName + "." + dataRName
                    End If
                    entryCount = 1
                    If inputType = DataType.IsRData Then
                        ' One entry per data frame that realizeRObjByVdt listed for this input's
                        ' object (its RID); the entries of one input come together.
                        Dim rid As Integer
                        isRData(m_vmsObj, dataPath, 0, rid)
                        entryCount = 0
                        Do While indexOfResult + entryCount < colResults.Length AndAlso colResults(indexOfResult + entryCount) = rid
                            entryCount += 1
                        Loop
                    End If
                    isTableType = False
                End If

                ' A table input is turned into one temporary .vdt per selected table through
                ' makeResultVDT, and each table name becomes inputName.
                For j = 0 To entryCount - 1 Step 1
                    If isTableType Then
                        inputName = DBTblList(j)
                        dataPath = modCommon.m_vmsObj.getOneTempFile & ".vdt"
                        If Not makeResultVDT(inputName, DBTxtFile, DBScriptFile, dataPath, "DB") Then
                            Exit Function
                        End If
                    End If

                    If inputType = DataType.IsRData Then
                        ' R entries are named caption.part and refer to the R object vrp followed
                        ' by the RID. An entry that is not a data frame stops the recording.
                        inputName = addonCaption + "." + partInfo(indexOfResult).ToString
                        inputDataInfo(indexOfResult) = New DataInfo(inputName, True, _
                                                    dataPath, inputType, "vrp" + colResults(indexOfResult).ToString)
                        If Not isDataFrame(inputDataInfo(indexOfResult).RName) Then
                            Exit Function
                        End If
                    Else
                        inputDataInfo(indexOfResult) = New DataInfo(inputName, True, _
                                                    dataPath, inputType)
                    End If

                    inputDataInfo(indexOfResult).FullName = inputName
                    inputDataInfo(indexOfResult).ExistVdt = False

                    ' A table's type comes from the database script's kind for that table, not
                    ' from the file.
                    If inputType = DataType.IsTable Then
                        If Not m_dbScript.getKind(inputName, inputType) Then
                            Exit Function
                        End If
                        inputDataInfo(indexOfResult).Type = inputType
                    End If
                    ' Entries are added without clearing first; resetParam(True) is what empties
                    ' this collection.
                    name2InputDataInfo.Add(inputName, inputDataInfo(indexOfResult))
                    indexOfResult = indexOfResult + 1
                Next
                isTableType = False
            Next
        Catch ex As System.Exception
            Exit Function
        End Try

        recordInputFile = True
    End Function

    ''' <summary>
    ''' With initNode True, the whole tree and the inputs are reset. With False, the inputs and root
    ''' nodes are kept and only the child nodes are reset. Outputs, stored scripts and delete
    ''' scripts are cleared in both cases.
    ''' </summary>
    Private Sub resetParam(ByVal initNode As Boolean)
        If initNode Then
            m_dataTree.reset()
            name2InputDataInfo.Clear()
        Else
            m_dataTree.resetChildNodes()
        End If
        name2OutputDataInfo.Clear()
        result2SnG.Clear()
        dataInfo2DeleteScript.Clear()
    End Sub

    ''' <summary>
    ''' Maps tab indexes 0 to 4 to their panels; any other index leaves m_activeTab unchanged.
    ''' </summary>
    Private Sub ChangeActiveTab(ByVal idx As Integer)
        Select Case idx
            Case 0
                m_activeTab = m_rowSelection
            Case 1
                m_activeTab = m_colSelection
            Case 2
                m_activeTab = m_colAddition
            Case 3
                m_activeTab = m_aggregate
            Case 4
                m_activeTab = m_datetimeProc
        End Select
    End Sub

    ''' <summary>
    ''' Passes the message on to the VMS object.
    ''' </summary>
    Private Sub printMsgToVMS(ByVal msg As String)

        m_vmsObj.printMsgToVMS(msg)
    End Sub

End Class
