' Stand-in for the commercial Infragistics.Win library (appearances, value lists, UI elements and
' shared enums), written from what the data-handling dialog calls.
Imports System.Drawing

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum HAlign
        [Default]
        Left
        Center
        Right
    End Enum

    Public Enum VAlign
        [Default]
        Top
        Bottom
    End Enum

    Public Enum GradientStyle
        [Default]
        None
        Rectangular
        VerticalBump
    End Enum

    Public Enum Alpha
        [Default]
        Opaque
    End Enum

    ''' <summary>Colours and alignment of a grid part; the grid uses the colours and alignment.</summary>
    Public Class Appearance
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property BackGradientStyle As GradientStyle = GradientStyle.Default
        Public Property BorderColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property TextHAlign As HAlign = HAlign.Default
        Public Property TextVAlign As VAlign = VAlign.Default
        Public Property ThemedElementAlpha As Alpha = Alpha.Default
    End Class

    ''' <summary>A list of choices shown as a drop-down: each item has a data value and a shown text.</summary>
    Public Class ValueList
        Public ReadOnly Property ValueListItems As New ValueListItemsCollection

        ''' <summary>The shown text for a data value (the value itself when no item has it).</summary>
        Friend Function TextOf(value As Object) As String
            For Each it As ValueListItem In ValueListItems.List
                If Object.Equals(it.DataValue, value) Then Return it.DisplayText
            Next
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString()
        End Function

        ''' <summary>The data value for a shown text (the text itself when no item has it).</summary>
        Friend Function ValueOf(text As String) As Object
            For Each it As ValueListItem In ValueListItems.List
                If it.DisplayText = text Then Return it.DataValue
            Next
            Return text
        End Function
    End Class

    ''' <summary>The list behind the stand-in's collections: the count and the items by position.</summary>
    Public MustInherit Class ItemsCollection(Of T)
        Friend ReadOnly List As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return List(index)
            End Get
        End Property
    End Class

    Public Class ValueListItemsCollection
        Inherits Infragistics.Win.ItemsCollection(Of ValueListItem)

        Public Function Add(dataValue As Object) As ValueListItem
            Return Add(dataValue, If(dataValue Is Nothing, "", dataValue.ToString()))
        End Function

        Public Function Add(dataValue As Object, displayText As String) As ValueListItem
            Dim it As New ValueListItem With {.DataValue = dataValue, .DisplayText = displayText}
            List.Add(it)
            Return it
        End Function

        Public Sub Clear()
            List.Clear()
        End Sub

    End Class

    Public Class ValueListItem
        Public Property DataValue As Object
        Public Property DisplayText As String
    End Class

    ''' <summary>
    ''' A spot of a control: ElementFromPoint finds the spot under a point, GetContext gives the
    ''' grid object (cell, column, row) of that spot.
    ''' </summary>
    Public Class UIElement
        Private ReadOnly finder As Func(Of Point, UIElement)
        Private ReadOnly contexts As Object()

        Friend Sub New(finder As Func(Of Point, UIElement), ParamArray contexts As Object())
            Me.finder = finder
            Me.contexts = contexts
        End Sub

        Public Function ElementFromPoint(point As Point) As UIElement
            Return If(finder Is Nothing, Nothing, finder(point))
        End Function

        Public Function GetContext(type As Type) As Object
            For Each c As Object In contexts
                If c IsNot Nothing AndAlso type.IsInstanceOfType(c) Then Return c
            Next
            Return Nothing
        End Function
    End Class

End Namespace
