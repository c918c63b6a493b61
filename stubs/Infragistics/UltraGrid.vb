' Stand-in for the commercial Infragistics UltraGrid control: shows the bound UltraDataSource as a
' tree of bands in a hosted DataGridView. Each view line is one data row (first column: indent and
' +/- to expand) or, above the rows of an expanded row's child band, that band's captions. The
' view is rebuilt after rows are added, removed, expanded or restyled; a set value only updates
' its cell.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinDataSource

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Draws the rows through a hosted DataGridView that it fills itself, whereas the real
    ''' UltraGrid paints its own rows. A full rebuild is queued with BeginInvoke and runs only once
    ''' the handle exists and EndInit has run, so nothing appears before then. The grid rows and
    ''' bands are kept on the data rows and in the band map, so setting DataSource clears that map.
    ''' </summary>
    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Public Event AfterCellListCloseUp(sender As Object, e As CellEventArgs)
        Public Event CellChange(sender As Object, e As CellEventArgs)
        Public Event BeforeRowExpanded(sender As Object, e As CancelableRowEventArgs)
        Public Event AfterRowExpanded(sender As Object, e As RowEventArgs)
        Public Event DoubleClickCell(sender As Object, e As DoubleClickCellEventArgs)
        Public Event BeforeRowsDeleted(sender As Object, e As BeforeRowsDeletedEventArgs)
        Public Event AfterRowsDeleted As EventHandler

        Private Const IndentWidth As Integer = 14
        Private ReadOnly view As New DataGridView
        Private WithEvents source As UltraDataSource
        Private ReadOnly bandMap As New Dictionary(Of UltraDataBand, UltraGridBand)
        Private ReadOnly shownAt As New Dictionary(Of UltraGridRow, Integer)
        Private rootCols As UltraGridColumn() = {}
        Private activeRowValue As UltraGridRow
        Private activeCell As UltraGridCell
        Private initializing, rebuildPending, building As Boolean

        ''' <summary>One view line: a data row, or the captions of a band when Row is Nothing.</summary>
        Private Class Line
            Public Row As UltraGridRow
            Public Cols As UltraGridColumn()
            Public Depth As Integer
        End Class

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
            With view
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .RowHeadersWidth = 24
                .EnableHeadersVisualStyles = False
            End With
            Controls.Add(view)
            AddHandler view.CellMouseClick, AddressOf ViewCellMouseClick
            AddHandler view.CellDoubleClick, AddressOf ViewCellDoubleClick
            AddHandler view.CellValueChanged, AddressOf ViewCellValueChanged
            AddHandler view.CurrentCellChanged, AddressOf ViewCurrentCellChanged
            AddHandler view.EditingControlShowing, AddressOf ViewEditingControlShowing
            AddHandler view.KeyDown, AddressOf ViewKeyDown
            AddHandler view.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler view.DataError, Sub(s, e) e.ThrowException = False
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout

        Public Property DataSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                ' Only an UltraDataSource is taken here, and any other value leaves the grid
                ' empty, whereas the real UltraGrid also binds DataSet, DataTable and list
                ' sources.
                source = TryCast(value, UltraDataSource)
                bandMap.Clear()
                RequestRebuild()
            End Set
        End Property

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me, If(source Is Nothing, Nothing, source.Rows))
            End Get
        End Property

        Public Property ActiveRow As UltraGridRow
            Get
                If activeRowValue IsNot Nothing AndAlso Not Attached(activeRowValue.DataRow) Then activeRowValue = Nothing
                Return activeRowValue
            End Get
            Set(value As UltraGridRow)
                SetActive(value, Nothing)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            If rebuildPending Then Schedule()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If rebuildPending Then Schedule()
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            view.ContextMenuStrip = ContextMenuStrip
        End Sub

#Region "Model links"
        Friend Function RowOf(dr As UltraDataRow) As UltraGridRow
            If dr.GridRow Is Nothing Then dr.GridRow = New UltraGridRow(Me, dr)
            Return DirectCast(dr.GridRow, UltraGridRow)
        End Function

        ''' <summary>The grid band of the same key as a data band (made when missing), with a column for each data column.</summary>
        Friend Function BandOf(db As UltraDataBand) As UltraGridBand
            Dim b As UltraGridBand = Nothing
            If bandMap.TryGetValue(db, b) Then Return b
            b = DisplayLayout.Bands(db.Key)
            If b Is Nothing Then
                b = New UltraGridBand(db.Key, -1)
                DisplayLayout.Bands.Add(b)
            End If
            For Each dc As UltraDataColumn In db.Columns.List
                If b.Columns.List.Find(Function(c) c.Key = dc.Key) Is Nothing Then
                    b.Columns.Add(New UltraGridColumn(dc.Key))
                    b.Columns.List.Last().Header.VisiblePosition = b.Columns.Count
                End If
            Next
            bandMap(db) = b
            Return b
        End Function

        Private Shared Function Attached(dr As UltraDataRow) As Boolean
            While dr IsNot Nothing
                If Not dr.ParentCollection.List.Contains(dr) Then Return False
                dr = dr.ParentCollection.ParentRow
            End While
            Return True
        End Function

        Private Sub SourceChanged(row As UltraDataRow, key As String) Handles source.Changed
            If row Is Nothing Then
                RequestRebuild()
            ElseIf row.GridRow IsNot Nothing Then
                Dim gr As UltraGridRow = DirectCast(row.GridRow, UltraGridRow)
                RefreshCell(gr.Cells(key))
            End If
        End Sub

        Friend Sub SetActive(row As UltraGridRow, cell As UltraGridCell)
            activeRowValue = row
            activeCell = cell
            If Not rebuildPending Then PlaceCurrent()
        End Sub

        ''' <summary>The text in the editor while the cell is being edited, else Nothing.</summary>
        Friend Function EditText(cell As UltraGridCell) As String
            If view.IsCurrentCellInEditMode AndAlso view.EditingControl IsNot Nothing AndAlso view.CurrentCell IsNot Nothing _
                AndAlso CellAt(view.CurrentCell.RowIndex, view.CurrentCell.ColumnIndex) Is cell Then Return view.EditingControl.Text
            Return Nothing
        End Function

        Friend Function FitWidth(col As UltraGridColumn) As Integer
            Dim w As Integer = TextRenderer.MeasureText(col.Header.Caption, Font).Width
            For Each l As Line In ComputeLines()
                If l.Row IsNot Nothing AndAlso l.Cols.Contains(col) Then
                    w = Math.Max(w, TextRenderer.MeasureText(l.Row.CellOf(col).Text, Font).Width)
                End If
            Next
            Return w + 10
        End Function

        Friend Function ElementAt(p As Point) As UIElement
            Dim hit As DataGridView.HitTestInfo = view.HitTest(p.X, p.Y)
            Dim l As Line = If(hit.RowIndex >= 0, DirectCast(view.Rows(hit.RowIndex).Tag, Line), Nothing)
            Dim cols As UltraGridColumn() = If(l Is Nothing, rootCols, l.Cols)
            Dim col As UltraGridColumn = Nothing
            If hit.ColumnIndex >= 1 AndAlso hit.ColumnIndex - 1 < cols.Length Then col = cols(hit.ColumnIndex - 1)
            Dim row As UltraGridRow = If(l Is Nothing, Nothing, l.Row)
            Dim cell As UltraGridCell = If(row IsNot Nothing AndAlso col IsNot Nothing, row.CellOf(col), Nothing)
            Return New UIElement(AddressOf ElementAt, cell, col, row)
        End Function
#End Region

#Region "Building the view"
        Friend Sub RequestRebuild()
            If rebuildPending Then Return
            rebuildPending = True
            Schedule()
        End Sub

        Private Sub Schedule()
            If IsHandleCreated AndAlso Not initializing Then BeginInvoke(New MethodInvoker(AddressOf Rebuild))
        End Sub

        Private Function ComputeLines() As List(Of Line)
            Dim lines As New List(Of Line)
            If source IsNot Nothing Then AddLines(lines, source.Rows, 0)
            Return lines
        End Function

        Private Sub AddLines(lines As List(Of Line), data As UltraDataRowsCollection, depth As Integer)
            Dim band As UltraGridBand = BandOf(data.Band)
            Dim cols As UltraGridColumn() = ShownColumns(data.Band)
            If depth > 0 Then lines.Add(New Line With {.Cols = cols, .Depth = depth})
            Dim rows As IEnumerable(Of UltraGridRow) = data.List.Select(Function(d) RowOf(d))
            ' Only an ascending sort indicator orders the rows in this stub; a descending one is
            ' ignored, whereas the real UltraGrid sorts in either direction.
            Dim sc As UltraGridColumn = band.Columns.List.Find(Function(c) c.SortIndicator = SortIndicator.Ascending)
            If sc IsNot Nothing AndAlso cols.Contains(sc) Then rows = rows.OrderBy(Function(r) r.DataRow(sc.Key), New ValueComparer)
            For Each r As UltraGridRow In rows.ToList()
                lines.Add(New Line With {.Row = r, .Cols = cols, .Depth = depth})
                If r.Expanded Then
                    For i As Integer = 0 To data.Band.ChildBands.Count - 1
                        If r.DataRow.GetChildRows(i).Count > 0 Then AddLines(lines, r.DataRow.GetChildRows(i), depth + 1)
                    Next
                End If
            Next
        End Sub

        ''' <summary>The band's columns that have data and are not hidden, by visible position.</summary>
        Private Function ShownColumns(db As UltraDataBand) As UltraGridColumn()
            Return BandOf(db).Columns.List.Where(Function(c) Not c.Hidden AndAlso db.Columns(c.Key) IsNot Nothing) _
                .OrderBy(Function(c) c.Header.VisiblePosition).ToArray()
        End Function

        Private Sub Rebuild()
            If Not rebuildPending Then Return
            If view.IsCurrentCellInEditMode Then view.EndEdit()
            rebuildPending = False
            building = True
            Try
                Dim firstShown As Integer = view.FirstDisplayedScrollingRowIndex
                Dim lines As List(Of Line) = ComputeLines()
                rootCols = If(source Is Nothing, New UltraGridColumn() {}, ShownColumns(source.Band))
                Dim n As Integer = rootCols.Length
                Dim depth As Integer = 0
                For Each l As Line In lines
                    n = Math.Max(n, l.Cols.Length)
                    depth = Math.Max(depth, l.Depth)
                Next
                ApplyAppearances()
                view.Rows.Clear()
                view.Columns.Clear()
                shownAt.Clear()
                view.Columns.Add(New DataGridViewTextBoxColumn With {.Width = IndentWidth * depth + 22, .SortMode = DataGridViewColumnSortMode.NotSortable})
                For p As Integer = 0 To n - 1
                    Dim w As Integer = 20
                    For Each l As Line In lines
                        If p < l.Cols.Length Then w = Math.Max(w, l.Cols(p).Width)
                    Next
                    If p < rootCols.Length Then w = Math.Max(w, rootCols(p).Width)
                    view.Columns.Add(New DataGridViewTextBoxColumn With {.Width = w, .SortMode = DataGridViewColumnSortMode.NotSortable,
                                     .HeaderText = If(p < rootCols.Length, rootCols(p).Header.Caption, "")})
                Next
                Dim header As DataGridViewCellStyle = view.ColumnHeadersDefaultCellStyle
                For Each l As Line In lines
                    Dim vr As New DataGridViewRow With {.Tag = l}
                    Dim expander As New DataGridViewTextBoxCell
                    expander.Style.Padding = New Padding(IndentWidth * l.Depth, 0, 0, 0)
                    If l.Row IsNot Nothing AndAlso l.Row.HasChildRows Then expander.Value = If(l.Row.Expanded, "−", "+")
                    vr.Cells.Add(expander)
                    For p As Integer = 0 To n - 1
                        If p >= l.Cols.Length Then
                            vr.Cells.Add(New DataGridViewTextBoxCell)
                        ElseIf l.Row Is Nothing Then
                            vr.Cells.Add(New DataGridViewTextBoxCell With {.Value = l.Cols(p).Header.Caption, .Style = header})
                        Else
                            vr.Cells.Add(NewCell(l.Row.CellOf(l.Cols(p))))
                        End If
                    Next
                    Dim i As Integer = view.Rows.Add(vr)
                    vr = view.Rows(i)
                    vr.Cells(0).ReadOnly = True
                    For p As Integer = 0 To n - 1
                        If l.Row IsNot Nothing AndAlso p < l.Cols.Length Then
                            Fill(vr.Cells(p + 1), l.Row.CellOf(l.Cols(p)))
                        Else
                            vr.Cells(p + 1).ReadOnly = True
                            If p >= l.Cols.Length Then vr.Cells(p + 1).Style.BackColor = view.BackgroundColor
                        End If
                    Next
                    If l.Row IsNot Nothing Then shownAt(l.Row) = i
                Next
                If firstShown >= 0 AndAlso firstShown < view.Rows.Count Then view.FirstDisplayedScrollingRowIndex = firstShown
            Finally
                building = False
            End Try
            PlaceCurrent()
        End Sub

        Private Sub ApplyAppearances()
            Dim o As UltraGridOverride = DisplayLayout.Override
            Dim a As Appearance = DisplayLayout.Appearance
            view.BackgroundColor = If(a.BackColor.A = 255, a.BackColor, If(a.BackColor2.A = 255, a.BackColor2, SystemColors.AppWorkspace))
            With view.ColumnHeadersDefaultCellStyle
                .BackColor = If(o.HeaderAppearance.BackColor.IsEmpty, SystemColors.Control, o.HeaderAppearance.BackColor)
                .ForeColor = If(o.HeaderAppearance.ForeColor.IsEmpty, SystemColors.ControlText, o.HeaderAppearance.ForeColor)
            End With
            If Not o.RowSelectorAppearance.BackColor.IsEmpty Then view.RowHeadersDefaultCellStyle.BackColor = o.RowSelectorAppearance.BackColor
            If Not o.ActiveCellAppearance.BackColor.IsEmpty Then view.DefaultCellStyle.SelectionBackColor = o.ActiveCellAppearance.BackColor
            If Not o.ActiveCellAppearance.ForeColor.IsEmpty Then view.DefaultCellStyle.SelectionForeColor = o.ActiveCellAppearance.ForeColor
        End Sub

        ''' <summary>A check box for a Boolean column, a drop-down where a value list is set, else a text cell.</summary>
        Private Shared Function NewCell(gc As UltraGridCell) As DataGridViewCell
            If gc.IsCheckBox Then Return New DataGridViewCheckBoxCell
            If gc.EffectiveValueList IsNot Nothing Then Return New DataGridViewComboBoxCell With {.FlatStyle = FlatStyle.Flat}
            Return New DataGridViewTextBoxCell
        End Function

        Private Sub Fill(vc As DataGridViewCell, gc As UltraGridCell)
            If TypeOf vc Is DataGridViewCheckBoxCell Then
                vc.Value = TypeOf gc.Value Is Boolean AndAlso CBool(gc.Value)
                vc.ReadOnly = True   ' toggled by ToggleCheck, which raises CellChange first
                vc.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Return
            End If
            Dim t As String = gc.Text
            If TypeOf vc Is DataGridViewComboBoxCell Then
                Dim cb As DataGridViewComboBoxCell = DirectCast(vc, DataGridViewComboBoxCell)
                cb.Items.Clear()
                For Each it As ValueListItem In gc.EffectiveValueList.ValueListItems.List
                    cb.Items.Add(it.DisplayText)
                Next
                If t <> "" AndAlso Not cb.Items.Contains(t) Then cb.Items.Add(t)
                vc.Value = If(t = "", Nothing, t)
            Else
                vc.Value = t
            End If
            vc.ReadOnly = Not gc.IsEditable
            vc.Style.Alignment = Align(gc.Column)
        End Sub

        Private Function Align(col As UltraGridColumn) As DataGridViewContentAlignment
            Dim cellApp As Appearance = DisplayLayout.Override.CellAppearance
            Dim h As HAlign = If(col.CellAppearance.TextHAlign <> HAlign.Default, col.CellAppearance.TextHAlign, cellApp.TextHAlign)
            Dim v As VAlign = If(col.CellAppearance.TextVAlign <> VAlign.Default, col.CellAppearance.TextVAlign, cellApp.TextVAlign)
            Dim hBit As Integer = If(h = HAlign.Right, 4, If(h = HAlign.Center, 2, 1))
            Dim vMul As Integer = If(v = VAlign.Top, 1, If(v = VAlign.Bottom, 256, 16))
            Return CType(hBit * vMul, DataGridViewContentAlignment)
        End Function

        Friend Sub RefreshCell(gc As UltraGridCell)
            Dim i As Integer
            If rebuildPending OrElse Not shownAt.TryGetValue(gc.Row, i) Then Return
            Dim p As Integer = Array.IndexOf(DirectCast(view.Rows(i).Tag, Line).Cols, gc.Column)
            If p < 0 Then Return
            Dim vc As DataGridViewCell = view.Rows(i).Cells(p + 1)
            If view.IsCurrentCellInEditMode AndAlso vc Is view.CurrentCell Then Return
            If vc.GetType() IsNot NewCell(gc).GetType() Then
                RequestRebuild()
                Return
            End If
            Dim was As Boolean = building
            building = True
            Try
                Fill(vc, gc)
            Finally
                building = was
            End Try
        End Sub

        Private Sub PlaceCurrent()
            Dim i As Integer
            If ActiveRow Is Nothing OrElse Not shownAt.TryGetValue(activeRowValue, i) Then Return
            Dim p As Integer = If(activeCell Is Nothing, -1, Array.IndexOf(DirectCast(view.Rows(i).Tag, Line).Cols, activeCell.Column))
            If view.IsCurrentCellInEditMode Then view.EndEdit()
            Dim was As Boolean = building
            building = True
            Try
                view.CurrentCell = view.Rows(i).Cells(p + 1)
            Catch ex As InvalidOperationException
            Finally
                building = was
            End Try
        End Sub
#End Region

#Region "User actions"
        Private Function CellAt(rowIndex As Integer, colIndex As Integer) As UltraGridCell
            If rowIndex < 0 OrElse colIndex < 1 OrElse rowIndex >= view.Rows.Count Then Return Nothing
            Dim l As Line = DirectCast(view.Rows(rowIndex).Tag, Line)
            If l.Row Is Nothing OrElse colIndex - 1 >= l.Cols.Length Then Return Nothing
            Return l.Row.CellOf(l.Cols(colIndex - 1))
        End Function

        Private Sub ViewCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.Button <> MouseButtons.Left OrElse e.RowIndex < 0 Then Return
            Dim l As Line = DirectCast(view.Rows(e.RowIndex).Tag, Line)
            Dim gc As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If e.ColumnIndex = 0 AndAlso l.Row IsNot Nothing AndAlso l.Row.HasChildRows Then
                ToggleExpand(l.Row)
            ElseIf gc Is Nothing OrElse Not gc.IsEditable Then
                Return
            ElseIf gc.IsCheckBox Then
                ToggleCheck(gc)
            ElseIf TypeOf view.Rows(e.RowIndex).Cells(e.ColumnIndex) Is DataGridViewComboBoxCell AndAlso view.BeginEdit(True) Then
                Dim cb As ComboBox = TryCast(view.EditingControl, ComboBox)
                If cb IsNot Nothing Then cb.DroppedDown = True
            End If
        End Sub

        Private Sub ToggleExpand(row As UltraGridRow)
            If row.Expanded Then
                row.Expanded = False
                Return
            End If
            Dim be As New CancelableRowEventArgs(row)
            RaiseEvent BeforeRowExpanded(Me, be)
            If be.Cancel Then Return
            row.Expanded = True
            RaiseEvent AfterRowExpanded(Me, New RowEventArgs(row))
        End Sub

        ''' <summary>CellChange sees the value before the tick; the tick is then stored unless the handler set the value.</summary>
        Private Sub ToggleCheck(gc As UltraGridCell)
            Dim old As Object = gc.Value
            RaiseEvent CellChange(Me, New CellEventArgs(gc))
            If Object.Equals(gc.Value, old) Then gc.Value = Not (TypeOf old Is Boolean AndAlso CBool(old))
        End Sub

        Private Sub ViewCellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
            Dim gc As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If gc IsNot Nothing Then RaiseEvent DoubleClickCell(Me, New DoubleClickCellEventArgs(gc))
        End Sub

        Private Sub ViewCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If building Then Return
            Dim gc As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If gc Is Nothing OrElse gc.IsCheckBox Then Return
            Dim t As String = CStr(view.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            gc.Value = If(gc.EffectiveValueList Is Nothing, t, gc.EffectiveValueList.ValueOf(t))
        End Sub

        Private Sub ViewCurrentCellChanged(sender As Object, e As EventArgs)
            If building OrElse view.CurrentCell Is Nothing Then Return
            Dim l As Line = DirectCast(view.Rows(view.CurrentCell.RowIndex).Tag, Line)
            If l.Row Is Nothing Then Return
            activeRowValue = l.Row
            activeCell = CellAt(view.CurrentCell.RowIndex, view.CurrentCell.ColumnIndex)
        End Sub

        Private Sub ViewEditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            If TypeOf e.Control Is ComboBox Then
                RemoveHandler DirectCast(e.Control, ComboBox).SelectionChangeCommitted, AddressOf ListPicked
                AddHandler DirectCast(e.Control, ComboBox).SelectionChangeCommitted, AddressOf ListPicked
            Else
                RemoveHandler e.Control.TextChanged, AddressOf EditorTextChanged
                AddHandler e.Control.TextChanged, AddressOf EditorTextChanged
            End If
        End Sub

        Private Sub EditorTextChanged(sender As Object, e As EventArgs)
            If Not view.IsCurrentCellInEditMode OrElse sender IsNot view.EditingControl Then Return
            If CStr(view.CurrentCell.Value) = DirectCast(sender, Control).Text Then Return
            Dim gc As UltraGridCell = CellAt(view.CurrentCell.RowIndex, view.CurrentCell.ColumnIndex)
            If gc IsNot Nothing Then RaiseEvent CellChange(Me, New CellEventArgs(gc))
        End Sub

        ''' <summary>A drop-down choice: CellChange, then the value is stored, then AfterCellListCloseUp.</summary>
        Private Sub ListPicked(sender As Object, e As EventArgs)
            If view.CurrentCell Is Nothing Then Return
            Dim gc As UltraGridCell = CellAt(view.CurrentCell.RowIndex, view.CurrentCell.ColumnIndex)
            If gc Is Nothing OrElse gc.EffectiveValueList Is Nothing Then Return
            Dim t As String = CStr(DirectCast(sender, ComboBox).SelectedItem)
            RaiseEvent CellChange(Me, New CellEventArgs(gc))
            BeginInvoke(New MethodInvoker(
                Sub()
                    If view.IsCurrentCellInEditMode Then view.EndEdit()
                    gc.Value = gc.EffectiveValueList.ValueOf(t)
                    RaiseEvent AfterCellListCloseUp(Me, New CellEventArgs(gc))
                End Sub))
        End Sub

        Private Sub ViewKeyDown(sender As Object, e As KeyEventArgs)
            If view.IsCurrentCellInEditMode Then Return
            If e.KeyCode = Keys.Delete Then
                e.Handled = True
                DeleteSelected()
            ElseIf e.KeyCode = Keys.Space AndAlso view.CurrentCell IsNot Nothing Then
                Dim gc As UltraGridCell = CellAt(view.CurrentCell.RowIndex, view.CurrentCell.ColumnIndex)
                If gc IsNot Nothing AndAlso gc.IsCheckBox AndAlso gc.IsEditable Then
                    e.Handled = True
                    ToggleCheck(gc)
                End If
            End If
        End Sub

        ''' <summary>Deletes the selected rows of the topmost selected row's band, after BeforeRowsDeleted.</summary>
        Private Sub DeleteSelected()
            Dim picked As List(Of UltraGridRow) = view.SelectedRows.Cast(Of DataGridViewRow)() _
                .OrderBy(Function(vr) vr.Index).Select(Function(vr) DirectCast(vr.Tag, Line).Row) _
                .Where(Function(r) r IsNot Nothing).ToList()
            If picked.Count = 0 Then Return
            Dim band As UltraGridBand = picked(0).Band
            Dim rows As UltraGridRow() = picked.Where(Function(r) r.Band Is band).ToArray()
            Dim be As New BeforeRowsDeletedEventArgs(rows, True)
            RaiseEvent BeforeRowsDeleted(Me, be)
            If be.Cancel Then Return
            If be.DisplayPromptMsg AndAlso MessageBox.Show(rows.Length & " 行を削除しますか？", "", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            For Each r As UltraGridRow In rows
                r.DataRow.ParentCollection.Remove(r.DataRow)
            Next
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
        End Sub
#End Region

        ''' <summary>Orders cell values: empty first, then by the values' own order, else by text.</summary>
        Private Class ValueComparer
            Implements IComparer(Of Object)

            Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
                Dim xe As Boolean = x Is Nothing OrElse IsDBNull(x), ye As Boolean = y Is Nothing OrElse IsDBNull(y)
                If xe OrElse ye Then Return If(xe, 0, 1) - If(ye, 0, 1)
                If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then Return DirectCast(x, IComparable).CompareTo(y)
                Return String.Compare(x.ToString(), y.ToString(), StringComparison.Ordinal)
            End Function
        End Class

    End Class

End Namespace
