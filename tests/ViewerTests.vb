Imports System.Text.RegularExpressions
Imports vmsDataHandling

''' <summary>
''' The dialog keeps the host's viewer (stubs/dataViewer/gv2client.exe) in step: it starts it with
''' the inputs when it opens and sends it Add, Delete and Close command files. The viewer writes
''' what it is given and each command into host.log; it runs on its own, so the tests wait for
''' its lines.
''' </summary>
Public Class ViewerTests

    ''' <summary>The viewer's lines of host.log, once one starting with last is there (at most 30 s).</summary>
    Private Shared Function ViewerLog(ByVal host As Host.VmsHost, ByVal last As String) As String()
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do
            Dim lines() As String = File.ReadAllLines(host.LogFile).Where(Function(l) l.StartsWith("[gv2client] ")).ToArray()
            If lines.Any(Function(l) l.StartsWith("[gv2client] " & last)) OrElse clock.Elapsed.TotalSeconds > 30 Then Return lines
            Threading.Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>Closes the viewer windows the dialog opened: the frame id in each lock file is the viewer's process id.</summary>
    Friend Shared Sub CloseViewers(ByVal host As Host.VmsHost)
        For Each lockFile As String In Directory.GetFiles(Path.Combine(host.WorkFolder, "tmp"), "*.lock.txt")
            Dim id As Integer
            If Not Integer.TryParse(File.ReadAllText(lockFile), id) Then Continue For
            Try
                Process.GetProcessById(id).Kill()
            Catch ex As ArgumentException
            End Try
        Next
    End Sub

    <Fact>
    Public Sub OpeningTheDialogStartsTheViewerWithEveryInput()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        Dim data As String = Path.Combine(host.WorkFolder, "data.csv")
        File.WriteAllText(data, "id,price" & vbLf & "1,120.5" & vbLf)
        Dim sales As String = host.addParent(2, "sales", data)
        Dim stock As String = host.addParent(3, "stock", data)
        Dim addin As New HostProbe
        Assert.NotNull(OpenDialog(addin, host, show:=False))
        Try
            Dim m As New Modal
            m.Run(Sub() addin.show())
            Dim log() As String = ViewerLog(host, "Close")
            Assert.Matches("^\[gv2client\] open sales " & Regex.Escape(sales) & "; stock " & Regex.Escape(stock) & " frame=\d+$", log(0))
            ' the viewer's command runs are not waited for under Mono, so their lines come in any order
            Assert.Contains(log, Function(l) l.StartsWith("[gv2client] Close frame="))
        Finally
            CloseViewers(host)
        End Try
    End Sub

    ''' <summary>The R variant's dialog on R data (the README's "R data"); the responder works it as a user does.</summary>
    <Fact>
    Public Sub AddedHiddenAndClosedResultsAreSentToTheViewer()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        AddRDataInput(host, "sales", "sales", "data.frame(id = 1:3, price = c(120.5, 80, 150))")
        Dim addin As New RProbe
        Assert.NotNull(OpenDialog(addin, host, show:=False))
        Dim resultFile As String = Nothing
        Dim m As New Modal(Sub(f As Form)
                               Dim dlg As frmDataHandling = TryCast(f, frmDataHandling)
                               If dlg Is Nothing Then Modal.Accept(f) : Return
                               Try
                                   dlg.TabControl.SelectedTab = dlg.ColSel_TabPage
                                   dlg.ColSel_DataGridView(0, 0).Value = True
                                   dlg.ColSel_ResultTextBox.Text = "ids"
                                   dlg.NewExeButton.PerformClick()
                                   Dim result As DataInfo = OutputInfo(dlg, "ids")
                                   resultFile = result.DataPath
                                   ViewerLog(host, "Add")
                                   result.Node.Checked = False
                                   ViewerLog(host, "Delete")
                               Finally
                                   dlg.CloseButton.PerformClick()
                               End Try
                           End Sub)
        Try
            m.Run(Sub() addin.show())
            Dim log() As String = ViewerLog(host, "Close")
            Assert.Contains(log, Function(l) l.StartsWith("[gv2client] Add " & resultFile & " ids frame="))
            Assert.Contains(log, Function(l) l.StartsWith("[gv2client] Delete " & resultFile & " frame="))
            ' the viewer's command runs are not waited for under Mono, so their lines come in any order
            Assert.Contains(log, Function(l) l.StartsWith("[gv2client] Close frame="))
        Finally
            CloseViewers(host)
        End Try
    End Sub
End Class
