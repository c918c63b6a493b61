' Stand-in for the commercial Infragistics UltraDataSource: an in-memory hierarchical table
' (bands of columns, rows with child rows per child band) that the grid stand-in binds to.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinDataSource

    ''' <summary>
    ''' Holds hierarchical data in memory: the source owns the top band and its rows, each band
    ''' lists its columns and child bands, and each row keeps its values keyed by column name, plus
    ''' child-row collections made on first request, one per child band. Every row collection points
    ''' back to the source, so resizing, removing and value sets all raise the source's Changed
    ''' event: row Nothing for row changes, the row and key for a value set. Reading an unset column
    ''' gives DBNull, and a set value is converted to the column's type when the conversion does not
    ''' throw.
    ''' </summary>
    Public Class UltraDataSource
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Band As New UltraDataBand("Band 0")
        Public ReadOnly Property Rows As UltraDataRowsCollection

        ''' <summary>Raised when rows are added or removed (row Nothing) or a value is set (row and key).</summary>
        Friend Event Changed(row As UltraDataRow, key As String)

        Public Sub New()
            Rows = New UltraDataRowsCollection(Me, Band, Nothing)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Friend Sub OnChanged(row As UltraDataRow, key As String)
            RaiseEvent Changed(row, key)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraDataBand
        Public Property Key As String
        Public ReadOnly Property Columns As New UltraDataColumnsCollection
        Public ReadOnly Property ChildBands As New UltraDataBandsCollection

        Public Sub New(key As String)
            Me.Key = key
        End Sub
    End Class

    Public Class UltraDataColumn
        Public Property Key As String
        Public Property DataType As Type = GetType(String)
        Public Property AllowDBNull As DefaultableBoolean = DefaultableBoolean.Default

        Public Sub New(key As String)
            Me.Key = key
        End Sub
    End Class

    Public Class UltraDataColumnsCollection
        Inherits Infragistics.Win.ItemsCollection(Of UltraDataColumn)

        Public Sub AddRange(columns As Object())
            For Each c As UltraDataColumn In columns
                List.Add(c)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(key As String) As UltraDataColumn
            Get
                Return List.Find(Function(c) c.Key = key)
            End Get
        End Property
    End Class

    Public Class UltraDataBandsCollection
        Inherits Infragistics.Win.ItemsCollection(Of UltraDataBand)

        Public Sub AddRange(bands As Object())
            For Each b As UltraDataBand In bands
                List.Add(b)
            Next
        End Sub

    End Class

    ''' <summary>The rows of one band under one parent row (or the top rows).</summary>
    Public Class UltraDataRowsCollection
        Inherits Infragistics.Win.ItemsCollection(Of UltraDataRow)
        Friend ReadOnly Source As UltraDataSource
        Friend ReadOnly Band As UltraDataBand
        Friend ReadOnly ParentRow As UltraDataRow

        Friend Sub New(source As UltraDataSource, band As UltraDataBand, parentRow As UltraDataRow)
            Me.Source = source
            Me.Band = band
            Me.ParentRow = parentRow
        End Sub

        ''' <summary>Adds empty rows at the end or drops rows from the end until there are count rows.</summary>
        Public Sub SetCount(count As Integer)
            While List.Count < count
                List.Add(New UltraDataRow(Me, List.Count))
            End While
            If List.Count > count Then List.RemoveRange(count, List.Count - count)
            Source.OnChanged(Nothing, Nothing)
        End Sub

        Public Sub Clear()
            SetCount(0)
        End Sub

        Friend Sub Remove(row As UltraDataRow)
            List.Remove(row)
            For i As Integer = 0 To List.Count - 1
                List(i).Index = i
            Next
            Source.OnChanged(Nothing, Nothing)
        End Sub
    End Class

    Public Class UltraDataRow
        Friend ReadOnly ParentCollection As UltraDataRowsCollection
        Private ReadOnly values As New Dictionary(Of String, Object)
        Private children As UltraDataRowsCollection()
        ''' <summary>The grid row shown for this row (kept by the grid stand-in).</summary>
        Friend GridRow As Object

        Friend Sub New(parent As UltraDataRowsCollection, index As Integer)
            ParentCollection = parent
            Me.Index = index
        End Sub

        Public Property Index As Integer

        Friend ReadOnly Property Band As UltraDataBand
            Get
                Return ParentCollection.Band
            End Get
        End Property

        ''' <summary>A value set to a typed column is converted to the column's type when it can be.</summary>
        Default Public Property Item(key As String) As Object
            Get
                Dim col As UltraDataColumn = Band.Columns(key)
                If col Is Nothing Then Throw New ArgumentException("No column " & key)
                Dim v As Object = Nothing
                If values.TryGetValue(key, v) Then Return v
                Return DBNull.Value
            End Get
            Set(value As Object)
                Dim col As UltraDataColumn = Band.Columns(key)
                If col Is Nothing Then Throw New ArgumentException("No column " & key)
                If value Is Nothing Then value = DBNull.Value
                If Not IsDBNull(value) AndAlso col.DataType IsNot GetType(Object) AndAlso Not col.DataType.IsInstanceOfType(value) Then
                    Try
                        value = Convert.ChangeType(value, col.DataType)
                    Catch ex As Exception
                    End Try
                End If
                values(key) = value
                ParentCollection.Source.OnChanged(Me, key)
            End Set
        End Property

        Default Public Property Item(index As Integer) As Object
            Get
                Return Item(Band.Columns(index).Key)
            End Get
            Set(value As Object)
                Item(Band.Columns(index).Key) = value
            End Set
        End Property

        Public Function GetChildRows(bandIndex As Integer) As UltraDataRowsCollection
            If children Is Nothing Then
                ReDim children(Band.ChildBands.Count - 1)
            End If
            If children(bandIndex) Is Nothing Then
                children(bandIndex) = New UltraDataRowsCollection(ParentCollection.Source, Band.ChildBands(bandIndex), Me)
            End If
            Return children(bandIndex)
        End Function
    End Class

End Namespace
