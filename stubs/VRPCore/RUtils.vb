' Stands in for VRPCore.RUtils of the R platform, the add-in's channel to the R server. Here every
' call runs a fresh Rscript process: it loads the state of the R environment (REnvID) from
' <systemUserRoot>/RSession/<REnvID>/.RData, loads the vrp.* functions (vrp.R, embedded), runs the
' R text and, for scripts, saves the state back, so the objects vrp<RID> outlive one run as on the
' server. Answers come back through a UTF-8 text file that R writes.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Windows.Forms
Imports RServCommon

Namespace VRPCore

    Public Class RUtils
        Private ReadOnly m_vmsObj As Object
        Private m_rscript As String
        Private m_root As String
        ' The R environment the session works in; set by the calls that name one.
        Private m_envID As Long

        Public Property connected As Boolean

        Public Sub New(ByVal vmsObj As Object)
            m_vmsObj = vmsObj
        End Sub

        ''' <summary>Finds Rscript on the PATH.</summary>
        Public Function setupRSrvCh() As Boolean
            If m_rscript IsNot Nothing Then Return True
            Dim names() As String = {"Rscript", "Rscript.exe"}
            For Each dir As String In Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator)
                For Each n As String In names
                    Dim p As String = Path.Combine(dir, n)
                    If File.Exists(p) Then
                        m_rscript = p
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        ''' <summary>Prepares the session folder under the user root and checks that R starts.</summary>
        Public Function connectRServerAlways(ByVal systemCmd As String, ByVal systemUserRoot As String) As Boolean
            If Not setupRSrvCh() Then Return False
            m_root = Path.Combine(toRPath(systemUserRoot), "RSession")
            Directory.CreateDirectory(m_root)
            VRPLog.logPath = Path.Combine(m_root, "vrp.log")
            File.WriteAllText(Path.Combine(m_root, "vrp.R"), vrpFunctions(), New UTF8Encoding(False))
            File.WriteAllText(Path.Combine(m_root, "vrpmain.R"),
                "sys.source(commandArgs(TRUE)[1], envir = attach(NULL, name = ""vrp""))" & vbLf &
                "vrp.session(commandArgs(TRUE)[-1])" & vbLf, New UTF8Encoding(False))
            Dim out As String() = Nothing
            Dim msg As String = ""
            connected = callR(0, "TRUE", "value", out, msg)
            If Not connected Then VRPLog.file.errLn("R does not start: " & msg)
            Return connected
        End Function

        Public Function runScript(ByVal script As String, ByVal rObjName As String, ByVal silent As Boolean) As RCallResult
            Dim out As String() = Nothing
            Dim msg As String = ""
            If Not ensureConnected() Then Return New RCallResult(False)
            Dim ok As Boolean = callR(m_envID, script, "run", out, msg)
            If Not ok Then
                VRPLog.file.errLn("R error (" & rObjName & "): " & msg)
                If Not silent Then MessageBox.Show(msg, "R", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return New RCallResult(ok)
        End Function

        ''' <summary>The value of the script's last expression as logicals; {False} on failure.</summary>
        Public Function runScriptAndGetBoolVector(ByVal script As String) As Boolean()
            Dim out As String() = query(script)
            If out Is Nothing OrElse out.Length = 0 Then Return New Boolean() {False}
            Return Array.ConvertAll(out, Function(s) s = "TRUE")
        End Function

        Public Sub writeScriptForDebug(ByVal script As String)
            If Not ensureConnected() Then Return
            File.WriteAllText(Path.Combine(m_root, "lastScript.R"), script, New UTF8Encoding(False))
        End Sub

        ''' <summary>Whether vrp&lt;rID&gt; (and its element name, when given) exists in environment rEnvID.</summary>
        Public Function RObjExists(ByVal rEnvID As Long, ByVal rID As Integer, ByVal name As String) As Boolean
            If rEnvID <> 0 Then m_envID = rEnvID
            Dim out As String() = query("vrp.exists(" & rID & ", " & rString(name) & ")")
            Return out IsNot Nothing AndAlso out.Length > 0 AndAlso out(0) = "TRUE"
        End Function

        Public Function createRObjInfo(ByRef rEnvID As Long, ByRef rID As Integer) As Boolean
            Dim valid As Boolean
            Return validateRObjInfo(rEnvID, rID, valid)
        End Function

        ''' <summary>
        ''' Gives the step its environment and id when they are 0 (the session's environment or a new
        ''' one; the next free id), and makes vrp&lt;rID&gt; exist, empty when new.
        ''' </summary>
        Public Function validateRObjInfo(ByRef rEnvID As Long, ByRef rID As Integer, ByRef valid As Boolean) As Boolean
            valid = False
            If Not ensureConnected() Then Return False
            If rEnvID = 0 Then rEnvID = If(m_envID <> 0, m_envID, newEnvID())
            m_envID = rEnvID
            If rID = 0 Then
                Dim out As String() = query("vrp.nextID()")
                If out Is Nothing Then Return False
                rID = Integer.Parse(out(0), CultureInfo.InvariantCulture)
            End If
            Dim ok As Boolean = runScript("if (!exists(""vrp" & rID & """)) vrp" & rID & " <- list()", "vrp" & rID, True).Succeeded
            valid = ok
            Return ok
        End Function

        ''' <summary>
        ''' Reads the R-data files (REnvID, RID and, when written by makeVdtForR, the data frame's name),
        ''' checks their objects exist in the one environment they share, and lists per file the data
        ''' frames it stands for: its named frame, or every data frame of its object.
        ''' </summary>
        Public Function realizeRObjByVdt(ByVal vdtPaths() As String, ByRef rEnvID As Long, ByRef rIDs() As Integer,
                                         ByRef names() As String, ByRef valid() As Boolean) As Boolean
            If Not ensureConnected() Then Return False
            Dim ids As New List(Of String)
            Dim frames As New List(Of String)
            rEnvID = 0
            For Each p As String In vdtPaths
                Dim env As Long, rid As Integer, name As String = ""
                If Not readRData(p, env, rid, name) Then
                    VRPLog.file.errLn("not an R-data file: " & p)
                    Return False
                End If
                If rEnvID <> 0 AndAlso env <> rEnvID Then
                    VRPLog.file.errLn("R-data inputs of different R environments: " & rEnvID & ", " & env)
                    Return False
                End If
                rEnvID = env
                ids.Add(rid.ToString())
                frames.Add(rString(name))
            Next
            m_envID = rEnvID
            Dim out As String() = query("vrp.frames(c(" & String.Join(",", ids) & "), c(" & String.Join(",", frames) & "))")
            If out Is Nothing Then Return False
            ReDim rIDs(out.Length - 1)
            ReDim names(out.Length - 1)
            ReDim valid(out.Length - 1)
            For i As Integer = 0 To out.Length - 1
                Dim f() As String = out(i).Split(ControlChars.Tab)
                rIDs(i) = Integer.Parse(f(0), CultureInfo.InvariantCulture)
                names(i) = f(1)
                valid(i) = True
            Next
            Return True
        End Function

        ''' <summary>
        ''' Writes the R-data file of data frame name in vrp&lt;rID&gt;, a frame with no rows as any other.
        ''' </summary>
        Public Function makeVdtForR(ByVal rEnvID As Long, ByVal rID As Integer, ByVal name As String, ByVal vdtPath As String) As Boolean
            If rEnvID <> 0 Then m_envID = rEnvID
            Dim out As String() = query("if (vrp.exists(" & rID & ", " & rString(name) & ")) nrow(vrp" & rID & "[[" & rString(name) & "]]) else -1")
            If out Is Nothing OrElse out.Length = 0 OrElse out(0) = "-1" Then Return False
            File.WriteAllText(vdtPath, "vrpparameter,vrpvalue" & vbLf & "REnvID," & m_envID & vbLf &
                              "RID," & rID & vbLf & "name," & name & vbLf, New UTF8Encoding(False))
            Return True
        End Function

        ''' <summary>Rows, columns, names and type codes (1 string, 2 integer, 3 real) of a data frame.</summary>
        Public Function getRDfInfo(ByVal rName As String, ByRef nRow As Integer, ByRef nCol As Integer,
                                   ByRef colNames() As String, ByRef colTypes() As Integer, ByVal flag As Boolean) As Boolean
            Dim out As String() = query("vrp.dfInfo(" & rName & ")")
            If out Is Nothing Then Return False
            nRow = Integer.Parse(out(0), CultureInfo.InvariantCulture)
            nCol = Integer.Parse(out(1), CultureInfo.InvariantCulture)
            ReDim colNames(nCol - 1)
            ReDim colTypes(nCol - 1)
            For i As Integer = 0 To nCol - 1
                colNames(i) = out(2 + i)
                colTypes(i) = Integer.Parse(out(2 + nCol + i), CultureInfo.InvariantCulture)
            Next
            Return True
        End Function

        ''' <summary>Up to maxCount distinct values of column colIdx (0-based), in order of appearance.</summary>
        Public Function getColStrInfo(ByVal rName As String, ByVal colIdx As Integer, ByVal maxCount As Integer, ByRef strs() As String) As Boolean
            Dim counts() As Integer = Nothing
            Return getRDfColStringsAndCount(rName, colIdx, maxCount, strs, counts) >= 0
        End Function

        ''' <summary>As getColStrInfo, with each value's count; returns how many values, -1 on failure.</summary>
        Public Function getRDfColStringsAndCount(ByVal rName As String, ByVal colIdx As Integer, ByVal maxCount As Integer,
                                                 ByRef strs() As String, ByRef counts() As Integer) As Integer
            Dim out As String() = query("vrp.colStrings(" & rName & ", " & (colIdx + 1) & ", " & maxCount & ")")
            If out Is Nothing Then Return -1
            Dim n As Integer = out.Length \ 2
            ReDim strs(n - 1)
            ReDim counts(n - 1)
            For i As Integer = 0 To n - 1
                strs(i) = out(i)
                counts(i) = Integer.Parse(out(n + i), CultureInfo.InvariantCulture)
            Next
            Return n
        End Function

        ''' <summary>Min, mean and max of column colIdx.</summary>
        Public Function getRDfRangeInfo(ByVal rName As String, ByVal colIdx As Integer, ByRef values() As Double) As Boolean
            Return rangeInfo(rName, colIdx, False, values)
        End Function

        ''' <summary>Min, 1st quartile, median, 3rd quartile, max and mean of column colIdx.</summary>
        Public Function getRDfRangeInfoFull(ByVal rName As String, ByVal colIdx As Integer, ByRef values() As Double) As Boolean
            Return rangeInfo(rName, colIdx, True, values)
        End Function

        Private Function rangeInfo(ByVal rName As String, ByVal colIdx As Integer, ByVal full As Boolean, ByRef values() As Double) As Boolean
            Dim out As String() = query("vrp.range(" & rName & ", " & (colIdx + 1) & ", " & If(full, "TRUE", "FALSE") & ")")
            If out Is Nothing Then Return False
            values = Array.ConvertAll(out, Function(s) If(s = "NA", 0.0, Double.Parse(s, CultureInfo.InvariantCulture)))
            Return True
        End Function

        ''' <summary>The R-data rows of a .vdt: REnvID, RID and the optional data frame name.</summary>
        Public Shared Function readRData(ByVal path As String, ByRef rEnvID As Long, ByRef rID As Integer, ByRef name As String) As Boolean
            Dim vdt As New VDTFile()
            Try
                If Not vdt.readVdt(path, False) OrElse vdt.nCol <> 2 OrElse vdt.colNames(0) <> "vrpparameter" Then Return False
                Dim env As VdtRow = vdt.searchRowWithString(0, "REnvID")
                Dim id As VdtRow = vdt.searchRowWithString(0, "RID")
                If env Is Nothing OrElse id Is Nothing Then Return False
                rEnvID = env.getLong(1)
                rID = id.getInt(1)
                Dim n As VdtRow = vdt.searchRowWithString(0, "name")
                name = If(n Is Nothing, "", n.getString(1))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The state file of R environment envID under the user root.</summary>
        Public Shared Function stateFile(ByVal userRoot As String, ByVal envID As Long) As String
            Return Path.Combine(toRPath(userRoot), "RSession", envID.ToString(), ".RData")
        End Function

        ''' <summary>The R functions the generated scripts call (vrp.R, embedded in this assembly).</summary>
        Public Shared Function vrpFunctions() As String
            Using s As Stream = GetType(RUtils).Assembly.GetManifestResourceStream("vrp.R")
                Using sr As New StreamReader(s, Encoding.UTF8)
                    Return sr.ReadToEnd()
                End Using
            End Using
        End Function

        ''' <summary>R takes "/" on every system; the add-ins join paths with "\".</summary>
        Public Shared Function toRPath(ByVal p As String) As String
            Return p.Replace("\", "/")
        End Function

        Public Shared Function rString(ByVal s As String) As String
            Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
        End Function

        Private Function ensureConnected() As Boolean
            If connected Then Return True
            Return connectRServerAlways(m_vmsObj.systemCmd.ToString(), m_vmsObj.systemUserRoot.ToString())
        End Function

        Private Function newEnvID() As Long
            Dim id As Long = 0
            For Each d As String In Directory.GetDirectories(m_root)
                Dim n As Long
                If Long.TryParse(Path.GetFileName(d), n) Then id = Math.Max(id, n)
            Next
            Return id + 1
        End Function

        ''' <summary>Lines of the last expression's value, without saving the state; Nothing on failure.</summary>
        Private Function query(ByVal script As String) As String()
            Dim out As String() = Nothing
            Dim msg As String = ""
            If Not ensureConnected() Then Return Nothing
            If callR(m_envID, script, "value", out, msg) Then Return out
            VRPLog.file.errLn("R error: " & msg)
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs script in a new Rscript process on environment envID (0: none, nothing saved). mode
        ''' "run" saves the state afterwards; "value" returns the last value's lines.
        ''' </summary>
        Private Function callR(ByVal envID As Long, ByVal script As String, ByVal mode As String,
                               ByRef out As String(), ByRef msg As String) As Boolean
            Dim state As String = If(envID = 0, "", Path.Combine(m_root, envID.ToString(), ".RData"))
            If state <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(state))
            Dim scriptFile As String = Path.Combine(m_root, "script" & Process.GetCurrentProcess().Id & ".R")
            Dim outFile As String = Path.ChangeExtension(scriptFile, ".out")
            File.WriteAllText(scriptFile, script, New UTF8Encoding(False))
            File.Delete(outFile)

            Dim psi As New ProcessStartInfo(m_rscript)
            psi.Arguments = String.Join(" ", Array.ConvertAll({"--vanilla", Path.Combine(m_root, "vrpmain.R"),
                                Path.Combine(m_root, "vrp.R"), If(state = "", "-", state), scriptFile, outFile, mode},
                                Function(a) """" & a & """"))
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                psi.EnvironmentVariables("LANG") = "C.UTF-8"
                psi.EnvironmentVariables("LC_ALL") = "C.UTF-8"
            End If
            Dim errText As New StringBuilder()
            Using p As Process = Process.Start(psi)
                AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then errText.AppendLine(e.Data)
                AddHandler p.OutputDataReceived, Sub(s, e) Return
                p.BeginErrorReadLine()
                p.BeginOutputReadLine()
                p.WaitForExit()
            End Using

            Dim lines As String() = If(File.Exists(outFile), File.ReadAllLines(outFile, Encoding.UTF8), New String() {})
            File.Delete(scriptFile)
            File.Delete(outFile)
            If lines.Length > 0 AndAlso lines(0) = "OK" Then
                out = lines.Skip(1).ToArray()
                msg = ""
                Return True
            End If
            msg = If(lines.Length > 1, String.Join(vbLf, lines.Skip(1)), errText.ToString().Trim())
            Return False
        End Function

    End Class

End Namespace
