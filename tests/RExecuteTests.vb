Imports vmsDataHandling
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' The R variant's dialog on R data: Execute on each tab, overwriting a result, and the data tree
''' (delete, replay). R runs each step (stubs/VRPCore).
''' </summary>
Public Class RExecuteTests

    ''' <summary>
    ''' A host whose one parent outputs R data: the data frame sales (4 rows: id, name, price, day)
    ''' of vrp1 in R environment 1, as the README's "R data" makes it.
    ''' </summary>
    Private Shared Function NewRHost() As Host.VmsHost
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        AddRDataInput(host, "sales", "sales", "data.frame(id = 1:4, " &
            "name = c('apple', 'orange', 'apple', 'kiwi'), price = c(120.5, 80, 150, 60), " &
            "day = c('2024-01-15', '2024-02-01', '2024-02-20', '2024-03-05'), stringsAsFactors = FALSE)")
        Return host
    End Function

    ''' <summary>A user's action, answering the dialogs it opens; their texts.</summary>
    Friend Shared Function Answered(ByVal action As Action, Optional ByVal m As Modal = Nothing) As List(Of String)
        m = If(m, New Modal)
        m.Run(action)
        Return m.Messages
    End Function

    ''' <summary>Execute as the user clicks it; the texts of the dialogs it opened.</summary>
    Friend Shared Function Execute(ByVal f As frmDataHandling, Optional ByVal m As Modal = Nothing) As List(Of String)
        Return Answered(AddressOf f.NewExeButton.PerformClick, m)
    End Function

    ''' <summary>
    ''' The result node under the input: selecting it shows its rows and columns (from R), and its
    ''' .vdt points at it in the R object.
    ''' </summary>
    Private Shared Function Result(ByVal f As frmDataHandling, ByVal name As String, ByVal rows As Integer, ByVal cols As Integer) As TreeNode
        Dim node As TreeNode = f.TargetTableTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = name)
        f.TargetTableTreeView.SelectedNode = node
        Assert.Equal(rows & " 行", f.DataInfoRowLabel.Text)
        Assert.Equal(cols & " 列", f.DataInfoColLabel.Text)
        Assert.Contains("name," & name, File.ReadAllText(ActiveDataInfo.DataPath))
        Return node
    End Function

    ''' <summary>A drop-down choice in the row-selection grid: the tab's AfterCellListCloseUp.</summary>
    Private Shared Sub Picked(ByVal f As frmDataHandling, ByVal cell As UltraGridCell)
        Dim tab As Object = GetType(frmDataHandling).GetField("m_rowSelection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        tab.RowSelGrid_AfterCellListCloseUp(f.RowSel_UltraGrid, New CellEventArgs(cell))
    End Sub

    ''' <summary>Row selection of result row r: column, operator, target; the NOT name when given.</summary>
    Friend Shared Sub RowCondition(ByVal f As frmDataHandling, ByVal r As Integer, ByVal col As String, ByVal op As String,
                                    ByVal target As String, Optional ByVal notName As String = Nothing)
        Dim cond As UltraGridRow = f.RowSel_UltraGrid.Rows(r).ChildBands(0).Rows(0)
        cond.Cells("列名").Value = col
        Picked(f, cond.Cells("列名"))
        cond.Cells("条件演算").Value = op
        cond.Cells("対象").Value = target
        If notName IsNot Nothing Then f.RowSel_UltraGrid.Rows(r).Cells("NOT結果名").Value = notName
    End Sub

    <Fact>
    Public Sub RowSelectionMakesResultAndNotResult()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value = "dear"
            RowCondition(f, 0, "price", ">=", "80", "cheap")
            Assert.Empty(Execute(f))
            ' of the input's 4 rows, price >= 80 holds for 3
            Assert.Equal({"dear", "cheap"}, f.TargetTableTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Result(f, "dear", 3, 4)
            Result(f, "cheap", 1, 4)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyResultIsAddedWithItsFileAndNoRows()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value = "none"
            RowCondition(f, 0, "price", ">", "1000")
            Assert.Empty(Execute(f))
            Assert.Equal({"none"}, f.TargetTableTreeView.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.True(OutputInfo(f, "none").ExistVdt)
            Result(f, "none", 0, 4)
        End Using
    End Sub

    ''' <summary>R reserved words (the part's resources) are refused as result names, NOT result names included, and R is handed nothing.</summary>
    <Fact>
    Public Sub ReservedWordAsResultNameIsRefusedForRData()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            Dim refused = Function(word As String) {"結果名「" & word & "」は予約語のため使用できません。"}
            f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value = "if"
            RowCondition(f, 0, "price", ">=", "100")
            Assert.Equal(refused("if"), Execute(f))
            ' a name that is no reserved word passes, and its NOT result name is checked
            f.RowSel_UltraGrid.Rows(0).Cells("結果名").Value = "dear"
            RowCondition(f, 0, "price", ">=", "100", "if")
            Assert.Equal(refused("if"), Execute(f))

            f.TabControl.SelectedIndex = 1
            For Each word As String In {"function", "NA_integer_"}
                f.ColSel_ResultTextBox.Text = word
                Assert.Equal(refused(word), Execute(f))
            Next
            Assert.Equal(0, f.TargetTableTreeView.Nodes(0).Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnSelectionKeepsTheTickedColumns()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            Assert.Empty(SelectColumns(f, "np", {"name", "price"}))
            Result(f, "np", 4, 2)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnAdditionAddsAColumn()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            f.TabControl.SelectedIndex = 2
            DialogTests.TypeIn(f.ColAdd_DataGridView, 0, 0, "tax")
            DialogTests.TypeIn(f.ColAdd_DataGridView, 1, 0, "input[,""price""] * 0.1")
            f.ColAdd_ResultTextBox.Text = "taxed"
            Assert.Empty(Execute(f))
            Result(f, "taxed", 4, 5)
        End Using
    End Sub

    <Fact>
    Public Sub AggregationCountsPerKey()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            f.TabControl.SelectedIndex = 3
            Dim keys As List(Of String) = f.Agg_KeyCheckedListBox.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList()
            f.Agg_KeyCheckedListBox.SetItemChecked(keys.FindIndex(Function(k) k.Contains("name")), True)
            f.Agg_ResultTextBox.Text = "perName"
            Assert.Empty(Execute(f))
            ' apple, orange, kiwi: the key and its count
            Result(f, "perName", 3, 2)
        End Using
    End Sub

    <Fact>
    Public Sub DateTimeSplitsTheDate()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            f.TabControl.SelectedIndex = 4
            f.Date_TgtColComboBox.SelectedItem = "day"
            f.Date_SepItemCheckBox.Checked = True
            f.Date_SepItemCheckedListBox.SetItemChecked(0, True)
            f.Date_SepItemCheckedListBox.SetItemChecked(1, True)
            f.Date_ResultTextBox.Text = "ym"
            Assert.Empty(Execute(f))
            Result(f, "ym", 4, 2)
        End Using
    End Sub
    ''' <summary>Column selection from the selected data: the ticked columns, the result name, Execute.</summary>
    Private Shared Function SelectColumns(ByVal f As frmDataHandling, ByVal name As String, ByVal cols() As String,
                                          Optional ByVal m As Modal = Nothing) As List(Of String)
        f.TabControl.SelectedIndex = 1
        For r As Integer = 0 To f.ColSel_DataGridView.RowCount - 1
            f.ColSel_DataGridView(0, r).Value = cols.Contains(CStr(f.ColSel_DataGridView(1, r).Value))
        Next
        f.ColSel_ResultTextBox.Text = name
        Return Execute(f, m)
    End Function

    ''' <summary>The input with result np (name, price) and, made from np, result child (name).</summary>
    Private Shared Function OpenWithChild() As frmDataHandling
        Dim f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
        Assert.Empty(SelectColumns(f, "np", {"name", "price"}))
        f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0).Nodes(0)
        Assert.Empty(SelectColumns(f, "child", {"name"}))
        f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0)
        Return f
    End Function

    ''' <summary>Presses OK or Cancel on the overwrite question.</summary>
    Private Shared Function Confirm(ByVal ok As Boolean) As Modal
        Return New Modal(Sub(d As Form)
                             Dim c As frmConfirmResult = DirectCast(d, frmConfirmResult)
                             If ok Then c.doExeBtn.PerformClick() Else c.CancelBtn.PerformClick()
                         End Sub)
    End Function

    <Fact>
    Public Sub OverwriteOkReplacesTheResultAndWhatWasMadeFromIt()
        Using f As frmDataHandling = OpenWithChild()
            Dim messages As List(Of String) = SelectColumns(f, "np", {"id"}, Confirm(True))
            Assert.Single(messages)
            Assert.Contains("np", messages(0))
            Dim np As TreeNode = Result(f, "np", 4, 1)
            Assert.Equal(0, np.Nodes.Count)
            Assert.Equal(1, f.TargetTableTreeView.Nodes(0).Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub OverwriteCancelKeepsTheResult()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            Assert.Empty(SelectColumns(f, "np", {"name", "price"}))
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0)
            Assert.Single(SelectColumns(f, "np", {"id"}, Confirm(False)))
            Result(f, "np", 4, 2)
            Assert.Equal(1, f.TargetTableTreeView.Nodes(0).Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CloseCancelledForAHiddenResultStillAsksBeforeOverwriting()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            Assert.Empty(SelectColumns(f, "np", {"name", "price"}))
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0)
            Assert.Empty(SelectColumns(f, "hidden", {"id"}))
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0).Nodes(1)
            f.TargetMenuItem_visible.PerformClick()
            ' No to deleting the hidden result cancels the close
            Dim no As New Modal(Sub(d As Form) DirectCast(d, frmModalMsgBox).NO_Button.PerformClick())
            no.Run(AddressOf f.CloseButton.PerformClick)
            Assert.Single(no.Messages)
            Assert.False(f.IsDisposed)
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0)
            Dim messages As List(Of String) = SelectColumns(f, "np", {"id"}, Confirm(False))
            Assert.Single(messages)
            Assert.Contains("np", messages(0))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheResultAndWhatWasMadeFromIt()
        Using f As frmDataHandling = OpenWithChild()
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0).Nodes(0)
            Dim m As New Modal
            m.Run(Sub() f.TargetMenuItem_delete.PerformClick())
            Assert.Single(m.Messages)
            Assert.Contains("削除対象結果: np,child", m.Messages(0))
            Assert.Equal(0, f.TargetTableTreeView.Nodes(0).Nodes.Count)
            ' gone from the R object too
            Assert.False(RModCommon.m_RUtils.RObjExists(1, 2, "np"))
        End Using
    End Sub

    ''' <summary>Deleting a result by name (as overwriting does) while its parent is selected asks about that result.</summary>
    <Fact>
    Public Sub DeleteByNameAsksAboutThatResult()
        Using f As frmDataHandling = OpenWithChild()
            Dim messages As List(Of String) = Answered(Sub() GetType(frmDataHandling).GetMethod("deleteData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {"np", True}))
            Assert.Single(messages)
            Assert.Contains("削除対象結果: np,child", messages(0))
            Assert.Equal(0, f.TargetTableTreeView.Nodes(0).Nodes.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The R object of the result is gone from the R session (vrp2 removed), so deleting the result
    ''' fails: it stays, and the host's viewer (shown as the host shows the dialog) gets it back.
    ''' </summary>
    <Fact>
    Public Sub FailedDeleteKeepsTheResultInTheViewer()
        Dim host As Host.VmsHost = NewRHost()
        Dim addin As New RProbe
        Assert.NotNull(OpenDialog(addin, host, show:=False))
        Dim added = Function(data As String) File.ReadAllLines(host.LogFile).Count(Function(l) l.StartsWith("[gv2client] Add " & data & " np "))
        Dim viewerAdds As Integer
        Dim kept As Boolean
        Dim m As New Modal(Sub(d As Form)
                               Dim f As frmDataHandling = TryCast(d, frmDataHandling)
                               If f Is Nothing Then Modal.Accept(d) : Return
                               Try
                                   SelectColumns(f, "np", {"name", "price"})
                                   Dim np As TreeNode = f.TargetTableTreeView.Nodes(0).Nodes(0)
                                   Dim file As String = OutputInfo(f, "np").DataPath
                                   RRun("f <- commandArgs(TRUE)[1]; load(f); rm(vrp2); save(list = ls(), file = f)", REnv1(host))
                                   f.TargetTableTreeView.SelectedNode = np
                                   f.TargetMenuItem_delete.PerformClick()
                                   kept = np.TreeView Is f.TargetTableTreeView
                                   Dim clock As Stopwatch = Stopwatch.StartNew()
                                   Do
                                       viewerAdds = added(file)
                                       Threading.Thread.Sleep(100)
                                   Loop Until viewerAdds = 2 OrElse clock.Elapsed.TotalSeconds > 30
                               Finally
                                   f.CloseButton.PerformClick()
                               End Try
                           End Sub)
        Try
            m.Run(Sub() addin.show())
            Assert.True(kept)
            Assert.Equal(2, viewerAdds)
        Finally
            ViewerTests.CloseViewers(host)
        End Try
    End Sub

    <Fact>
    Public Sub ReplayBringsBackTheTabAndItsSettings()
        Using f As frmDataHandling = OpenDialog(New RProbe, NewRHost())
            Assert.Empty(SelectColumns(f, "np", {"name", "price"}))
            f.TabControl.SelectedIndex = 0
            f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0).Nodes(0)
            Dim m As New Modal
            m.Run(Sub() f.TargetMenuItem_replay.PerformClick())
            Assert.Equal({"np の実行パラメータを再現しますか？"}, m.Messages)
            AssertColumnSelection(f, "np", {"name", "price"})
        End Using
    End Sub

    ''' <summary>The column-selection tab is shown with this result name and these columns ticked.</summary>
    Private Shared Sub AssertColumnSelection(ByVal f As frmDataHandling, ByVal name As String, ByVal cols() As String)
        Assert.Equal(1, f.TabControl.SelectedIndex)
        Assert.Equal(name, f.ColSel_ResultTextBox.Text)
        Dim ticked As New List(Of String)
        For r As Integer = 0 To f.ColSel_DataGridView.RowCount - 1
            If CBool(f.ColSel_DataGridView(0, r).Value) Then ticked.Add(CStr(f.ColSel_DataGridView(1, r).Value))
        Next
        Assert.Equal(cols, ticked)
    End Sub
End Class
