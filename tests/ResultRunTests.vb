''' <summary>
''' Results made, saved and run again: which script and which output file each result keeps, and what
''' the host is told of a failed run.
''' </summary>
Public Class ResultRunTests

    ''' <summary>The info file of the icon, named after its first result.</summary>
    Private Shared Function Ifo(ByVal host As Host.VmsHost, ByVal result As String) As String()
        Return RSaveTests.Lines(Path.Combine(host.WorkFolder, "vdmNode1." & result & ".ifo"))
    End Function

    <Fact>
    Public Sub EmptyResultLeavesTheOtherResultItsOwnScript()
        Dim input As String = Nothing
        Dim host As RSaveTests.EngineHost = RSaveTests.SalesEngine(input)
        ' no row has price > 1000: the engine writes no file for dear, and all rows go to cheap
        host.Empty = {"dear"}
        Using f As frmDataHandling = OpenDialog(New HostProbe, host)
            f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value = "dear"
            RExecuteTests.RowCondition(f, 0, "price", ">", "1000", "cheap")
            Assert.Equal({"実行結果 dear が空のデータです。"}, RExecuteTests.Execute(f))
            f.CloseButton.PerformClick()
        End Using
        Assert.Contains("cheap = sel ( not ( table( ""price"" ) > 1000 ), table );", Ifo(host, "cheap"))
    End Sub

    <Fact>
    Public Sub ResultAddedAfterTheOutputsWereForgottenGoesToItsOwnOutput()
        Dim input As String = Nothing
        Dim host As RSaveTests.EngineHost = RSaveTests.SalesEngine(input)
        Using f As frmDataHandling = OpenDialog(New HostProbe, host)
            RSaveTests.SelectColumns(f, "cs")
            f.CloseButton.PerformClick()
        End Using
        ' the host forgets the icon's results (cs's output file is gone); the user adds cs2
        Call New HostProbe().forgetResult(host)
        Using f As frmDataHandling = OpenDialog(New HostProbe, host)
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0)
            RSaveTests.SelectColumns(f, "cs2")
            f.CloseButton.PerformClick()
        End Using
        Assert.False(File.Exists(Path.Combine(host.WorkFolder, "vdmNode1.cs.vdt")))
        Assert.True(File.Exists(Path.Combine(host.WorkFolder, "vdmNode1.cs2.vdt")))
    End Sub

    <Fact>
    Public Sub SavedRScriptKeepsALineWithAHashSign()
        Dim host As Host.VmsHost = RSaveTests.RHost()
        Using f As frmDataHandling = OpenDialog(New RProbe, host)
            f.TabControl.SelectedIndex = 2
            DialogTests.TypeIn(f.ColAdd_DataGridView, 0, 0, "tag")
            DialogTests.TypeIn(f.ColAdd_DataGridView, 1, 0, "paste0(""#"", input[,""id""])")
            f.ColAdd_ResultTextBox.Text = "tagged"
            Assert.Empty(RExecuteTests.Execute(f))
            f.CloseButton.PerformClick()
        End Using
        Assert.Contains("acol <- data.frame(tag=paste0(""#"", input[,""id""]))", Ifo(host, "tagged"))
    End Sub

    <Fact>
    Public Sub RDataIsSavedBesideItsOutputInAFolderNamedVdt()
        Dim host As New Host.VmsHost(Path.Combine(TestDb.NewFolder(), "vdtwork"), 1, "dh")
        AddRDataInput(host, "sales", "sales", "data.frame(id = 1:3, price = c(120.5, 80, 150))", "sales")
        Dim m As New Modal
        Using f As frmDataHandling = OpenDialog(New RProbe, host)
            RSaveTests.SelectColumns(f, "cs")
            m.Run(Sub() f.CloseButton.PerformClick())
        End Using
        Assert.Empty(m.Messages)
        Assert.True(File.Exists(Path.Combine(host.WorkFolder, "vdmNode1.cs.RData")))
    End Sub

    <Fact>
    Public Sub FailedRunIsNotReportedAsSuccess()
        ' the host runs an icon that was never set up (no saved settings): the run fails, the
        ' dialog it then opens is closed
        Dim input As String = Nothing
        Dim start As New HostProbe
        Assert.NotNull(OpenDialog(start, RSaveTests.SalesEngine(input), show:=False))
        Dim ok As Boolean
        Call New Modal().Run(Sub() ok = start.run())
        start.Form.Dispose()
        Assert.False(ok)
    End Sub
End Class
