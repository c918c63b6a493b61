' Stand-in for the commercial Infragistics UltraWinGrid object model (layout, bands, columns,
' rows, cells, event arguments). Rows and cells read and write the bound UltraDataSource; the
' control that shows them is in UltraGrid.vb.
Imports System.Drawing
Imports Infragistics.Win.UltraWinDataSource

Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit
        NoEdit
    End Enum

    Public Enum ColumnStyle
        [Default]
        DropDownList
    End Enum

    Public Enum ColumnAutoSizeMode
        [Default]
        None
        VisibleRows
    End Enum

    Public Enum SelectType
        [Default]
        None
    End Enum

    Public Enum SortIndicator
        [Default]
        None
        Ascending
    End Enum

    Public Enum PerformAutoSizeType
        None
        VisibleRows
    End Enum

    Public Class UltraGridLayout
        Friend ReadOnly Grid As UltraGrid

        Friend Sub New(grid As UltraGrid)
            Me.Grid = grid
            Bands = New BandsCollection(grid)
            UIElement = New UIElement(AddressOf grid.ElementAt)
        End Sub

        Public Property Appearance As New Appearance
        Public ReadOnly Property Bands As BandsCollection
        Public ReadOnly Property Override As New UltraGridOverride
        Public ReadOnly Property UIElement As UIElement

        ''' <summary>The designer adds its bands here; they are the grid's bands.</summary>
        Public ReadOnly Property BandsSerializer As BandsCollection
            Get
                Return Bands
            End Get
        End Property
    End Class

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As New Appearance
        Public Property CellAppearance As New Appearance
        Public Property EditCellAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property RowSelectorAppearance As New Appearance
        Public Property SelectTypeCol As SelectType = SelectType.Default
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode = ColumnAutoSizeMode.Default
    End Class

    Public Class BandsCollection
        Inherits Infragistics.Win.ItemsCollection(Of UltraGridBand)
        Private ReadOnly grid As UltraGrid

        Friend Sub New(grid As UltraGrid)
            Me.grid = grid
        End Sub

        Public Sub Add(band As UltraGridBand)
            band.Grid = grid
            List.Add(band)
        End Sub

        Default Public Overloads ReadOnly Property Item(key As String) As UltraGridBand
            Get
                Return List.Find(Function(b) b.Key = key)
            End Get
        End Property
    End Class

    Public Class UltraGridBand
        Friend Grid As UltraGrid

        ''' <summary>
        ''' The parentIndex argument is ignored in this stub, unlike Infragistics, where it sets the
        ''' band's parent band; here a band gets only its key and an empty column list.
        ''' </summary>
        Public Sub New(key As String, parentIndex As Integer)
            Me.Key = key
            Columns = New ColumnsCollection(Me)
        End Sub

        Public Property Key As String
        Public ReadOnly Property Columns As ColumnsCollection
        Public Property UseRowLayout As Boolean

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.RequestRebuild()
        End Sub
    End Class

    Public Class ColumnsCollection
        Inherits Infragistics.Win.ItemsCollection(Of UltraGridColumn)
        Private ReadOnly band As UltraGridBand

        Friend Sub New(band As UltraGridBand)
            Me.band = band
        End Sub

        Public Sub AddRange(columns As Object())
            For Each c As UltraGridColumn In columns
                Add(c)
            Next
        End Sub

        Friend Sub Add(column As UltraGridColumn)
            column.Band = band
            List.Add(column)
        End Sub

        Default Public Overloads ReadOnly Property Item(key As String) As UltraGridColumn
            Get
                Dim c As UltraGridColumn = List.Find(Function(x) x.Key = key)
                If c Is Nothing Then Throw New ArgumentException("No column " & key)
                Return c
            End Get
        End Property
    End Class

    Public Class ColumnHeader
        Friend Column As UltraGridColumn
        Private cap As String

        Public Property Caption As String
            Get
                Return If(cap, Column.Key)
            End Get
            Set(value As String)
                cap = value
            End Set
        End Property

        Public Property VisiblePosition As Integer
    End Class

    Public Class RowLayoutColumnInfo
        Public Property OriginX As Integer
        Public Property OriginY As Integer
        Public Property SpanX As Integer
        Public Property SpanY As Integer
        Public Property PreferredCellSize As Size
    End Class

    Public Class UltraGridColumn
        Private w As Integer
        Private hid As Boolean
        Private sortInd As SortIndicator = SortIndicator.Default
        Private sty As ColumnStyle = ColumnStyle.Default
        Private vl As ValueList

        Public Sub New(key As String)
            Me.Key = key
            Header.Column = Me
        End Sub

        Public Property Key As String
        Public Property Band As UltraGridBand
        Public Property CellActivation As Activation = Activation.AllowEdit
        Public Property CellAppearance As New Appearance
        Public Property Format As String
        Public ReadOnly Property Header As New ColumnHeader
        Public Property NullText As String = ""
        Public ReadOnly Property RowLayoutColumnInfo As New RowLayoutColumnInfo

        Public Property Hidden As Boolean
            Get
                Return hid
            End Get
            Set(value As Boolean)
                hid = value
                Changed()
            End Set
        End Property

        ''' <summary>Width in pixels; unset, the row-layout preferred width or 80.</summary>
        Public Property Width As Integer
            Get
                If w > 0 Then Return w
                If RowLayoutColumnInfo.PreferredCellSize.Width > 0 Then Return RowLayoutColumnInfo.PreferredCellSize.Width
                Return 80
            End Get
            Set(value As Integer)
                w = value
                Changed()
            End Set
        End Property

        ''' <summary>Ascending sorts the band's rows by this column; setting it clears the others.</summary>
        Public Property SortIndicator As SortIndicator
            Get
                Return sortInd
            End Get
            Set(value As SortIndicator)
                If value = SortIndicator.Ascending Then
                    For Each c As UltraGridColumn In Band.Columns.List
                        c.sortInd = SortIndicator.None
                    Next
                End If
                sortInd = value
                Changed()
            End Set
        End Property

        Public Property Style As ColumnStyle
            Get
                Return sty
            End Get
            Set(value As ColumnStyle)
                sty = value
                Changed()
            End Set
        End Property

        Public Property ValueList As ValueList
            Get
                Return vl
            End Get
            Set(value As ValueList)
                vl = value
                Changed()
            End Set
        End Property

        ''' <summary>Fits the width to the caption and the texts of this column in the shown rows.</summary>
        Public Sub PerformAutoResize(type As PerformAutoSizeType)
            ' The type argument is ignored in this stub, so None measures the shown rows just as
            ' VisibleRows does, unlike Infragistics, where None leaves the rows out of the
            ' measurement.
            If Band IsNot Nothing AndAlso Band.Grid IsNot Nothing Then Width = Band.Grid.FitWidth(Me)
        End Sub

        Private Sub Changed()
            If Band IsNot Nothing Then Band.Changed()
        End Sub
    End Class

    ''' <summary>Rows of one band under one parent, in data-source order.</summary>
    Public Class RowsCollection
        Private ReadOnly grid As UltraGrid
        Private ReadOnly data As UltraDataRowsCollection

        Friend Sub New(grid As UltraGrid, data As UltraDataRowsCollection)
            Me.grid = grid
            Me.data = data
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return If(data Is Nothing, 0, data.Count)
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As UltraGridRow
            Get
                Return grid.RowOf(data(index))
            End Get
        End Property
    End Class

    Public Class UltraGridRow
        Friend ReadOnly Grid As UltraGrid
        Friend ReadOnly DataRow As UltraDataRow
        Private ReadOnly cellList As New Dictionary(Of UltraGridColumn, UltraGridCell)
        Private exp As Boolean

        Friend Sub New(grid As UltraGrid, dataRow As UltraDataRow)
            Me.Grid = grid
            Me.DataRow = dataRow
        End Sub

        Public ReadOnly Property Band As UltraGridBand
            Get
                Return Grid.BandOf(DataRow.Band)
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return DataRow.Index
            End Get
        End Property

        Public ReadOnly Property ParentRow As UltraGridRow
            Get
                Dim p As UltraDataRow = DataRow.ParentCollection.ParentRow
                Return If(p Is Nothing, Nothing, Grid.RowOf(p))
            End Get
        End Property

        Public ReadOnly Property ParentCollection As RowsCollection
            Get
                Return New RowsCollection(Grid, DataRow.ParentCollection)
            End Get
        End Property

        Public ReadOnly Property Cells As New CellsCollection(Me)

        Public ReadOnly Property ChildBands As New ChildBandsCollection(Me)

        Friend ReadOnly Property HasChildRows As Boolean
            Get
                For i As Integer = 0 To DataRow.Band.ChildBands.Count - 1
                    If DataRow.GetChildRows(i).Count > 0 Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>Set from code it raises no events; the user's clicks on +/- raise them.</summary>
        Public Property Expanded As Boolean
            Get
                Return exp
            End Get
            Set(value As Boolean)
                If exp <> value Then
                    exp = value
                    Grid.RequestRebuild()
                End If
            End Set
        End Property

        Public Sub ExpandAll()
            Expanded = True
            For b As Integer = 0 To ChildBands.Count - 1
                For i As Integer = 0 To ChildBands(b).Rows.Count - 1
                    ChildBands(b).Rows(i).ExpandAll()
                Next
            Next
        End Sub

        Public Sub Activate()
            Grid.SetActive(Me, Nothing)
        End Sub

        Friend Function CellOf(column As UltraGridColumn) As UltraGridCell
            Dim c As UltraGridCell = Nothing
            If Not cellList.TryGetValue(column, c) Then
                c = New UltraGridCell(Me, column)
                cellList(column) = c
            End If
            Return c
        End Function
    End Class

    Public Class CellsCollection
        Private ReadOnly row As UltraGridRow

        Friend Sub New(row As UltraGridRow)
            Me.row = row
        End Sub

        Default Public ReadOnly Property Item(key As String) As UltraGridCell
            Get
                Return row.CellOf(row.Band.Columns(key))
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As UltraGridCell
            Get
                Return row.CellOf(row.Band.Columns(index))
            End Get
        End Property
    End Class

    Public Class ChildBandsCollection
        Private ReadOnly row As UltraGridRow

        Friend Sub New(row As UltraGridRow)
            Me.row = row
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return row.DataRow.Band.ChildBands.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As UltraGridChildBand
            Get
                Return New UltraGridChildBand(row, index)
            End Get
        End Property
    End Class

    Public Class UltraGridChildBand
        Private ReadOnly index As Integer

        Friend Sub New(parentRow As UltraGridRow, index As Integer)
            Me.ParentRow = parentRow
            Me.index = index
        End Sub

        Public ReadOnly Property ParentRow As UltraGridRow

        Public ReadOnly Property Key As String
            Get
                Return ParentRow.DataRow.Band.ChildBands(index).Key
            End Get
        End Property

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(ParentRow.Grid, ParentRow.DataRow.GetChildRows(index))
            End Get
        End Property
    End Class

    Public Class UltraGridCell
        Private act As Activation = Activation.AllowEdit
        Private sty As ColumnStyle = ColumnStyle.Default
        Private vl As ValueList

        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn
        Public Property TabStop As DefaultableBoolean = DefaultableBoolean.Default

        ''' <summary>The data source's value of this row under the column's key.</summary>
        Public Property Value As Object
            Get
                Return Row.DataRow(Column.Key)
            End Get
            Set(value As Object)
                Row.DataRow(Column.Key) = value
            End Set
        End Property

        ''' <summary>The shown text; while the cell is being edited, the text in its editor.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim t As String = Row.Grid.EditText(Me)
                If t IsNot Nothing Then Return t
                Dim v As Object = Value
                If v Is Nothing OrElse IsDBNull(v) Then Return Column.NullText
                If EffectiveValueList IsNot Nothing Then Return EffectiveValueList.TextOf(v)
                If Column.Format <> "" AndAlso TypeOf v Is IFormattable AndAlso Not TypeOf v Is String Then
                    Return DirectCast(v, IFormattable).ToString(Column.Format, Nothing)
                End If
                Return v.ToString()
            End Get
        End Property

        Public Property Activation As Activation
            Get
                Return act
            End Get
            Set(value As Activation)
                act = value
                Row.Grid.RefreshCell(Me)
            End Set
        End Property

        Public Property Style As ColumnStyle
            Get
                Return sty
            End Get
            Set(value As ColumnStyle)
                sty = value
                Row.Grid.RefreshCell(Me)
            End Set
        End Property

        Public Property ValueList As ValueList
            Get
                Return vl
            End Get
            Set(value As ValueList)
                vl = value
                Row.Grid.RefreshCell(Me)
            End Set
        End Property

        Friend ReadOnly Property EffectiveValueList As ValueList
            Get
                Return If(vl, Column.ValueList)
            End Get
        End Property

        Friend ReadOnly Property IsEditable As Boolean
            Get
                Return act = Activation.AllowEdit AndAlso Column.CellActivation = Activation.AllowEdit
            End Get
        End Property

        Friend ReadOnly Property IsCheckBox As Boolean
            Get
                Dim dc As UltraDataColumn = Row.DataRow.Band.Columns(Column.Key)
                Return dc IsNot Nothing AndAlso dc.DataType Is GetType(Boolean)
            End Get
        End Property

        Public Sub Activate()
            Row.Grid.SetActive(Row, Me)
        End Sub
    End Class

    Public Class CellEventArgs
        Inherits EventArgs

        Public Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub

        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Class DoubleClickCellEventArgs
        Inherits CellEventArgs

        Public Sub New(cell As UltraGridCell)
            MyBase.New(cell)
        End Sub
    End Class

    Public Class RowEventArgs
        Inherits EventArgs

        Public Sub New(row As UltraGridRow)
            Me.Row = row
        End Sub

        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class CancelableRowEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(row As UltraGridRow)
            Me.Row = row
        End Sub

        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class BeforeRowsDeletedEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(rows As UltraGridRow(), displayPromptMsg As Boolean)
            Me.Rows = rows
            Me.DisplayPromptMsg = displayPromptMsg
        End Sub

        Public ReadOnly Property Rows As UltraGridRow()
        Public Property DisplayPromptMsg As Boolean
    End Class

End Namespace
