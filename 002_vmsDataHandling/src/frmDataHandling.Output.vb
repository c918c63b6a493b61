' Prepares the run's input and output names and renames the info files to match, drives the
' external data and graph viewer, runs the active script, and classifies data files and rewrites R
' scripts. changeOutput takes a result name from the first visible output that has a vdt, passes
' the input and output name lists to CallSetIO, then copies each output's data into the vdt slot
' that m_vmsObj returns. displayGv2 starts the viewer once and reads its frame id back from a lock
' file. Later add, delete, select and close requests each write an XML command file carrying that
' frame id and start the viewer executable again with --exec. gv2 and gv2FrameId are shared by
' these methods, so the other viewer methods send nothing until displayGv2 has succeeded.
Option Strict Off
Option Explicit On
Imports System.Collections.Specialized
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO
Imports VRPCore.Common
Imports RServCommon

Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    '##20100623 Sta not R
    '##20100623 End

#Region "前回終了通知の出力先ファイル"
    ''' <summary>
    ''' Returns False on any exception, or when CallSetIO, makeResultOK or makeRDataFile fails, and
    ''' True otherwise. With setInfoFile False the info files stay where they are, but the I/O lists
    ''' are still set and the output data is still copied.
    ''' </summary>
    Private Function changeOutput(Optional ByVal setInfoFile As Boolean = True) As Boolean
        Dim destFile As String
        Dim myInfoFile As String
        Dim inputs(), outputs() As String
        Dim numOfIn, numOfOut, iIndex As Integer
        Dim info As DataInfo
        Dim srcInfo As FileInfo
        Dim dstInfo As FileInfo
        Dim tmpStr As String

        tmpStr = Nothing
        changeOutput = False

        Try

            '出力データを見て、vdtファイル名を切り替える　もし、出力無しならば従来どおり
            'どれか1つでも、vdtファイルがあれば通常
            For iIndex = 0 To name2OutputDataInfo.Count - 1
                ' Only the first visible output with a vdt names the result: a key "sales.csv"
                ' gives tmpStr "sales_csv". If no output qualifies, tmpStr stays Nothing, and that
                ' selects the DB or noName branch below.
                info = name2OutputDataInfo(iIndex)
                If info.Visible And info.ExistVdt Then
                    tmpStr = Replace(name2OutputDataInfo.Keys(iIndex), ".", "_")
                    Exit For
                End If
            Next

            '入力データは、表(DB,VAPImport)以外のもので、ファイルとして存在するものに一時ファイル名を渡す
            numOfIn = name2InputDataInfo.Count
            ' One more slot than the count is allocated. The ReDim Preserve after the loop trims
            ' the array to the filled slots plus one.
            ReDim inputs(numOfIn)

            iIndex = 0
            For curIdx As Integer = 0 To numOfIn - 1
                info = name2InputDataInfo.Item(curIdx)
                ' Tables and views get no name and do not advance iIndex, so the suffixes count
                ' only file inputs: with inputs table, file, file the two names end in 1 and 2.
                ' When the dictionary holds a single input, the bare name is used.
                If info.Type = DataType.IsTable Or info.Type = DataType.IsView Then
                    Continue For
                End If
                If (isForR) Then
                    inputs(iIndex) = RinputName
                    If numOfIn > 1 Then
                        inputs(iIndex) = _
                        inputs(iIndex) & (iIndex + 1).ToString
                    End If
                Else
                    inputs(iIndex) = ifoInputName
                    If numOfIn > 1 Then
                        inputs(iIndex) = _
                        inputs(iIndex) & (iIndex + 1).ToString
                    End If
                End If
                iIndex += 1
            Next

            ' numOfIn now counts only the named file inputs that are passed to CallSetIO.
            numOfIn = iIndex
            ReDim Preserve inputs(iIndex)

            '出力は、表(DB,VAPImport)以外のもので、１つ以上選択されているものを渡す
            If Not tmpStr Is Nothing Then
                numOfOut = name2OutputDataInfo.Count
                ReDim outputs(numOfOut)
                iIndex = 0
                For curIdx As Integer = 0 To numOfOut - 1
                    info = name2OutputDataInfo.Item(curIdx)
                    If Not info.Visible Then
                        Continue For
                    End If
                    If Not info.ExistVdt Then
                        Continue For
                    End If
                    ' Output names are the dictionary keys with dots turned into underscores, kept
                    ' in dictionary order, for the visible outputs that have a vdt.
                    outputs(iIndex) = New String(CType(name2OutputDataInfo.Keys(curIdx), Char()))
                    outputs(iIndex) = Replace(outputs(iIndex), ".", "_")
                    iIndex += 1
                Next
                numOfOut = iIndex
                ReDim Preserve outputs(iIndex)

            ElseIf Me.makeVdtForDB Then
                numOfOut = 1
                ReDim outputs(numOfOut)
                outputs(0) = "result"
            Else
                numOfOut = 0
                ReDim outputs(numOfOut)
                outputs(0) = Nothing
            End If

            '統合スクリプト実行用の情報ファイルの更新
            If setInfoFile = True Then
                ' With no outputs at all, the three info files are deleted instead of renamed.
                If name2OutputDataInfo.Count = 0 Then
                    File.Delete(ifoFile)
                    File.Delete(ifoSptFile)
                    File.Delete(ifoGUIFile)
                Else
                    ' The five files renamed together are the ifo file, its Data, Spt and GUI
                    ' companions, and the .actInfo file beside it with the same base name.
                    Dim myInfoFileList() As String = {ifoFile, ifoFile & "Data", ifoFile & "Spt", ifoFile & "GUI", _
                                                      Path.GetDirectoryName(ifoFile) & "\" & _
                                                      Path.GetFileNameWithoutExtension(ifoFile) & ".actInfo"}
                    For Each myInfoFile In myInfoFileList
                        If tmpStr Is Nothing Then
                            If outputs(0) Is Nothing Then
                                destFile = changeFileResultName(myInfoFile, "noName")
                            Else
                                destFile = changeFileResultName(myInfoFile, outputs(0))
                            End If
                        Else
                            destFile = changeFileResultName(myInfoFile, tmpStr)
                        End If
                        srcInfo = New FileInfo(myInfoFile)
                        dstInfo = New FileInfo(destFile)
                        ' Nothing is moved when the new name equals the current file name.
                        If (0 = StrComp(srcInfo.DirectoryName, srcInfo.DirectoryName) And _
                            0 = StrComp(srcInfo.Name, dstInfo.Name)) Then
                            Continue For
                        End If
                        If File.Exists(myInfoFile) Then
                            ' The move overwrites an existing destination; a source that is not
                            ' there is skipped.
                            My.Computer.FileSystem.MoveFile(myInfoFile, destFile, True)
                        End If
                    Next
                End If
            End If

            ' A CallSetIO failure returns False after the info files have already been renamed.
            If CallSetIO(numOfIn, inputs, numOfOut, outputs) = False Then
                Exit Function
            End If


            ' In the DB result case, makeResultOK checks the first vdt slot and the method returns
            ' True without running the copy loop.
            If tmpStr Is Nothing And Me.makeVdtForDB Then
                Dim resultFile As String
                resultFile = m_vmsObj.getOutputVdtFile(0)
                If makeResultOK(resultFile) = False Then
                    Exit Function
                End If
                changeOutput = True
                Exit Function
            Else

                If numOfOut = 0 Then
                    Dim srcFile As String
                    Dim dstFile As String
                    srcFile = m_vmsObj.getMyInfoFile
                    ' With no outputs, the run's own info file is renamed to the noName form: for
                    ' icon key 5, "...vdmNode5.a.b.ifo" becomes "...vdmNode5.noName.ifo". If a
                    ' noName file already exists, it is kept and the rename is skipped.
                    dstFile = Regex.Replace(srcFile, "vdmNode" & CStr(Me.m_myIconKey) & "\..*\.ifo$", "vdmNode" & CStr(Me.m_myIconKey) & ".noName.ifo")
                    If File.Exists(srcFile) And File.Exists(dstFile) = False Then
                        File.Move(srcFile, dstFile)
                    End If
                End If

                ' iIndex advances for each output counted in outputs above (visible, with a vdt),
                ' also when its file is not there to copy, and it picks the vdt slot from
                ' getOutputVdtFile.
                iIndex = 0
                For curIdx As Integer = 0 To name2OutputDataInfo.Count - 1

                    info = name2OutputDataInfo.Item(curIdx)
                    ' A hidden output with a vdt has its data file deleted and its DataPath
                    ' cleared, and it takes no vdt slot.
                    If Not info.Visible Then
                        If Not info.ExistVdt Then
                            Continue For
                        End If

                        If info.DataPath Is Nothing Then
                            Continue For
                        End If

                        If Not File.Exists(info.DataPath) Then
                            Continue For
                        End If
                        File.Delete(info.DataPath)
                        info.DataPath = Nothing
                        Continue For
                    End If

                    If Not info.ExistVdt Then
                        Continue For
                    End If

                    If Not File.Exists(info.DataPath) Then
                        iIndex += 1
                        Continue For
                    End If


                    myInfoFile = m_vmsObj.getOutputVdtFile(iIndex)
                    iIndex += 1
                    Dim srcInfo2 As New FileInfo(info.DataPath)
                    Dim dstInfo2 As New FileInfo(myInfoFile)
                    ' Copying is skipped when the source and target are the same file; otherwise
                    ' the target is overwritten.
                    If (0 <> StrComp(srcInfo2.DirectoryName, dstInfo2.DirectoryName) Or _
                           0 <> StrComp(srcInfo2.Name, dstInfo2.Name)) Then
                        My.Computer.FileSystem.CopyFile(info.DataPath, myInfoFile, True)
                    End If

                    ' R data outputs also get a file at the slot's path with its extension changed
                    ' to .RData. A failure here returns False.
                    If info.Type = DataType.IsRData Then
                        Dim destNewFile As String
                        destNewFile = Path.ChangeExtension(myInfoFile, ".RData")
                        If makeRDataFile(info, destNewFile) = False Then
                            Exit Function
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception, such as a failing move, copy or delete, ends with False.
            Exit Function
        End Try

        changeOutput = True
    End Function

#End Region

#Region "データ＆グラフビュー　起動・終了"
    ''' <summary>
    ''' Starts gv2client.exe from the system command folder with every input data file and the
    ''' visible output files, and keeps the process in gv2. Returns False if the start or the
    ''' reading of the lock file throws.
    ''' </summary>
    Private Function displayGv2() As Boolean
        Dim info As DataInfo
        Dim pr, args, files As String
        Dim sep As String
        Dim lockFile As String

        args = String.Empty : files = String.Empty : sep = " "
        displayGv2 = False

        Try

            'V1.00からは、表・グラフビューの起動・パラメータなどは間違いの基と考え
            'ファイル関連はgv2に任せる
            pr = m_vmsObj.systemCmd & "\dataViewer\" & "gv2client.exe"

            'ファイルをCreate後、明示的にCloseを呼ぶ
            lockFile = m_vmsObj.getOneTempFile() & ".lock.txt"
            ' The empty lock file goes to the viewer with -l. Its text, read back after startup,
            ' becomes gv2FrameId.
            File.Create(lockFile).Close()

            ' The viewer's state file sits beside ifoFile and is named after this icon key; the
            ' preferences file comes from the user root.
            ifoGv2File = Path.GetDirectoryName(ifoFile) & "\vdmNode" & CStr(m_myIconKey) & ".table_graph_view.$$$.ifo"
            gv2PrefFile = m_vmsObj.systemUserRoot.ToString & "\" & "DataGraphViewPref.txt"

            ' The command line takes the form of the options, then each data path, then -n and the
            ' display names in the same order, e.g. ... --infocut=True "p1" "p2" -n "n1" "n2".
            args = "--closable False" & sep
            args = args & "-i" & sep & m_myIcon & sep
            args = args & "-t " & ("""" & "データハンドリング - データ＆グラフビュー" & """") & sep
            args = args & "-s" & sep & quote(ifoGv2File) & sep
            args = args & "-p" & sep & quote(gv2PrefFile) & sep
            args = args & "-l" & sep & quote(lockFile) & sep
            args = args & "--infocut=True" & sep

            ' Every input is passed, tables and views included, and is named by its dictionary
            ' key; the loop below passes only visible outputs, named by their Name field.
            For Each dataName As String In name2InputDataInfo.Keys
                info = name2InputDataInfo(dataName)
                args = args & quote(info.DataPath) & sep
                files = files & quote(dataName) & sep
            Next

            For i As Integer = 0 To name2OutputDataInfo.Count - 1
                info = name2OutputDataInfo(i)
                If info.Visible Then
                    args = args & quote(info.DataPath) & sep
                    files = files & quote(info.Name) & sep
                End If
            Next
            args = args & "-n" & sep & files

            gv2 = System.Diagnostics.Process.Start(pr, args)
            ' Waiting until the viewer is idle comes before reading the lock file. The trimmed
            ' text becomes the id that every later command XML carries.
            gv2.WaitForInputIdle()

            gv2FrameId = My.Computer.FileSystem.ReadAllText(lockFile, UTF8encode).Trim

        Catch ex As Exception
            displayGv2 = False
            Exit Function
        End Try

        displayGv2 = True
    End Function

    ''' <summary>
    ''' Asks the running viewer to add each table in outputTable, which maps table name to file
    ''' path. With no viewer, or when none of the listed files exists, nothing is sent and True is
    ''' still returned; only an exception gives False.
    ''' </summary>
    Private Function addDisplayGv2(ByVal outputTable As OrderedDictionary) As Boolean

        addDisplayGv2 = False

        Try

            If gv2 Is Nothing Then
                addDisplayGv2 = True
                Exit Function
            End If

            If makeAddXML(xmlFile, outputTable) = False Then
                addDisplayGv2 = True
                Exit Function

            End If
            ' gv2 is reused as a launcher: its start info now holds --exec with the command file,
            ' and Start runs the viewer executable again with it.
            gv2.StartInfo.Arguments = "--exec " & quote(xmlFile)
            gv2.Start()
            gv2.WaitForInputIdle()

        Catch ex As Exception
            addDisplayGv2 = False
            Exit Function
        End Try
        addDisplayGv2 = True
    End Function

    ''' <summary>
    ''' Follows the same pattern as addDisplayGv2 with Delete commands for the given files. Missing
    ''' files are left out, and a list with every file missing sends nothing.
    ''' </summary>
    Private Function deleteDisplayGv2(ByVal files() As String) As Boolean

        deleteDisplayGv2 = False

        Try

            If gv2 Is Nothing Then
                deleteDisplayGv2 = True
                Exit Function
            End If

            If makeDeleteXML(xmlFile, files) = False Then
                deleteDisplayGv2 = True
                Exit Function
            End If
            gv2.StartInfo.Arguments = "--exec " & quote(xmlFile)
            gv2.Start()
            gv2.WaitForInputIdle()

        Catch ex As Exception
            deleteDisplayGv2 = False
            Exit Function
        End Try
        deleteDisplayGv2 = True
    End Function

    ''' <summary>
    ''' Selects one file in the viewer. It uses selXmlFile rather than xmlFile and, unlike add and
    ''' delete, does not wait for the new process to become idle.
    ''' </summary>
    Private Function selectDisplayGv2(ByVal targetFile As String) As Boolean

        selectDisplayGv2 = False

        Try
            If gv2 Is Nothing Then
                selectDisplayGv2 = True
                Exit Function
            End If

            If makeSelectXML(selXmlFile, targetFile) = False Then
                selectDisplayGv2 = True
                Exit Function
            End If
            gv2.StartInfo.Arguments = "--exec " & quote(selXmlFile)
            gv2.Start()

        Catch ex As Exception
            selectDisplayGv2 = False
            Exit Function
        End Try
        selectDisplayGv2 = True
    End Function

    ''' <summary>
    ''' Sends a Close command for this viewer frame, always followed by --exec on xmlFile.
    ''' </summary>
    Private Function closeDisplayGv2() As Boolean

        closeDisplayGv2 = False

        Try
            If gv2 Is Nothing Then
                closeDisplayGv2 = True
                Exit Function
            End If

            makeCloseXML(xmlFile)

            gv2.StartInfo.Arguments = "--exec " & quote(xmlFile)
            gv2.Start()

        Catch ex As Exception
            closeDisplayGv2 = False
            Exit Function
        End Try
        closeDisplayGv2 = True
    End Function

#Region "xmlファイルを作成する関数"
    ''' <summary>
    ''' Opens an element named ope and sets the frame id attribute from gv2FrameId; when filePath is
    ''' given, it also adds a file path child. The element is left open, so callers add their own
    ''' children and must write its end element. VB treats an empty string as equal to Nothing, so
    ''' an empty path also gets no child.
    ''' </summary>
    Private Sub makeCommandXML(ByVal writer As XmlWriter, ByVal ope As String, Optional ByVal filePath As String = Nothing)
        writer.WriteStartElement(ope)
        writer.WriteStartAttribute(xmlFrameId)
        writer.WriteString(gv2FrameId)
        writer.WriteEndAttribute()
        If filePath <> Nothing Then
            writer.WriteStartElement(xmlFilePath)
            writer.WriteString(filePath)
            writer.WriteEndElement()
        End If
    End Sub

    ''' <summary>
    ''' Writes one Add element, with a file path child and a table name child, for each table whose
    ''' file exists, all inside a Commands root. Returns False when no file exists or when writing
    ''' fails.
    ''' </summary>
    Private Function makeAddXML(ByVal xmlFile As String, ByVal outDict As OrderedDictionary) As Boolean
        Dim settings As New XmlWriterSettings
        Dim writer As XmlWriter
        Dim g As Integer
        settings.Encoding = UTF8encode
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.OmitXmlDeclaration = True

        writer = XmlWriter.Create(xmlFile, settings)
        g = 0
        Try

            writer.WriteStartDocument()
            writer.WriteStartElement("Commands")

            Dim tableName, tableFile As String
            For Each tableName In outDict.Keys
                tableFile = outDict(tableName)
                If File.Exists(tableFile) = False Then
                    Continue For
                End If

                g += 1
                makeCommandXML(writer, "Add", tableFile)
                writer.WriteStartElement(xmlTableName)
                writer.WriteString(tableName)
                writer.WriteEndElement()
                ' Closes the Add element that makeCommandXML opened.
                writer.WriteEndElement()
            Next
            ' g counts the Add entries written. At zero there is nothing to send, e.g. when every
            ' listed file is missing.
            If g = 0 Then
                GoTo ERR1
            End If
            writer.WriteEndElement()


        Catch ex As Exception
            GoTo ERR1
        Finally
            writer.Close()
        End Try
        Return True
ERR1:
        writer.Close()
        Return False
    End Function

    ''' <summary>
    ''' Works like makeAddXML, but writes Delete elements that hold only the file path. Returns
    ''' False when none of the files exists.
    ''' </summary>
    Private Function makeDeleteXML(ByVal xmlFile As String, ByVal files() As String) As Boolean
        Dim f As String
        Dim settings As New XmlWriterSettings
        Dim writer As XmlWriter

        settings.Encoding = UTF8encode
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.OmitXmlDeclaration = True

        writer = XmlWriter.Create(xmlFile, settings)
        Dim g As Integer
        g = 0
        Try
            writer.WriteStartDocument()
            writer.WriteStartElement("Commands")

            For Each f In files
                If File.Exists(f) = False Then
                    Continue For
                End If
                g += 1
                makeCommandXML(writer, "Delete", f)
                writer.WriteEndElement()
            Next
            If g = 0 Then
                GoTo ERR1
            End If
            writer.WriteEndElement()

        Catch ex As Exception
            GoTo ERR1
        Finally
            writer.Close()
        End Try
        Return True
ERR1:
        writer.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes a single Select command for filePath. Returns False without writing the command when
    ''' the file does not exist.
    ''' </summary>
    Private Function makeSelectXML(ByVal xmlFile As String, ByVal filePath As String) As Boolean
        Dim settings As New XmlWriterSettings
        Dim writer As XmlWriter
        settings.Encoding = UTF8encode
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.OmitXmlDeclaration = True

        writer = XmlWriter.Create(xmlFile, settings)
        Try
            If File.Exists(filePath) = False Then
                GoTo ERR1
            End If
            writer.WriteStartDocument()
            writer.WriteStartElement("Commands")

            makeCommandXML(writer, "Select", filePath)
            writer.WriteEndElement()


        Catch ex As Exception
            GoTo ERR1
        Finally
            writer.Close()
        End Try

        Return True

ERR1:
        writer.Close()
        Return False
    End Function

    ''' <summary>
    ''' Writes a Close command with no file path; the two end elements close the Close element and
    ''' then the Commands root.
    ''' </summary>
    Private Function makeCloseXML(ByVal xmlFile As String) As Boolean
        Dim settings As New XmlWriterSettings
        Dim writer As XmlWriter
        settings.Encoding = UTF8encode
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.OmitXmlDeclaration = True

        writer = XmlWriter.Create(xmlFile, settings)
        Try
            writer.WriteStartDocument()
            writer.WriteStartElement("Commands")

            makeCommandXML(writer, "Close")
            writer.WriteEndElement()
            writer.WriteEndElement()


        Catch ex As Exception
            GoTo ERR1
        Finally
            writer.Close()
        End Try

        Return True

ERR1:
        writer.Close()
        Return False
    End Function

#End Region
#End Region


    ''' <summary>
    ''' Checks the active tab's parameters, then runs the script once: through runByOneForR when the
    ''' active data is R data, and through runByOne otherwise. On failure, the returned message, or
    ''' a generic failure message when none came back, goes to printMsgToVMS. On success, the error
    ''' label is cleared and its colour reset.
    ''' </summary>
    Private Sub doExe(Optional ByVal newExe As Boolean = True)
        Dim mes As String = ""

        NewExeButton.Focus()

        If m_activeTab.checkParameter = False Then
            Exit Sub
        End If

        If ActiveDataInfo.Type = DataType.IsRData Then
            If (runByOneForR(mes) = False) Then
                If mes = "" Then
                    mes = "スクリプトの実行に失敗しました。"
                End If
                printMsgToVMS(mes)
                Exit Sub
            End If
        Else
            If (runByOne(mes) = False) Then
                If mes = "" Then
                    mes = "スクリプトの実行に失敗しました。"
                End If
                printMsgToVMS(mes)
                Exit Sub
            End If
        End If

        Me.ErrMsgLabel.Text = ""
        Me.ErrMsgLabel.BackColor = SystemColors.Control

    End Sub

#Region "Rスクリプトの読み込み"
    ''' <summary>
    ''' Finds the entry whose RName equals rObj and names it RinputName plus its 1-based position: a
    ''' match at index 1 of three entries gives RinputName &amp; "2", and a dictionary of one entry
    ''' gives RinputName alone. Returns False and leaves resName unchanged when nothing matches.
    ''' </summary>
    Private Function getNameFromRObject(ByVal rObj As String, ByVal dict As OrderedDictionary, ByRef resName As String) As Boolean
        Dim info As DataInfo
        For cnt As Integer = 0 To dict.Count - 1
            info = dict(cnt)
            If 0 = StrComp(rObj, info.RName) Then
                resName = RinputName & (cnt + 1).ToString '2010/11/18 コメント：ActiveData以外だと、nameがDataPath:Key値になる
                If dict.Count = 1 Then
                    resName = RinputName
                End If

                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the 0-based index of the first entry whose DataPath equals dataPath and sets resName
    ''' to its Name. Returns -1 and leaves resName unchanged when no entry matches.
    ''' </summary>
    Private Function getNameFromDataPath(ByVal dataPath As String, ByVal dict As OrderedDictionary, ByRef resName As String) As Integer
        Dim info As DataInfo
        For cnt As Integer = 0 To dict.Count - 1
            info = dict(cnt)
            If 0 = StrComp(dataPath, info.DataPath) Then
                resName = info.Name
                Return cnt
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Classifies a data file by the column headers read through m_vmsObj. Returns True with
    ''' fileType set, or False when the file is missing, cannot be read, or an exception is thrown.
    ''' </summary>
    Private Function getTypeFromDataPath(ByVal dataPath As String, ByRef fileType As DataType) As Boolean
        Dim colCnt, rowCnt As Integer
        Dim colNames() As String
        Dim colTypes() As Int16
        getTypeFromDataPath = False

        Try
            If File.Exists(dataPath) = False Then
                GoTo ERR1
            End If

            ReDim colNames(0)
            ReDim colTypes(0)

            '##20100915 配列を指定する場合はバイリファレンスで渡さないといけない

            If Not m_vmsObj.getDataSheetInfoByFileName(dataPath, rowCnt, colCnt, colNames, colTypes) Then
                printMsgToVMS("ファイル情報の読み込みに失敗しました。")
                GoTo ERR1
            End If

            ' The first match wins: vdtFiles as the first column gives IsBD; parameter/value or
            ' VAPDBImportKey/VAPDBImportValue give IsTable; vrpparameter/vrpvalue give IsRData;
            ' any other header gives IsVAP.
            If 0 = StrComp(colNames(0), "vdtFiles") Then
                fileType = DataType.IsBD
                GoTo ERR2
            End If
            If (0 = StrComp(colNames(0), "parameter") And 0 = StrComp(colNames(1), "value")) Or _
               (0 = StrComp(colNames(0), "VAPDBImportKey") And 0 = StrComp(colNames(1), "VAPDBImportValue")) Then
                fileType = DataType.IsTable
                GoTo ERR2
            End If
            If (0 = StrComp(colNames(0), "vrpparameter") And 0 = StrComp(colNames(1), "vrpvalue")) Then
                fileType = DataType.IsRData
                GoTo ERR2
            End If
            fileType = DataType.IsVAP

        Catch ex As Exception
            GoTo ERR1
        End Try

' ERR2 sets True and falls through to ERR1, which ends the function; a jump straight to ERR1 keeps
' the False set at entry.
ERR2:
        getTypeFromDataPath = True
ERR1:
    End Function
    ''' <summary>
    ''' Rewrites an R script for merging: comment lines are dropped, each assignment to RinputName
    ''' has its right side replaced by the matching data's name, and the result is appended to
    ''' mergedScript with a blank line after it. mergedScript is changed only on success; a right
    ''' side that matches nothing returns False.
    ''' </summary>
    Private Function getMergedIfoScriptByOneForR(ByVal script As String, ByRef mergedScript As String) As Boolean
        Dim lin, llhs, lrhs As String
        Dim retStr As String = Nothing
        Dim sr As StringReader = Nothing

        getMergedIfoScriptByOneForR = False
        Try
            Dim tmp1, tmp2 As Integer
            Dim varName As String = Nothing

            sr = New StringReader(script)
            Do
                llhs = Nothing
                lrhs = Nothing
                lin = sr.ReadLine
                If (lin Is Nothing) Then
                    Exit Do
                End If
                'コメント行を除く
                ' A comment line starts with "#"; a line that ends with "#" is a result's store into
                ' the R object, which the run adds itself. A "#" elsewhere in a line is kept.
                If lin.TrimStart().StartsWith("#") Or lin.TrimEnd().EndsWith("#") Then
                    Continue Do
                End If

                ' Lines that getBothSides splits on neither "<-" nor "=" are copied as they are.
                If Not (getBothSides(lin, llhs, lrhs, "<-")) Then
                    If Not (getBothSides(lin, llhs, lrhs, "=")) Then
                        retStr = retStr & lin & vbCrLf
                        Continue Do
                    End If
                End If

                llhs = llhs.Trim
                lrhs = lrhs.Trim

                '左辺が、データ入力変数(lib() or RinputName!)であれば、右辺のデータ入力変数のファイル名から変数名を取得する
                '左辺の変数をその名前に置き換える
                If StrComp(llhs, RinputName) = 0 Then
                    ' Inputs are searched before outputs. For an output match, the name is the
                    ' text between the first and last double quote of the right side: for
                    ' read("abc"), InStr gives 6 and InStrRev 10, and Substring(6, 3) yields abc.
                    If False = getNameFromRObject(lrhs, name2InputDataInfo, varName) Then
                        If False = getNameFromRObject(lrhs, name2OutputDataInfo, varName) Then
                            GoTo ERR1
                        End If
                        tmp1 = InStr(lrhs, """")
                        tmp2 = InStrRev(lrhs, """")
                        varName = lrhs.Substring(tmp1, tmp2 - tmp1 - 1)
                    End If
                    varName = Replace(varName, RinputName, ROrgInputName) '2010/11/10 R入力データ変数名は、関数的に新しい変数名のものになるが、その新変数に入ってきた変数を使わないと上手く動かない。上手く行かない原因は不明
                    ' Every occurrence of the right side's text in the line is replaced, not only
                    ' the one after the operator.
                    lin = Replace(lin, lrhs, varName)
                End If
                retStr = retStr & lin & vbCrLf
            Loop
            ' Lines are joined with vbCrLf. For an empty script retStr is Nothing, so only the
            ' blank line is appended.
            mergedScript = mergedScript & retStr & vbCrLf

        Catch ex As Exception
            GoTo ERR1
        Finally
            If (Not (sr Is Nothing)) Then
                sr.Close()
            End If
        End Try

ERR2:
        getMergedIfoScriptByOneForR = True
ERR1:
    End Function
#End Region
End Class
