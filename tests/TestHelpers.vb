Imports vmsDataHandling

''' <summary>The host-script variant as the host holds it, with its dialog reachable.</summary>
Friend Class HostProbe
    Inherits clsStartVmsDataHandling
    Public ReadOnly Property Form As frmDataHandling
        Get
            Return m_mainForm
        End Get
    End Property
End Class

''' <summary>The R variant as the host holds it, with its dialog reachable.</summary>
Friend Class RProbe
    Inherits clsStartRDataHandling
    Public ReadOnly Property Form As frmDataHandling
        Get
            Return m_mainForm
        End Get
    End Property
End Class

''' <summary>The dialog opened as the host opens it, and R data for the tests, made with Rscript.</summary>
Friend Module TestHelpers
    ''' <summary>
    ''' The add-in (a HostProbe or RProbe) as the host opens it on its inputs: initSet, then
    ''' loadObject, modal answering what it opens; the dialog shown modeless unless show is False.
    ''' Nothing when loadObject refuses. The host-script variant starts with isForR unset, as in a
    ''' host of its own.
    ''' </summary>
    Friend Function OpenDialog(ByVal addin As clsStartBaseDataHandling, ByVal host As Host.VmsHost,
                               Optional ByVal modal As Modal = Nothing, Optional ByVal show As Boolean = True) As frmDataHandling
        If TypeOf addin Is HostProbe Then RModCommon.isForR = False
        Dim vmsObj As Object = host
        Dim ok As Boolean
        CObj(addin).initSet(host)
        modal = If(modal, New Modal)
        modal.Run(Sub() ok = CObj(addin).loadObject(vmsObj))
        Dim form As frmDataHandling = CObj(addin).Form
        If Not ok Then
            form.Dispose()
            Return Nothing
        End If
        If show Then
            form.Show()
            Application.DoEvents()
        End If
        Return form
    End Function

    ''' <summary>The dialog's result of this name (its output DataInfo).</summary>
    Friend Function OutputInfo(ByVal form As frmDataHandling, ByVal name As String) As DataInfo
        Return CType(GetType(frmDataHandling).GetField("name2OutputDataInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), Specialized.OrderedDictionary)(name)
    End Function

    ''' <summary>The state file of R environment 1 under the host's user root (its folder made).</summary>
    Friend Function REnv1(ByVal host As Host.VmsHost) As String
        Dim state As String = VRPCore.RUtils.stateFile(host.systemUserRoot, 1)
        Directory.CreateDirectory(Path.GetDirectoryName(state))
        Return state
    End Function

    ''' <summary>The .RData made so far for each data frame expression (Rscript once per run, then the file is copied).</summary>
    Private ReadOnly s_templates As New Dictionary(Of String, String)

    ''' <summary>Runs an R expression in Rscript (arguments in commandArgs(TRUE)); its printed output.</summary>
    Friend Function RRun(ByVal expr As String, ParamArray args() As String) As String
        Dim psi As New Diagnostics.ProcessStartInfo("Rscript", "--vanilla -e """ & expr & """ " &
                                                    String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            Dim out As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return out.Trim()
        End Using
    End Function

    ''' <summary>
    ''' The README's R data as the host's parent 2: vrp1 of R environment 1 holds the data frame
    ''' frame (the R expression dataFrame); its pointer .vdt (caption.vdt) is the input. The file
    ''' the host gives the add-in.
    ''' </summary>
    Friend Function AddRDataInput(ByVal host As Host.VmsHost, ByVal caption As String, ByVal frame As String, ByVal dataFrame As String,
                                  Optional ByVal dataName As String = "table") As String
        Dim state As String = REnv1(host)
        Dim expr As String = "vrp1 <- list(" & frame & " = " & dataFrame & "); save(vrp1, file = commandArgs(TRUE)[1])"
        Dim template As String = Nothing
        If s_templates.TryGetValue(expr, template) Then
            File.Copy(template, state)
        Else
            RRun(expr, state)
            template = Path.Combine(Path.GetTempPath(), "vmstest_" & Guid.NewGuid().ToString("N") & ".RData")
            File.Copy(state, template)
            s_templates(expr) = template
        End If
        Return AddRDataParent(host, 2, caption, 1, frame, dataName)
    End Function

    ''' <summary>
    ''' The host's parent key outputs R data: vrp&lt;rid&gt; of R environment 1, its data frame frame
    ''' (every data frame of it when frame is Nothing); the pointer .vdt the host gives the add-in.
    ''' </summary>
    Friend Function AddRDataParent(ByVal host As Host.VmsHost, ByVal key As Short, ByVal caption As String, ByVal rid As Integer,
                                   ByVal frame As String, Optional ByVal dataName As String = "table") As String
        Dim pointer As String = Path.Combine(host.WorkFolder, caption & ".vdt")
        File.WriteAllText(pointer, "vrpparameter,vrpvalue" & vbLf & "REnvID,1" & vbLf & "RID," & rid & vbLf &
                          If(frame Is Nothing, "", "name," & frame & vbLf))
        Return host.addParent(key, caption, pointer, dataName)
    End Function
End Module
