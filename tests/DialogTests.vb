Imports System.Reflection
Imports vmsDataHandling
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' The data-handling dialog (host-script variant) driven as the host and a user do: the host
''' stand-in, initSet/loadObject, then the form's controls. Execute hands the host a script, which
''' the stand-in records in host.log.
''' </summary>
Public Class DialogTests
    ''' <summary>
    ''' Four columns and three rows, with apple twice and orange once. The tests below count on
    ''' these figures: "3 行", "4 列", "apple 2" and a smallest price of 80.
    ''' </summary>
    Private Const Sales As String = "id,name,price,day" & vbLf & "1,apple,120.5,2024/01/05" & vbLf &
        "2,orange,80,2024/02/10" & vbLf & "3,apple,150,2024/03/15" & vbLf

    ''' <summary>A host whose icon has one input per csv text (captions in1, in2, …); the dialog loaded and shown.</summary>
    Friend Shared Function Open(ByRef host As Host.VmsHost, ParamArray inputs() As String) As frmDataHandling
        Dim d As String = TestDb.NewFolder()
        host = New Host.VmsHost(d, 1, "dh")
        For i As Integer = 0 To inputs.Length - 1
            Dim f As String = Path.Combine(d, "in" & (i + 1) & ".vdt")
            File.WriteAllText(f, inputs(i))
            ' Parent keys start at 2. Key 1 is the icon's own key, given to VmsHost above.
            host.addParent(CShort(i + 2), "in" & (i + 1), f)
        Next
        ' HostProbe here and RProbe in the replay test choose the variant that OpenDialog opens.
        Return OpenDialog(New HostProbe, host)
    End Function

    ''' <summary>Presses Execute, answering every dialog; returns the messages shown.</summary>
    Friend Shared Function Execute(ByVal form As frmDataHandling) As List(Of String)
        Dim m As New Modal
        ' Execute is pressed inside Modal, so every message box it raises is answered and its text
        ' is returned.
        m.Run(Sub() form.NewExeButton.PerformClick())
        Return m.Messages
    End Function

    ''' <summary>The last script the add-in handed the host (host.log).</summary>
    Friend Shared Function LastScript(ByVal host As Host.VmsHost) As String
        Dim log As String = File.ReadAllText(host.LogFile)
        ' The text from the last marker to the end of the log. It is empty when no script has been
        ' handed over yet.
        Dim at As Integer = log.LastIndexOf("(recorded, not run)")
        Return If(at < 0, "", log.Substring(at))
    End Function

    ''' <summary>The number of scripts the host has been handed so far.</summary>
    Private Shared Function ScriptCount(ByVal host As Host.VmsHost) As Integer
        ' Splitting on the marker gives one more piece than there are markers. For example, two
        ' scripts give three pieces and a count of 2.
        Return File.ReadAllText(host.LogFile).Split(New String() {"(recorded, not run)"}, StringSplitOptions.None).Length - 1
    End Function

    ''' <summary>Types text into a DataGridView cell as a user does (edit, text, leave the cell).</summary>
    Friend Shared Sub TypeIn(ByVal grid As DataGridView, ByVal col As Integer, ByVal row As Integer, ByVal text As String)
        ' BeginEdit acts on the current cell, so that cell is set first. EndEdit then commits the
        ' typed text to the cell.
        grid.CurrentCell = grid(col, row)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.EndEdit()
    End Sub


    ''' <summary>A left click on a DataGridView cell (mouse down, then click), as the grid raises them.</summary>
    Friend Shared Sub ClickCell(ByVal grid As DataGridView, ByVal col As Integer, ByVal row As Integer)
        grid.CurrentCell = grid(col, row)
        ' Mouse down comes before click, in the order the grid raises them. (1,1) is a point
        ' inside the cell.
        Raise(grid, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(col, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
        Raise(grid, "OnCellClick", New DataGridViewCellEventArgs(col, row))
    End Sub

    ''' <summary>Calls a control's protected On… method, which raises the event as a user's action does.</summary>
    Friend Shared Sub Raise(ByVal target As Object, ByVal onMethod As String, ByVal e As EventArgs)
        ' The On… methods are protected, so NonPublic is needed. Matching on the argument's type
        ' picks the one overload. The handlers run before Invoke returns.
        target.GetType().GetMethod(onMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
                                   Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' The row-selection grid as a user sees it: the stand-in grid shows its rows in a
    ''' DataGridView; clicks, picks and key presses go to that view.
    ''' </summary>
    Friend Class GridUser
        Private ReadOnly m_view As DataGridView

        Public Sub New(ByVal grid As UltraGrid)
            m_view = grid.Controls.OfType(Of DataGridView)().First()
        End Sub

        ''' <summary>The view position (row; col through ByRef) of a grid cell, once the view is up to date.</summary>
        Private Function At(ByVal cell As UltraGridCell, ByRef col As Integer) As Integer
            ' Pending messages are run first, so the view's rows reflect the grid's latest state.
            Application.DoEvents()
            For i As Integer = 0 To m_view.Rows.Count - 1
                Dim line As Object = m_view.Rows(i).Tag
                ' Each view row's Tag has fields Row and Cols, read by reflection. The row is
                ' matched by reference to the cell's grid row.
                If line.GetType().GetField("Row").GetValue(line) IsNot cell.Row Then Continue For
                Dim cols As Object() = CType(line.GetType().GetField("Cols").GetValue(line), Object())
                ' Plus one, because view column 0 is the +/- column that Toggle clicks. A cell
                ' whose column is Cols(0) is view column 1.
                col = Array.IndexOf(cols, cell.Column) + 1
                Return i
            Next
            ' A cell whose row is not in the view, for example under a collapsed row, cannot be
            ' clicked.
            Throw New InvalidOperationException("cell not shown")
        End Function

        Private Sub MouseClick(ByVal col As Integer, ByVal row As Integer)
            ' After the event, DoEvents lets the view apply what the click changed before the next
            ' step.
            Raise(m_view, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(col, row, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            Application.DoEvents()
        End Sub

        Public Sub Click(ByVal cell As UltraGridCell)
            Dim col As Integer, row As Integer = At(cell, col)
            m_view.CurrentCell = m_view(col, row)
            MouseClick(col, row)
        End Sub

        ''' <summary>Clicks the +/- of a row.</summary>
        Public Sub Toggle(ByVal row As UltraGridRow)
            Dim col As Integer, r As Integer = At(row.Cells(0), col)
            ' Only the row is looked up. The click always goes to view column 0, the +/- column.
            MouseClick(0, r)
        End Sub

        Public Sub DoubleClick(ByVal cell As UltraGridCell)
            Dim col As Integer, row As Integer = At(cell, col)
            Raise(m_view, "OnCellDoubleClick", New DataGridViewCellEventArgs(col, row))
            Application.DoEvents()
        End Sub

        ''' <summary>Opens a cell's drop-down and picks the item shown as text.</summary>
        Public Sub Pick(ByVal cell As UltraGridCell, ByVal text As String)
            Dim col As Integer, row As Integer = At(cell, col)
            m_view.CurrentCell = m_view(col, row)
            MouseClick(col, row)
            ' The click leaves the view editing the cell with a ComboBox.
            Dim cb As ComboBox = CType(m_view.EditingControl, ComboBox)
            cb.SelectedItem = text
            ' Setting SelectedItem alone raises no commit, so the commit event is raised as a
            ' user's pick would raise it.
            Raise(cb, "OnSelectionChangeCommitted", EventArgs.Empty)
            Application.DoEvents()
            Application.DoEvents()
        End Sub

        Public Sub TypeIn(ByVal cell As UltraGridCell, ByVal text As String)
            Dim col As Integer, row As Integer = At(cell, col)
            DialogTests.TypeIn(m_view, col, row, text)
            Application.DoEvents()
        End Sub

        ''' <summary>Selects a row's line and presses Delete.</summary>
        Public Sub Delete(ByVal row As UltraGridRow)
            Dim col As Integer, r As Integer = At(row.Cells(0), col)
            ' The selection is cleared first so that Delete acts on this one row only.
            m_view.ClearSelection()
            m_view.Rows(r).Selected = True
            Raise(m_view, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Application.DoEvents()
        End Sub
    End Class

    <Fact>
    Public Sub SelectingAnInputShowsItsSizeAndFillsEveryTab()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, "a,b" & vbLf & "1,x" & vbLf, Sales)
            Dim tree As TreeView = form.TargetTableTreeView
            ' in2 holds the Sales text, so the labels show its 3 rows and 4 columns.
            form.TargetTableTreeView.SelectedNode = tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "in2")
            Application.DoEvents()
            Assert.Equal("3 行", form.DataInfoRowLabel.Text)
            Assert.Equal("4 列", form.DataInfoColLabel.Text)

            Dim cols As String() = {"id", "name", "price", "day"}
            Dim list = Function(items As IEnumerable) items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
            ' Cell 1 of each column-selection row holds the column name.
            Assert.Equal(cols, form.ColSel_DataGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
            ' Each tab's result name starts as the tab's name followed by 1.
            Assert.Equal({"列選択1", "列追加1", "集計1", "日時処理1"},
                         {form.ColSel_ResultTextBox.Text, form.ColAdd_ResultTextBox.Text, form.Agg_ResultTextBox.Text, form.Date_ResultTextBox.Text})
            Assert.Contains("price", String.Join(" ", list(form.ColAdd_ListBox.Items)))
            Assert.Contains("name<文字列>", list(form.Agg_KeyCheckedListBox.Items))
            Assert.Contains("name", String.Join(" ", list(form.Date_TgtColComboBox.Items)))
            ' the row selection's column drop-down offers the columns and the row number
            Dim names As Infragistics.Win.ValueListItemsCollection = form.RowSel_UltraGrid.DisplayLayout.Bands(1).Columns("列名").ValueList.ValueListItems
            ' Band 1 is the conditions band. Its column list offers the data's columns in order,
            ' with the row-number entry last.
            Assert.Equal(cols.Concat({"--行番号--"}), Enumerable.Range(0, names.Count).Select(Function(i) names(i).DisplayText))
        End Using
    End Sub
    <Fact>
    Public Sub RowSelectionOfAStringAndANumericConditionGivesItsScript()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            Dim g As New GridUser(form.RowSel_UltraGrid)
            Dim result As UltraGridRow = form.RowSel_UltraGrid.Rows(0)
            ' The bands nest: the result row, then its conditions, then (one level down) a
            ' condition's distinct values.
            Dim cond As UltraGridRow = result.ChildBands(0).Rows(0)
            g.Pick(cond.Cells("列名"), "name")
            ' the condition's distinct values with their counts; the user ticks "apple"
            g.Toggle(cond)
            Dim values As RowsCollection = cond.ChildBands(0).Rows
            g.DoubleClick(values(0).Cells("件数"))
            ' The values are listed with their counts from Sales: apple 2, orange 1.
            Assert.Equal({"apple 2", "orange 1"}, Enumerable.Range(0, values.Count).Select(Function(i) values(i).Cells("内容").Text & " " & values(i).Cells("件数").Text))
            g.Click(values(0).Cells("選択"))
            ' Each ticked value is written into the target followed by a comma, so ticking apple
            ' alone gives "apple,".
            Assert.Equal("apple,", cond.Cells("対象").Text)

            form.RowSel_AddCondButton.PerformClick()
            Dim cond2 As UltraGridRow = result.ChildBands(0).Rows(1)
            g.Pick(cond2.Cells("列名"), "price")
            g.Pick(cond2.Cells("条件演算"), "≧")
            g.DoubleClick(cond2.Cells("最小"))
            ' The double-click fills the smallest price in Sales (80, 120.5, 150), shown with two
            ' decimals.
            Assert.Equal("80.00", cond2.Cells("最小").Text)
            ' the target is empty: the tab's own check refuses
            Assert.Equal({"結果名「行選択1」の条件対象に空欄があります。"}, Execute(form))
            ' The blank target is filled, so the next Execute passes the tab's check.
            g.TypeIn(cond2.Cells("対象"), "100")

            ' a third condition, then deleted again
            form.RowSel_AddCondButton.PerformClick()
            Dim m As New Modal
            ' The delete asks for confirmation. Once Modal answers it, the third condition is gone
            ' and two remain.
            m.Run(Sub() g.Delete(result.ChildBands(0).Rows(2)))
            Assert.Equal({"削除しますか？"}, m.Messages)
            Assert.Equal(2, result.ChildBands(0).Rows.Count)

            Execute(form)
            ' The ticked values go into pat1 and are tested with belong. ≧ becomes >= against the
            ' typed 100, and the two conditions are joined with and.
            Assert.Contains("pat1 = { ""apple"" };" & vbCrLf & "行選択1 = sel ( belong( table( ""name"" ), pat1 ) and table( ""price"" ) >= 100, table );", LastScript(host))
        End Using
    End Sub

    <Fact>
    Public Sub ReloadOfAConditionsValuesKeepsItsTicks()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            Dim g As New GridUser(form.RowSel_UltraGrid)
            Dim conds As RowsCollection = form.RowSel_UltraGrid.Rows(0).ChildBands(0).Rows
            form.RowSel_AddCondButton.PerformClick()
            ' apple ticked in the first condition, then a day in the second
            For Each c As Integer In {0, 1}
                ' The first condition gets column name, the second gets day.
                g.Pick(conds(c).Cells("列名"), {"name", "day"}(c))
                g.Toggle(conds(c))
                ' The first value of each condition is ticked: apple for name, and one day for
                ' day.
                g.Click(conds(c).ChildBands(0).Rows(0).Cells("選択"))
            Next
            ' 更新 from the menu of the first condition's values
            Dim values As RowsCollection = conds(0).ChildBands(0).Rows
            ' The second value's cell becomes the current cell, and the right click below is aimed
            ' at it.
            g.Click(values(1).Cells("内容"))
            Dim view As DataGridView = form.RowSel_UltraGrid.Controls.OfType(Of DataGridView)().First()
            Dim at As Drawing.Rectangle = view.GetCellDisplayRectangle(view.CurrentCell.ColumnIndex, view.CurrentCell.RowIndex, False)
            ' Two pixels in from the cell's corner keeps the right click inside that cell.
            Raise(view, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, at.X + 2, at.Y + 2, 0))
            form.RowSel_UltraGrid.ContextMenuStrip.Items(0).PerformClick()
            Assert.Equal("apple,", conds(0).Cells("対象").Text)
            ' After the reload, apple is still ticked and orange is not, and the target text is
            ' unchanged.
            Assert.Equal({True, False}, {values(0).Cells("選択").Value, values(1).Cells("選択").Value})
        End Using
    End Sub

    <Fact>
    Public Sub ColumnSelectionOfTwoColumnsGivesItsScript()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            ' Tab 1 is column selection. The tests below use 2 for column addition, 3 for
            ' aggregation and 4 for date handling.
            form.TabControl.SelectedIndex = 1
            Dim grid As DataGridView = form.ColSel_DataGridView
            ' Clicking the tick column of all four rows leaves no column selected, as the refusal
            ' below shows.
            For Each row As Integer In {0, 1, 2, 3}
                ClickCell(grid, 0, row)
            Next
            Dim n As Integer = ScriptCount(host)
            Assert.Equal({"対象列を1つ以上選択してください。"}, Execute(form))
            ' A refused Execute hands the host no script.
            Assert.Equal(n, ScriptCount(host))

            ' id and price are ticked again, so the script names exactly these two columns.
            ClickCell(grid, 0, 0)
            ClickCell(grid, 0, 2)
            Execute(form)
            Assert.Contains("列選択1 = table(""id"",""price"");", LastScript(host))
        End Using
    End Sub

    <Fact>
    Public Sub ColumnAdditionOfOneFormulaGivesItsScript()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            form.TabControl.SelectedIndex = 2
            TypeIn(form.ColAdd_DataGridView, 0, 0, "tax")
            ' A column name without a formula is refused.
            Assert.Equal({"列名と計算式を1つ以上記入してください。"}, Execute(form))

            TypeIn(form.ColAdd_DataGridView, 1, 0, "table(""price"") * 0.1")
            Execute(form)
            ' The formula is stored under its column name in a1, which is then bound to the table.
            Assert.Contains("a1(""tax"") = table(""price"") * 0.1;" & vbCrLf & "列追加1 = cbind(table,a1);", LastScript(host))
        End Using
    End Sub

    <Fact>
    Public Sub AggregationOfOneStatisticByOneKeyGivesItsScript()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            form.TabControl.SelectedIndex = 3
            ' With counting by key off and no statistic or key chosen, there is nothing to
            ' aggregate.
            form.Agg_CountByKeyCheckBox.Checked = False
            Assert.Equal({"集計項目もしくは集計キーを1つ以上選択してください。"}, Execute(form))

            ' a weight column makes the weighting choice matter
            Assert.False(form.Agg_WeightRecordRadio.Enabled)
            form.Agg_WeightComboBox.SelectedIndex = 1
            Assert.True(form.Agg_WeightRecordRadio.Enabled)
            form.Agg_WeightComboBox.SelectedIndex = 0

            ClickCell(form.Agg_DataGridView, 2, 2)   ' 合計 of price
            form.Agg_KeyCheckedListBox.SetItemChecked(1, True)   ' key name
            Execute(form)
            Dim script As String = LastScript(host)
            Assert.Contains("AggDummyColumnName_targetColNames,price" & vbCrLf, script)
            Assert.Contains("AggDummyColumnName_keyColNames,name" & vbCrLf, script)
            ' The result columns are the key, then each statistic as column.statistic.
            Assert.Contains("AggDummyColumnName_resultColNames,name,price.合計" & vbCrLf, script)
            Assert.Contains("集計1 = result(resultColNames);", script)
        End Using
    End Sub

    <Fact>
    Public Sub DateDecompositionOfOneItemGivesItsScript()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            form.TabControl.SelectedIndex = 4
            form.Date_TgtColComboBox.SelectedItem = "day"
            ' A target column alone is not enough: one of the three processings must be chosen.
            Assert.Equal({"「分解出力」、「期間計算」、「オフセット計算」のいずれかの処理を選択してください。"}, Execute(form))

            Assert.False(form.Date_SepItemCheckedListBox.Enabled)
            form.Date_SepItemCheckBox.Checked = True
            ' The item list is enabled only while decomposition is checked.
            Assert.True(form.Date_SepItemCheckedListBox.Enabled)
            form.Date_SepItemCheckedListBox.SetItemChecked(1, True)   ' 月
            Execute(form)
            Assert.Contains("baseAns = date_proc_info(table(""day""),""自動検出"",{""月""});" & vbCrLf & "日時処理1 = cbind(baseAns);", LastScript(host))
        End Using
    End Sub

    <Fact>
    Public Sub ResultNameWithAForbiddenSignIsRefused()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            form.TabControl.SelectedIndex = 1
            form.ColSel_ResultTextBox.Text = "a+b"
            ' The message names the result and the reason: a forbidden sign, or a leading digit.
            Assert.Equal({"結果名「a+b」を入力しなおしてください。" & vbCrLf & "記号「+」は名前に使用できません。"}, Execute(form))
            form.ColSel_ResultTextBox.Text = "1a"
            Assert.Equal({"結果名「1a」を入力しなおしてください。" & vbCrLf & "数字は名前の初めに使用できません。"}, Execute(form))
        End Using
    End Sub

    <Fact>
    Public Sub ColumnListDoubleClickOnNoColumnChangesNothing()
        Dim host As Host.VmsHost = Nothing
        Using form As frmDataHandling = Open(host, Sales)
            form.TabControl.SelectedIndex = 2
            TypeIn(form.ColAdd_DataGridView, 1, 0, "1")
            ' With no column selected, the double-click has nothing to insert, and the typed
            ' formula "1" stays as it is.
            form.ColAdd_ListBox.SelectedIndex = -1
            Raise(form.ColAdd_ListBox, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0))
            Assert.Equal("1", form.ColAdd_DataGridView(1, 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub ReplayOfAColumnAdditionKeepsItsBlankRow()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        ' An R data frame input named sales, with two prices.
        AddRDataInput(host, "sales", "sales", "data.frame(price = c(120.5, 80))")
        Using form As frmDataHandling = OpenDialog(New RProbe, host)
            form.TabControl.SelectedIndex = 2
            Dim grid As DataGridView = form.ColAdd_DataGridView
            ' Two more rows give rows 0 to 2. Row 1 is left blank between the two formulas.
            grid.Rows.Add(2)
            TypeIn(grid, 0, 0, "tax")
            TypeIn(grid, 1, 0, "input[,""price""] * 0.1")
            TypeIn(grid, 0, 2, "half")
            TypeIn(grid, 1, 2, "input[,""price""] / 2")
            ' The inputs are valid, so Execute shows no message at all.
            Assert.Empty(Execute(form))
            ' The result that Execute added is the first child of the input's node.
            form.TargetTableTreeView.SelectedNode = form.TargetTableTreeView.Nodes(0).Nodes(0)
            Dim m As New Modal
            m.Run(Sub() form.TargetMenuItem_replay.PerformClick())
            ' Replay refills the tab from that result with the same row layout: the blank row 1
            ' stays blank, and half stays on row 2.
            Assert.Equal({"input[,""price""] * 0.1", Nothing, "half", "input[,""price""] / 2"},
                         {grid(1, 0).Value, grid(1, 1).Value, grid(0, 2).Value, grid(1, 2).Value})
        End Using
    End Sub

    <Fact>
    Public Sub DateTabIsResetForDataWithoutDateColumns()
        Dim host As Host.VmsHost = Nothing
        ' The second input has numbers only, so it has no column to offer the date tab.
        Using form As frmDataHandling = Open(host, Sales, "a,b" & vbLf & "1,2" & vbLf)
            form.TabControl.SelectedIndex = 4
            form.Date_PeriodCalcCheckBox.Checked = True
            form.Date_OffsetCheckBox.Checked = True
            ' numbers only: no target column to offer, the settings of the other data are cleared
            Dim tree As TreeView = form.TargetTableTreeView
            ' Switching to the numbers-only data leaves the target list empty and unticks the
            ' period and offset choices made for Sales.
            tree.SelectedNode = tree.Nodes(1)
            Application.DoEvents()
            Assert.Equal(0, form.Date_TgtColComboBox.Items.Count)
            Assert.False(form.Date_PeriodCalcCheckBox.Checked)
            Assert.False(form.Date_OffsetCheckBox.Checked)
        End Using
    End Sub
End Class
