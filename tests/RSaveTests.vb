Imports System.Text
Imports System.Text.RegularExpressions
Imports vmsDataHandling

''' <summary>
''' Results saved, reopened and re-run (issue 10, items 4 to 7): the R variant on R data, and the
''' host-script variant up to the host's script engine.
''' </summary>
Public Class RSaveTests
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    ''' <summary>
    ''' The host stand-in records scripts and runs none. For the host-script variant to get a result
    ''' through the dialog, this host does the engine's part that the dialog checks: each file a
    ''' dump_to_file names gets a copy of the data the script read (none for a result named in Empty,
    ''' as for a selection of no rows), and write_to_text_file writes its value.
    ''' </summary>
    Friend Class EngineHost
        Inherits Host.VmsHost
        Public Empty As String() = {}
        Public Sub New(ByVal folder As String)
            MyBase.New(folder, 1, "dh")
        End Sub

        Public Shadows Function runMyScript(ByVal scriptFile As String, ByVal caption As String) As Boolean
            If Not MyBase.runMyScript(scriptFile, caption) Then Return False
            Dim script As String = File.ReadAllText(scriptFile, SJIS)
            Dim input As String = Regex.Match(script, "read_file\(\s*""([^""]*)""").Groups(1).Value
            For Each m As Match In Regex.Matches(script, "dump_to_file\(([^,]*),\s*""([^""]*)""")
                If Not Empty.Contains(m.Groups(1).Value.Trim()) Then File.Copy(input, m.Groups(2).Value, True)
            Next
            For Each m As Match In Regex.Matches(script, "write_to_text_file\(([^,]*),\s*""([^""]*)""")
                File.WriteAllText(m.Groups(2).Value, m.Groups(1).Value)
            Next
            Return True
        End Function
    End Class

    ''' <summary>An EngineHost whose parent 2 outputs the README's sample data (id, name, price; 3 rows); input is its file.</summary>
    Friend Shared Function SalesEngine(ByRef input As String) As EngineHost
        Dim host As New EngineHost(TestDb.NewFolder())
        Dim csv As String = Path.Combine(host.WorkFolder, "sales.csv")
        File.WriteAllText(csv, "id,name,price" & vbLf & "1,apple,120.5" & vbLf & "2,orange,80" & vbLf & "3,apple,150" & vbLf)
        input = host.addParent(2, "sales", csv)
        Return host
    End Function

    ''' <summary>The README's R data: vrp1 of R environment 1 holds the data frame sales; its pointer .vdt is the input.</summary>
    Friend Shared Function RHost() As Host.VmsHost
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        AddRDataInput(host, "sales", "sales", "data.frame(id = 1:3, name = c('apple', 'orange', 'apple'), price = c(120.5, 80, 150))", "sales")
        Return host
    End Function

    ''' <summary>Column selection of id and price under the selected data, executed.</summary>
    Friend Shared Sub SelectColumns(ByVal f As frmDataHandling, ByVal result As String)
        f.TabControl.SelectedIndex = 1
        For i As Integer = 0 To f.ColSel_DataGridView.RowCount - 1
            f.ColSel_DataGridView(0, i).Value = (f.ColSel_DataGridView(1, i).Value.ToString() <> "name")
        Next
        f.ColSel_ResultTextBox.Text = result
        Assert.Empty(RExecuteTests.Execute(f))
    End Sub

    ''' <summary>Ticks "don't show again" and answers Yes.</summary>
    Private Shared Sub YesNoAgain(ByVal f As Form)
        Dim box As frmModalMsgBox = TryCast(f, frmModalMsgBox)
        If box IsNot Nothing Then box.CheckBox.Checked = True
        Modal.Accept(f)
    End Sub

    ''' <summary>
    ''' A dialog session of the R variant: result cs (every column but name of the root rootIndex)
    ''' and, when hideSecond, a second result cs2 that the user hides from the tree's menu, and an
    ''' empty result none (price > 1000, which no row meets) when withEmpty; then Close (the question
    ''' answered Yes with "don't show again"). The messages of the close.
    ''' </summary>
    Private Shared Function SavedR(ByVal host As Host.VmsHost, ByVal hideSecond As Boolean, Optional ByVal rootIndex As Integer = 0,
                                   Optional ByVal withEmpty As Boolean = False) As List(Of String)
        Using f As frmDataHandling = OpenDialog(New RProbe, host)
            Dim root As TreeNode = f.TargetTableTreeView.Nodes(rootIndex)
            f.TargetTableTreeView.SelectedNode = root
            SelectColumns(f, "cs")
            If hideSecond Then
                f.TargetTableTreeView.SelectedNode = root
                SelectColumns(f, "cs2")
                f.TargetTableTreeView.SelectedNode = root.Nodes(1)
                f.TargetMenuItem_visible.PerformClick()
                f.TargetTableTreeView.SelectedNode = root
                Assert.False(root.Nodes(1).Checked)
                Assert.Equal(Drawing.SystemColors.GrayText, root.Nodes(1).ForeColor)
            End If
            If withEmpty Then
                f.TargetTableTreeView.SelectedNode = root
                f.TabControl.SelectedIndex = 0
                f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value = "none"
                RExecuteTests.RowCondition(f, 0, "price", ">", "1000")
                Assert.Empty(RExecuteTests.Execute(f))
            End If
            Dim m As New Modal(AddressOf YesNoAgain)
            m.Run(Sub() f.CloseButton.PerformClick())
            Return m.Messages
        End Using
    End Function

    ''' <summary>The host's run of the icon; a failed run would open the dialog, which is then closed.</summary>
    Private Shared Function Run(ByVal start As clsStartBaseDataHandling) As Boolean
        Dim ok As Boolean
        Dim m As New Modal
        m.Run(Sub() ok = start.run())
        Assert.Empty(m.Messages)
        Return ok
    End Function

    Friend Shared Function Lines(ByVal file As String) As String()
        Return IO.File.ReadAllLines(file, SJIS)
    End Function

    <Fact>
    Public Sub CloseDeletesHiddenResultsAndSavesInfoFilesOutputsAndRData()
        Dim host As Host.VmsHost = RHost()
        Assert.Equal({"非表示データは全て削除されます。よろしいですか？"}, SavedR(host, True))

        ' the info files follow the first result's name
        Dim ifo As String = Path.Combine(host.WorkFolder, "vdmNode1.cs.ifo")
        Assert.Equal(ifo, host.getMyInfoFile())
        Assert.Empty(Directory.GetFiles(host.WorkFolder, "vdmNode1.noName.*"))
        Dim main() As String = Lines(ifo)
        Assert.Contains("入力テーブル名=input", main)
        Assert.Contains("出力テーブル名=cs", main)
        Assert.Contains("出力データ形式=R", main)
        Assert.Contains("cs <- vrp.RColSelection(input,""id"",""price"")", main)
        Dim data() As String = Lines(ifo & "Data")
        Assert.Contains("非表示削除確認=1", data)
        Assert.Contains("結果数=2", data)
        Assert.Contains("結果1=table\cs,1,4,1", data)
        Assert.Contains("結果2=table\cs2,0,4,1", data)
        Assert.Contains("実行2=cs2", Lines(ifo & "Spt"))
        Assert.Contains("列名=id,price", Lines(ifo & "GUI"))

        ' the host is told the one visible output and gets its R-data pointer and .RData
        Assert.Contains("[setIOInfoS] inputs 1 (input, changeable True), outputs 1 (cs, changeable True)",
                        File.ReadAllLines(host.LogFile))
        Assert.Equal({"vrpparameter,vrpvalue", "REnvID,1", "RID,2", "name,cs"},
                     File.ReadAllLines(host.getOutputVdtFile(0)))
        Assert.False(File.Exists(Path.Combine(host.WorkFolder, "vdmNode1.cs2.vdt")))
        Assert.Equal("3 2 cs", RRun("load(commandArgs(TRUE)[1]); load(commandArgs(TRUE)[2]); cat(dim(output), names(vrp2))",
                                   Path.Combine(host.WorkFolder, "vdmNode1.cs.RData"),
                                   Path.Combine(host.systemUserRoot, "RSession", "1", ".RData")))
    End Sub

    <Fact>
    Public Sub ReopenBringsTreeResultsAndScriptsBack()
        Dim host As Host.VmsHost = RHost()
        SavedR(host, True, withEmpty:=True)

        Using f As frmDataHandling = OpenDialog(New RProbe, host)
            Dim root As TreeNode = f.TargetTableTreeView.Nodes(0)
            Assert.Equal("sales.sales", root.Text)
            Assert.Equal({"cs", "cs2", "none"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({True, False, True}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Checked))

            ' the first selection after loading replays the top visible result, the last one: the
            ' empty none, on the row-selection tab (under Mono the tree selects while loading, not on showing)
            f.TargetTableTreeView.SelectedNode = Nothing
            f.TargetTableTreeView.SelectedNode = root
            Assert.Equal(0, f.TabControl.SelectedIndex)
            Assert.Equal("none", f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value)
            ' the saved results are read back from R: the empty one kept its output and has no rows
            f.TargetTableTreeView.SelectedNode = root.Nodes(2)
            Assert.Equal("0 行", f.DataInfoRowLabel.Text)
            Assert.Equal("3 列", f.DataInfoColLabel.Text)
            f.TargetTableTreeView.SelectedNode = root.Nodes(0)
            Assert.Equal("3 行", f.DataInfoRowLabel.Text)
            Assert.Equal("2 列", f.DataInfoColLabel.Text)
            ' replaying from the menu brings the saved scripts and settings back too
            Dim m As New Modal
            m.Run(Sub() f.TargetMenuItem_replay.PerformClick())
            Assert.Equal({"cs の実行パラメータを再現しますか？"}, m.Messages)
            Assert.Equal(1, f.TabControl.SelectedIndex)
            Assert.Equal("cs", f.ColSel_ResultTextBox.Text)
            Assert.Equal({True, False, True}, Enumerable.Range(0, 3).Select(Function(i) CBool(f.ColSel_DataGridView(0, i).Value)))
        End Using
    End Sub

    <Fact>
    Public Sub RunRecomputesForgetRemovesAndExportWritesTheRSource()
        Dim host As Host.VmsHost = RHost()
        SavedR(host, False)
        Dim output As String = host.getOutputVdtFile(0)
        Dim rdata As String = Path.ChangeExtension(output, ".RData")
        Dim session As String = Path.Combine(host.systemUserRoot, "RSession", "1", ".RData")

        Dim start As New RProbe
        Assert.NotNull(OpenDialog(start, host, show:=False))
        start.forgetResult(host)
        Assert.False(File.Exists(output))
        Assert.False(File.Exists(rdata))
        Assert.Equal("FALSE", RRun("load(commandArgs(TRUE)[1]); cat(exists('vrp2'))", session))

        Assert.True(Run(start))
        Assert.True(File.Exists(output))
        Assert.True(start.RunMenu("Rソースエクスポート"))
        Dim dir As String = Path.Combine(host.systemUserRoot, "RSource", "vdmNode1")
        Assert.Contains("[printMsgToVMS] Rスクリプトが(" & dir & ")にエクスポートされました", File.ReadAllLines(host.LogFile))
        ' the R source recomputes what run saved
        Assert.Equal("TRUE TRUE", RRun("source(commandArgs(TRUE)[1]); r <- cs; load(commandArgs(TRUE)[2]); a <- identical(r, output); " &
                                      "load(commandArgs(TRUE)[3]); cat(a, identical(r, vrp2$cs))",
                                      Path.Combine(dir, "main.R"), rdata, session))
        start.Form.Dispose()

        ' beside it an input of two data frames: the source binds one input per data frame as the
        ' dialog numbers them (input1 sales, input2 shops, input3 staff); the result is of staff
        host = New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        RRun("vrp1 <- list(sales = data.frame(id = 1:3, name = c('a', 'b', 'c'))); " &
             "vrp2 <- list(shops = data.frame(id = 1:2, name = c('x', 'y')), staff = data.frame(id = 4:6, name = c('p', 'q', 'r'), age = c(30, 41, 25))); " &
             "save(vrp1, vrp2, file = commandArgs(TRUE)[1])", REnv1(host))
        AddRDataParent(host, 2, "sales", 1, "sales")
        AddRDataParent(host, 3, "multi", 2, Nothing)
        SavedR(host, False, 2)
        start = New RProbe
        Assert.NotNull(OpenDialog(start, host, show:=False))
        Assert.True(start.RunMenu("Rソースエクスポート"))
        Assert.Equal("TRUE 3 2", RRun("source(commandArgs(TRUE)[1]); load(commandArgs(TRUE)[2]); cat(identical(cs, output), dim(output))",
                                      Path.Combine(host.systemUserRoot, "RSource", "vdmNode1", "main.R"), Path.ChangeExtension(host.getOutputVdtFile(0), ".RData")))
        start.Form.Dispose()
    End Sub

    <Fact>
    Public Sub HostScriptVariantHandsTheHostTheMergedScript()
        Dim input As String = Nothing
        Dim host As EngineHost = SalesEngine(input)

        Using f As frmDataHandling = OpenDialog(New HostProbe, host)
            SelectColumns(f, "cs")
            f.CloseButton.PerformClick()
        End Using
        Dim ifo As String = Path.Combine(host.WorkFolder, "vdmNode1.cs.ifo")
        Assert.True(File.Exists(ifo & "Data") AndAlso File.Exists(ifo & "Spt") AndAlso File.Exists(ifo & "GUI"))
        Assert.True(File.Exists(host.getOutputVdtFile(0)))
        Dim main() As String = Lines(ifo)
        Assert.Contains("出力テーブル名=cs", main)
        Assert.Contains("cs = table(""id"",""price"");", main)
        Assert.DoesNotContain(main, Function(l) l.Contains("dump_to_file"))

        Dim start As New HostProbe
        Assert.NotNull(OpenDialog(start, host, show:=False))
        Assert.True(Run(start))
        start.Form.Dispose()
        Dim log As String = File.ReadAllText(host.LogFile)
        Dim last As String = log.Substring(log.LastIndexOf("[runScript]"))
        Assert.Contains("table = read_file(""" & input & """);" & vbCrLf & "cs = table(""id"",""price"");", last)
    End Sub
End Class
