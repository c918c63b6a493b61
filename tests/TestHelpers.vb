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

''' <summary>R data for the tests, made with Rscript.</summary>
Friend Module TestHelpers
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
        Dim state As String = VRPCore.RUtils.stateFile(host.systemUserRoot, 1)
        Directory.CreateDirectory(Path.GetDirectoryName(state))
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
        Dim pointer As String = Path.Combine(host.WorkFolder, caption & ".vdt")
        File.WriteAllText(pointer, "vrpparameter,vrpvalue" & vbLf & "REnvID,1" & vbLf & "RID,1" & vbLf & "name," & frame & vbLf)
        Return host.addParent(2, caption, pointer, dataName)
    End Function
End Module
