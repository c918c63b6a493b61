' Stand-in for the host program's object that the add-ins receive as vmsObj (late-bound), for the
' project-flow object that its getVmsPrjFlow returns and for the licence message window
' (prtMessage): one class, all three roles. The host is not rebuilt. Real, small behaviour for the
' host's files in one work folder; its script engine is not here, so scripts are only recorded
' (but for scripts that only copy a file with read_file/dump_to_file, which are done).
'   - info file of the icon: vdmNode<key>.<first output name>.ifo (Shift-JIS, key=value lines)
'   - an icon's output files: vdmNode<key>.<output name>.vdt
'   - .vdt of this stand-in: UTF-8 CSV text, first line the column names, then one line per row;
'     a column's type code is 2 (integer) when every non-empty value is a whole number, 3 (real)
'     when every one is a number, else 1 (string)
'   - temporary files under tmp/, messages and recorded calls in host.log (and on the console)
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Host

    Public Class VmsHost

        ' --- set up by the start (example) or a test ---
        Public ReadOnly Property WorkFolder As String
        Public ReadOnly Property LogFile As String

        ' --- host state the add-ins read and write ---
        ''' <summary>Info file of this icon; the add-ins blank it around setIOInfo and put it back.</summary>
        Public m_ifoFile As String
        Public Property runIsOK As Boolean
        Public Property calledFromSysProc As Boolean
        ''' <summary>The host's memory setting (MB), written into the info file.</summary>
        Public Property memory_size As Integer = 1024
        Public Property systemRoot As String
        Public Property systemCmd As String
        Public Property systemIcon As String
        Public Property systemUserRoot As String

        Private ReadOnly m_myKey As Short
        Private ReadOnly m_tempDir As String
        Private m_tempCount As Integer
        Private m_outputNames As String() = {"noName"}
        Private ReadOnly m_captions As New Dictionary(Of Short, String)
        Private ReadOnly m_parents As New Dictionary(Of Short, List(Of Short))
        Private ReadOnly m_outputFiles As New Dictionary(Of Short, String)
        Private ReadOnly m_databases As New Dictionary(Of Short, String())
        Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

        ''' <summary>The host with one add-in icon (myKey, myCaption) on the work folder.</summary>
        Public Sub New(ByVal folder As String, ByVal myKey As Short, ByVal myCaption As String)
            WorkFolder = Path.GetFullPath(folder)
            Directory.CreateDirectory(WorkFolder)
            LogFile = Path.Combine(WorkFolder, "host.log")
            m_tempDir = Path.Combine(WorkFolder, "tmp")
            Directory.CreateDirectory(m_tempDir)
            systemRoot = Path.Combine(WorkFolder, "system")
            ' the host's programs: the viewer stand-in is built into Cmd\dataViewer beside the program
            systemCmd = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Cmd")
            systemIcon = Path.Combine(systemRoot, "Icon")
            systemUserRoot = Path.Combine(WorkFolder, "user")
            Directory.CreateDirectory(systemUserRoot)
            m_myKey = myKey
            m_captions(myKey) = myCaption
            m_parents(myKey) = New List(Of Short)
            m_ifoFile = infoFileName(m_outputNames(0))
        End Sub

        ''' <summary>
        ''' A parent icon whose output is a copy of dataFile, vdmNode&lt;key&gt;.&lt;dataName&gt;.vdt in the
        ''' work folder; it becomes this icon's next input. Returns the copy's path.
        ''' </summary>
        Public Function addParent(ByVal key As Short, ByVal caption As String, ByVal dataFile As String, Optional ByVal dataName As String = "table") As String
            Dim target As String = Path.Combine(WorkFolder, "vdmNode" & key & "." & dataName.Replace(".", "_") & ".vdt")
            If Path.GetFullPath(dataFile) <> target Then File.Copy(dataFile, target, True)
            registerParent(key, caption, target)
            Return target
        End Function

        ''' <summary>
        ''' A parent that is a database icon: no output file, its connection through GetDatabaseInfo,
        ''' whose four values the data-handling add-in takes as DSN, user, password and driver.
        ''' </summary>
        Public Sub addDatabaseParent(ByVal key As Short, ByVal caption As String, ByVal dsn As String, ByVal user As String, ByVal password As String, ByVal driver As String)
            registerParent(key, caption, Nothing)
            m_databases(key) = New String() {dsn, user, password, driver}
        End Sub

        Private Sub registerParent(ByVal key As Short, ByVal caption As String, ByVal outputFile As String)
            m_captions(key) = caption
            m_outputFiles(key) = outputFile
            If Not m_parents.ContainsKey(key) Then m_parents(key) = New List(Of Short)
            m_parents(m_myKey).Add(key)
        End Sub

        Private Function infoFileName(ByVal outputName As String) As String
            Return Path.Combine(WorkFolder, "vdmNode" & m_myKey & "." & outputName & ".ifo")
        End Function

        ' ---------------- messages and recorded calls ----------------

        Private Sub record(ByVal text As String, Optional ByVal toConsole As Boolean = True)
            If toConsole Then Console.WriteLine(text)
            File.AppendAllText(LogFile, text & Environment.NewLine, New UTF8Encoding(False))
        End Sub

        Public Sub printMsgToVMS(ByVal msg As String)
            record("[printMsgToVMS] " & msg)
        End Sub

        ''' <summary>The licence message window's output.</summary>
        Public Sub prtMessage(ByVal msg As String)
            record("[prtMessage] " & msg)
        End Sub

        Public Sub showHelp(ByVal windowHandle As Integer)
            record("[showHelp] window " & windowHandle)
        End Sub

        Public Sub forgetVdmNodeResult(ByVal key As Short)
            record("[forgetVdmNodeResult] icon " & key)
        End Sub

        Public Sub setIOInfo(ByVal nInput As Integer, ByVal inputName() As String, ByVal inputChangeable As Boolean,
                             ByVal nOutput As Integer, ByVal outputName() As String, ByVal outputChangeable As Boolean,
                             ByVal iconImageName As String, ByVal helpContext As String)
            setIO("setIOInfo", nInput, inputName, inputChangeable, nOutput, outputName, outputChangeable,
                  ", icon " & iconImageName & ", help " & helpContext)
        End Sub

        Public Sub setIOInfo_v2(ByVal nInput As Integer, ByVal inputName() As String, ByVal inputChangeable As Boolean,
                                ByVal nOutput As Integer, ByVal outputName() As String, ByVal outputChangeable As Boolean,
                                ByVal iconImageName As String, ByVal helpContext As String, ByVal helpFile As String)
            setIO("setIOInfo_v2", nInput, inputName, inputChangeable, nOutput, outputName, outputChangeable,
                  ", icon " & iconImageName & ", help " & helpContext & " " & helpFile)
        End Sub

        Public Sub setIOInfoS(ByVal nInput As Integer, ByVal inputName() As String, ByVal inputChangeable As Boolean,
                              ByVal nOutput As Integer, ByVal outputName() As String, ByVal outputChangeable As Boolean)
            setIO("setIOInfoS", nInput, inputName, inputChangeable, nOutput, outputName, outputChangeable, "")
        End Sub

        ''' <summary>
        ''' Unless m_ifoFile is blank, keeps the output names (getOutputVdtFile) and the info file
        ''' name follows the first output name, where the add-in has moved its info files. A blank
        ''' m_ifoFile (initSet declaring the icon's kinds) leaves the icon's files as they are.
        ''' </summary>
        Private Sub setIO(ByVal name As String, ByVal nInput As Integer, ByVal inputName() As String, ByVal inputChangeable As Boolean,
                          ByVal nOutput As Integer, ByVal outputName() As String, ByVal outputChangeable As Boolean, ByVal rest As String)
            Dim ins As New List(Of String)
            For i As Integer = 0 To nInput - 1
                ins.Add(inputName(i))
            Next
            Dim outs As New List(Of String)
            For i As Integer = 0 To nOutput - 1
                outs.Add(outputName(i))
            Next
            record("[" & name & "] inputs " & nInput & " (" & String.Join(",", ins) & ", changeable " & inputChangeable &
                   "), outputs " & nOutput & " (" & String.Join(",", outs) & ", changeable " & outputChangeable & ")" & rest)
            If m_ifoFile <> "" Then
                m_outputNames = outs.ToArray()
                m_ifoFile = infoFileName(If(nOutput > 0 AndAlso outs(0) <> "", outs(0), "noName"))
            End If
        End Sub

        ' ---------------- icons, files and the project flow ----------------

        Public Function getMyIconKey() As Short
            Return m_myKey
        End Function

        Public Function getMyCaption(ByVal key As Short, ByVal flag As Boolean) As String
            Return m_captions(key)
        End Function

        Public Function getMyInfoFile() As String
            Return m_ifoFile
        End Function

        Public Sub getMyParentIconKey(ByVal key As Short, ByRef count As Short, ByRef keys() As Short)
            keys = m_parents(key).ToArray()
            count = CShort(keys.Length)
        End Sub

        ''' <summary>addonCode is the number of inputs; inputs are the parents' output files (Nothing for a database icon).</summary>
        Public Sub getAddonCurrentInfo(ByVal key As Short, ByRef addonCode As Short, ByRef inputs() As String, ByRef caption As String)
            Dim files As New List(Of String)
            For Each parent As Short In m_parents(key)
                files.Add(m_outputFiles(parent))
            Next
            inputs = files.ToArray()
            addonCode = CShort(files.Count)
            caption = m_captions(key)
        End Sub

        Public Function getInputVdtFile(ByVal index As Integer) As String
            Return m_outputFiles(m_parents(m_myKey)(index))
        End Function

        Public Function getOutputVdtFile(ByVal index As Integer) As String
            Return Path.Combine(WorkFolder, "vdmNode" & m_myKey & "." & m_outputNames(index) & ".vdt")
        End Function

        ''' <summary>A new file name under the work folder's tmp/ (no file is made; callers add extensions).</summary>
        Public Function getOneTempFile() As String
            Dim name As String
            Do
                m_tempCount += 1
                name = Path.Combine(m_tempDir, "tmp" & m_tempCount)
            Loop While File.Exists(name) OrElse Directory.GetFiles(m_tempDir, Path.GetFileName(name) & ".*").Length > 0
            Return name
        End Function

        Public Function getVmsPrjFlow(ByVal key As Short) As Object
            Return Me
        End Function

        ''' <summary>Project flow: the files of this stand-in are where their names say.</summary>
        Public Function getRealVdtPath(ByVal vdtPath As String) As String
            Return vdtPath
        End Function

        ''' <summary>Project flow: the connection of a database icon; False for any other icon.</summary>
        Public Function GetDatabaseInfo(ByVal token As String, ByVal key As Short, ByRef dataPath As String, ByRef databaseName As String,
                                        ByRef serverName As String, ByRef uid As String) As Boolean
            If Not m_databases.ContainsKey(key) Then Return False
            Dim db() As String = m_databases(key)
            dataPath = db(0) : databaseName = db(1) : serverName = db(2) : uid = db(3)
            Return True
        End Function

        ''' <summary>Project flow: the icons that have key among their parents.</summary>
        Public Sub getMyChildrenNodeKey(ByVal key As Short, ByRef count As Short, ByRef keys() As Short)
            Dim children As New List(Of Short)
            For Each entry As KeyValuePair(Of Short, List(Of Short)) In m_parents
                If entry.Value.Contains(key) Then children.Add(entry.Key)
            Next
            keys = children.ToArray()
            count = CShort(keys.Length)
        End Sub

        ''' <summary>The host's native import runner (VMSDLLNode.vmsNodeRun in stubs/).</summary>
        Public Function getDllRunNode() As Object
            Return New VMSDLLNode.vmsNodeRun(Me)
        End Function

        ' ---------------- the info file ----------------

        ''' <summary>
        ''' The value of the key=value line of the icon's info file. A value that is a script block
        ''' (an empty value followed by lines $$$start … $$$end) is the block's lines. False when the
        ''' file or the key is missing; value is then left as it was.
        ''' </summary>
        Public Function readInfoMsg(ByVal key As String, ByRef value As String) As Boolean
            If String.IsNullOrEmpty(m_ifoFile) OrElse Not File.Exists(m_ifoFile) Then Return False
            Dim lines() As String = File.ReadAllLines(m_ifoFile, SJIS)
            For i As Integer = 0 To lines.Length - 1
                If Not lines(i).StartsWith(key & "=") Then Continue For
                value = lines(i).Substring(key.Length + 1)
                If value = "" AndAlso i + 1 < lines.Length AndAlso lines(i + 1) = "$$$start" Then
                    Dim block As New StringBuilder
                    For j As Integer = i + 2 To lines.Length - 1
                        If lines(j) = "$$$end" Then Exit For
                        block.Append(lines(j)).Append(vbCrLf)
                    Next
                    value = block.ToString()
                End If
                Return True
            Next
            Return False
        End Function

        ' ---------------- the script engine (recorded, not run) ----------------

        Public Function runScript(ByVal scriptFile As String) As Boolean
            Return recordScript("runScript", scriptFile)
        End Function

        Public Function runMyScript(ByVal scriptFile As String, ByVal caption As String) As Boolean
            Return recordScript("runMyScript " & caption, scriptFile)
        End Function

        Private Function recordScript(ByVal name As String, ByVal scriptFile As String) As Boolean
            If Not File.Exists(scriptFile) Then
                record("[" & name & "] no script file " & scriptFile)
                Return False
            End If
            Dim script As String = File.ReadAllText(scriptFile, SJIS)
            record("[" & name & "] " & scriptFile & If(copyScript(script), " (read_file/dump_to_file done)", " (recorded, not run)"))
            record(script, False)
            Return True
        End Function

        ''' <summary>
        ''' A script of only x = read_file("a"); and dump_to_file(x, "b"); statements is the host's
        ''' file handling: each dump copies the file read (.vdt as UTF-8, other text as Shift-JIS) to
        ''' b (.csv in Shift-JIS, as copy_vdt_to_csv; else UTF-8). False for any other script.
        ''' </summary>
        Private Function copyScript(ByVal script As String) As Boolean
            Dim reads As New Dictionary(Of String, String)
            Dim dumps As New List(Of String())
            For Each line As String In script.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim m As Match = Regex.Match(line, "^\s*(\w+)\s*=\s*read_file\(\s*""([^""]*)""\s*\);\s*$")
                If m.Success Then
                    reads(m.Groups(1).Value) = m.Groups(2).Value
                    Continue For
                End If
                m = Regex.Match(line, "^\s*dump_to_file\(\s*(\w+)\s*,\s*""([^""]*)""\s*\);\s*$")
                If m.Success AndAlso reads.ContainsKey(m.Groups(1).Value) Then
                    dumps.Add(New String() {reads(m.Groups(1).Value), m.Groups(2).Value})
                ElseIf line.Trim() <> "" Then
                    Return False
                End If
            Next
            For Each d As String() In dumps
                If Not File.Exists(d(0)) Then Continue For
                Dim text As String = File.ReadAllText(d(0), If(d(0).EndsWith(".vdt"), Encoding.UTF8, SJIS))
                File.WriteAllText(d(1), text, If(d(1).EndsWith(".csv"), SJIS, New UTF8Encoding(False)))
            Next
            Return dumps.Count > 0
        End Function

        ' ---------------- data files (.vdt) ----------------

        Public Function getDataSheetInfoByFileName(ByVal fileName As String, ByRef nRow As Integer, ByRef nCol As Integer,
                                                   ByRef titles() As String, ByRef colTypes() As Short) As Boolean
            Dim names() As String = Nothing
            Dim rows As List(Of String()) = Nothing
            If Not readVdt(fileName, names, rows) Then Return False
            nRow = rows.Count
            nCol = names.Length
            titles = names
            ReDim colTypes(nCol - 1)
            For j As Integer = 0 To nCol - 1
                colTypes(j) = columnType(rows, j)
            Next
            Return True
        End Function

        ''' <summary>Distinct values of column colIdx (0-based) in order of first appearance, at most maxCount.</summary>
        Public Function getColStrInfo(ByVal fileName As String, ByVal colIdx As Integer, ByVal maxCount As Integer, ByRef strs() As String) As Boolean
            Dim counts() As Integer = Nothing
            Return getDsColStringsAndCount(fileName, colIdx, maxCount, strs, counts)
        End Function

        ''' <summary>Distinct values of column colIdx and how often each occurs, at most maxCount values.</summary>
        Public Function getDsColStringsAndCount(ByVal fileName As String, ByVal colIdx As Integer, ByVal maxCount As Integer,
                                                ByRef strs() As String, ByRef counts() As Integer) As Boolean
            Dim names() As String = Nothing
            Dim rows As List(Of String()) = Nothing
            If Not readVdt(fileName, names, rows) OrElse colIdx < 0 OrElse colIdx >= names.Length Then Return False
            Dim order As New List(Of String)
            Dim tally As New Dictionary(Of String, Integer)
            For Each row As String() In rows
                Dim v As String = cell(row, colIdx)
                If tally.ContainsKey(v) Then
                    tally(v) += 1
                ElseIf order.Count < maxCount Then
                    order.Add(v)
                    tally(v) = 1
                End If
            Next
            strs = order.ToArray()
            counts = order.ConvertAll(Function(v) tally(v)).ToArray()
            Return True
        End Function

        ''' <summary>Minimum, mean and maximum of a numeric column.</summary>
        Public Function getDsRangeInfo(ByVal fileName As String, ByVal colIdx As Integer, ByRef values() As Double) As Boolean
            Dim s As List(Of Double) = numbers(fileName, colIdx)
            If s Is Nothing Then Return False
            values = New Double() {s(0), s.Average(), s(s.Count - 1)}
            Return True
        End Function

        ''' <summary>Minimum, first quartile, median, third quartile, maximum and mean of a numeric column.</summary>
        Public Function getDsRangeInfoFull(ByVal fileName As String, ByVal colIdx As Integer, ByRef values() As Double) As Boolean
            Dim s As List(Of Double) = numbers(fileName, colIdx)
            If s Is Nothing Then Return False
            values = New Double() {s(0), quantile(s, 0.25), quantile(s, 0.5), quantile(s, 0.75), s(s.Count - 1), s.Average()}
            Return True
        End Function

        ''' <summary>The data file as CSV text in Shift-JIS (the stand-in's .vdt is CSV already; numbers stay as written).</summary>
        Public Function copy_vdt_to_csv(ByVal vdtFile As String, ByVal csvFile As String, ByVal numberFormat As String) As Boolean
            If Not File.Exists(vdtFile) Then Return False
            File.WriteAllText(csvFile, File.ReadAllText(vdtFile, Encoding.UTF8), SJIS)
            Return True
        End Function

        Private Function readVdt(ByVal fileName As String, ByRef names() As String, ByRef rows As List(Of String())) As Boolean
            If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Return False
            Dim lines() As String = File.ReadAllLines(fileName, Encoding.UTF8)
            If lines.Length = 0 Then Return False
            names = RServCommon.VDTFile.splitCsv(lines(0))
            rows = New List(Of String())
            For i As Integer = 1 To lines.Length - 1
                If lines(i) <> "" Then rows.Add(RServCommon.VDTFile.splitCsv(lines(i)))
            Next
            Return True
        End Function

        Private Function cell(ByVal row As String(), ByVal j As Integer) As String
            Return If(j < row.Length, row(j), "")
        End Function

        Private Function columnType(ByVal rows As List(Of String()), ByVal j As Integer) As Short
            Dim code As Short = 2
            For Each row As String() In rows
                Dim v As String = cell(row, j)
                If v = "" Then Continue For
                Dim l As Long, d As Double
                If Long.TryParse(v, NumberStyles.Integer, CultureInfo.InvariantCulture, l) Then Continue For
                If Not Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return 1
                code = 3
            Next
            Return code
        End Function

        ''' <summary>The column's numbers, sorted; Nothing when it has none or is not numeric.</summary>
        Private Function numbers(ByVal fileName As String, ByVal colIdx As Integer) As List(Of Double)
            Dim names() As String = Nothing
            Dim rows As List(Of String()) = Nothing
            If Not readVdt(fileName, names, rows) OrElse colIdx < 0 OrElse colIdx >= names.Length Then Return Nothing
            Dim s As New List(Of Double)
            For Each row As String() In rows
                Dim v As String = cell(row, colIdx)
                Dim d As Double
                If v = "" Then Continue For
                If Not Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return Nothing
                s.Add(d)
            Next
            If s.Count = 0 Then Return Nothing
            s.Sort()
            Return s
        End Function

        ''' <summary>Quantile p of sorted values, interpolating between neighbours (R's default type 7).</summary>
        Private Function quantile(ByVal s As List(Of Double), ByVal p As Double) As Double
            Dim h As Double = (s.Count - 1) * p
            Dim lo As Integer = CInt(Math.Floor(h))
            If lo + 1 >= s.Count Then Return s(lo)
            Return s(lo) + (h - lo) * (s(lo + 1) - s(lo))
        End Function

    End Class

End Namespace
