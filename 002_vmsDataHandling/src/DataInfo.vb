''' <summary>
''' One data of the dialog: an input or a result, with its node in the data tree.
''' </summary>
Public Class DataInfo
    Public Property Name As String
    Public Property FullName As String
    Public Property Visible As Boolean
    Public Property ExistVdt As Boolean
    Public Property DataPath As String
    Public Property ActPath As String
    Public Property Type As DataType
    Public Property Node As TreeNode
    Public Property ParentDataInfo As DataInfo
    Public Property DataSheetInfo As DataSheetInfo
    Public Property RObjectName As String

    Public Sub New(ByVal name As String, ByVal visible As Boolean, ByVal dataPath As String, ByVal type As DataType, Optional ByVal rObjectName As String = "")
        Me.Name = name
        Me.FullName = name
        Me.Visible = visible
        Me.DataPath = dataPath
        Me.Type = type
        Me.RObjectName = rObjectName
    End Sub

    ''' <summary>
    ''' The data frame in its R object: an input is named "caption.frame", a result by the frame alone.
    ''' </summary>
    Public ReadOnly Property RName As String
        Get
            Return RObjectName & "[[" & quote(Name.Substring(Name.LastIndexOf(".") + 1)) & "]]"
        End Get
    End Property
End Class

''' <summary>
''' Columns of a data: type codes 1 string, 2 integer, 3 real (0 reads as string), -1 the row number.
''' </summary>
Public Class DataSheetInfo
    Public nCol As Integer
    Public nRow As Integer
    Public colNames() As String
    Public colTypes() As Short

    Public Sub New(ByVal nCol As Integer, ByVal nRow As Integer, ByVal colNames() As String, ByVal colTypes() As Short)
        Me.nCol = nCol
        Me.nRow = nRow
        Me.colNames = colNames
        Me.colTypes = colTypes
    End Sub
End Class
