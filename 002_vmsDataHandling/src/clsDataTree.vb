' Wraps a WinForms TreeView that lists data items as root nodes with table, view and other
' children. SetNode builds one root per DataInfo and AddNode attaches children under the selected
' node, linking each DataInfo to its tree node through its Node field. Node colours come from the
' DataColor table indexed by the item's Type, and SetColorNode recolours a node for an active
' state. DrawNode, which has the signature of an owner-draw handler, paints the selected row
' itself and leaves other rows to default drawing. treeView must be assigned before setInitialize,
' which clears the tree and records the default colours that SetColorNode uses.
Option Strict Off
Option Explicit On
Imports System.Collections
Imports System.Drawing.SystemColors

Public Class clsDataTree

    Private m_rootNodes() As TreeNode

    Private defaultBackColor As System.Drawing.Color
    ''' <summary>
    ''' These colours come from system colours, so selection and greyed-out nodes follow the user's
    ''' theme.
    ''' </summary>
    Private selectBackColor As System.Drawing.Color = GradientActiveCaption
    Private defaultForeColor As System.Drawing.Color
    Private unvisibleForeColor As System.Drawing.Color = GrayText
    Private selectForeColor As System.Drawing.Color = HighlightText
    ''' <summary>
    ''' Indexed by a DataInfo Type value; the five entries cover indices 0 to 4, and a larger Type
    ''' throws IndexOutOfRangeException in SetNode, AddNode and SetColorNode.
    ''' </summary>
    Private DataColor() As System.Drawing.Color = {System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Blue, System.Drawing.Color.Blue, System.Drawing.Color.Green}

    Public m_vmsObj As Object

    Public treeView As System.Windows.Forms.TreeView
    Public contextMenu As ContextMenuStrip

    Public CallPrintMsgToVMS As CallPrintMsgToVMS

    Public Property SelectedNode() As TreeNode
        Get
            SelectedNode = treeView.SelectedNode
        End Get
        Set(ByVal Value As TreeNode)
            treeView.SelectedNode = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so clsDataTree(node) returns the node's parent; it is Nothing for a root
    ''' node and throws if node itself is Nothing.
    ''' </summary>
    Default Public ReadOnly Property ParentNode(ByVal node As TreeNode) As TreeNode
        Get
            ParentNode = node.Parent
        End Get
    End Property

    ''' <summary>
    ''' Only the selected node is painted here; every other node falls through to e.DrawDefault. The
    ''' connector for a node starts offset (10) pixels left of its text bounds.
    ''' </summary>
    Public Sub DrawNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs)
        Dim fg As Brush = New SolidBrush(e.Node.ForeColor)
        Dim bg As Brush = New SolidBrush(GradientActiveCaption)
        Dim backColor As Brush = New SolidBrush(Window)
        Dim font As System.Drawing.Font = e.Node.NodeFont
        Dim iconMinusPlus As System.Drawing.Image
        Dim x As Integer = e.Bounds.X
        Dim y As Integer = e.Bounds.Y
        Dim fullHeight As Integer = e.Bounds.Height
        Dim nodeX As Integer = e.Node.Bounds.X
        Dim drawX As Integer
        Dim pix As Integer
        Dim lineWidth As Integer = 10
        Dim offset As Integer = 10

        Try
            'Select one node 
            If e.Node.IsSelected Then
                e.Graphics.FillRectangle(bg, e.Node.Bounds)

                If font Is Nothing Then
                    font = CType(sender, TreeView).Font
                End If

                ' Text is indented 20 pixels per level from the row's left edge, independent of
                ' e.Node.Bounds.X.
                drawX = e.Bounds.Left + e.Node.Level * 20

                e.Graphics.DrawString(e.Node.Text, font, fg, drawX, e.Bounds.Top + 1)

                'Draw lines
                'Calculating the line width and root position 
                If e.Node.Level = 0 And e.Node.Index = 0 Then
                    'If it's a root node 
                    lineWidth = ((nodeX - offset) - x) / 2
                    pix = nodeX - offset - lineWidth
                Else
                    pix = nodeX - offset
                End If

                Using dashColor As New Pen(Color.Gray)
                    dashColor.DashStyle = Drawing2D.DashStyle.Dot
                    Dim drawY As Integer
                    Dim parent As TreeNode
                    Dim p As Integer

                    ' The vertical middle of the row plus one; y=20 with height 16 gives 29.
                    drawY = CInt(y + (fullHeight / 2)) + 1
                    'rootLine
                    e.Graphics.DrawLine(dashColor, pix, drawY, pix + lineWidth, drawY)
                    'VerLine
                    If Not e.Node.PrevNode Is Nothing OrElse Not e.Node.Parent Is Nothing Then
                        e.Graphics.DrawLine(dashColor, pix, y, pix, drawY)
                    End If

                    ' The lower half reaches the next sibling's top, which can lie several rows
                    ' down when this node is expanded.
                    If Not e.Node.NextNode Is Nothing Then
                        e.Graphics.DrawLine(dashColor, pix, drawY, pix, e.Node.NextNode.Bounds.Top)
                    End If

                    parent = e.Node.Parent
                    p = offset

                    ' For each ancestor that has a later sibling, a full-height line is drawn
                    ' through this row at that ancestor's X minus 10, so the ancestor's branch
                    ' continues past this row.
                    While Not parent Is Nothing
                        If Not parent.NextNode Is Nothing Then
                            e.Graphics.DrawLine(dashColor, parent.Bounds.X - p, y, parent.Bounds.X - p, y + fullHeight)
                        End If
                        parent = parent.Parent
                    End While

                    If e.Node.Nodes.Count > 0 Then
                        If Not e.Node.IsExpanded Then
                            iconMinusPlus = My.Resources.plus
                        Else
                            iconMinusPlus = My.Resources.minus
                        End If
                        ' The plus or minus icon is centred on the vertical line at pix, and set
                        ' two pixels below the row's vertical centre.
                        drawX = pix - iconMinusPlus.Width / 2
                        drawY = CInt(y + (fullHeight - iconMinusPlus.Height) / 2) + 2
                        e.Graphics.DrawImage(iconMinusPlus, drawX, drawY)
                    End If
                End Using

                ' Leaving here skips DrawDefault so the custom painting stands; the Finally block
                ' still disposes the brushes.
                Exit Sub
            End If
            e.DrawDefault = True

        Catch exp As Exception

        Finally
            fg.Dispose()
            bg.Dispose()
            backColor.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The roots are appended to any existing nodes, and the first new root is selected. An empty
    ''' array throws at m_rootNodes(0).
    ''' </summary>
    Public Sub SetNode(ByRef dataInfo() As DataInfo)
        Dim i As Integer

        ReDim m_rootNodes(dataInfo.Count - 1)

        For i = 0 To dataInfo.Count - 1
            m_rootNodes(i) = New System.Windows.Forms.TreeNode(dataInfo(i).Name)
            m_rootNodes(i).Checked = dataInfo(i).Visible
            m_rootNodes(i).Name = dataInfo(i).Name
            m_rootNodes(i).ForeColor = DataColor(dataInfo(i).Type)
            dataInfo(i).Node = m_rootNodes(i)
        Next
        treeView.Nodes.AddRange(m_rootNodes)
        treeView.SelectedNode = m_rootNodes(0)
    End Sub

    ''' <summary>
    ''' The returned array has one slot per childNodes entry. The slot is Nothing where a child was
    ''' skipped because the selected node already has a child keyed by that Name. The function
    ''' returns Nothing when no node is selected.
    ''' </summary>
    Public Function AddNode(ByRef childNodes() As DataInfo) As TreeNode()
        Dim dbName As String
        Dim i As Integer
        Dim resultName As String
        Dim nodes() As TreeNode
        Dim currentNode As TreeNode = treeView.SelectedNode
        Dim rootNode As TreeNode


        If currentNode Is Nothing Then
            Exit Function
        End If

        ReDim nodes(childNodes.Count - 1)

        For i = 0 To childNodes.Count - 1

            If currentNode.Nodes.ContainsKey(childNodes(i).Name) Then
                Continue For
            End If

            resultName = getResultName(childNodes(i).Name)

            nodes(i) = New TreeNode(resultName)
            nodes(i).ContextMenuStrip = contextMenu
            nodes(i).Checked = True
            'Use the default color
            nodes(i).ForeColor = DataColor(childNodes(i).Type)
            nodes(i).BackColor = Window
            childNodes(i).Node = nodes(i)

            ' The key depends on the type: VAP, BD and RData use the result name, while tables and
            ' views use dbName & "." & resultName. Any other type leaves Name empty, so GetNode
            ' cannot find that node.
            Select Case childNodes(i).Type
                Case DataType.isVAP, DataType.isBD, DataType.isRData
                    nodes(i).Name = resultName

                Case DataType.isTable, DataType.isView
                    'get root node because, a base data node has many sub nodes of tables and views.
                    rootNode = GetRootNode(currentNode)
                    'if the tableNames have a component of the DB name, delete and create name property.
                    dbName = getDBName(childNodes(i).Name)
                    nodes(i).Name = dbName & "." & resultName

            End Select

            ' Views are shown in italics; every other child gets a regular font in the tree's own
            ' family and size.
            If childNodes(i).Type = DataType.isView Then
                nodes(i).nodeFont = _
                    New Font(Me.treeView.Font.FontFamily, Me.treeView.Font.Size, FontStyle.Italic)
            Else
                nodes(i).nodeFont = _
                    New Font(Me.treeView.Font.FontFamily, Me.treeView.Font.Size)
            End If

        Next
        ' The Nothing gaps left by skipped children are dropped before AddRange, while the
        ' returned array keeps them.
        Dim newNodes As New List(Of TreeNode)
        For Each newNode As TreeNode In nodes
            If newNode IsNot Nothing Then newNodes.Add(newNode)
        Next
        currentNode.Nodes.AddRange(newNodes.ToArray())
        currentNode.Expand()
        AddNode = nodes
    End Function

    ''' <summary>
    ''' Root nodes are never touched. Text is changed only for nodes whose text begins with
    ''' "oldName.", and only that leading name is swapped; a key holding ".oldName." gets it swapped
    ''' for ".newName.".
    ''' </summary>
    Public Function renameChildNodes(ByVal oldName As String, ByVal newName As String) As Boolean
        Dim allNodes As ArrayList = Me.GetAllNodes(Me.treeView.Nodes)
        Dim index As Integer
        Dim node As TreeNode

        For Each node In allNodes
            If node.Level = 0 Then
                ' root node is not changed.
                Continue For
            End If
            'modify the texts and names of the nodes of tables,views belonged to a DB of which name was modified.
            ' modify text.
            index = node.Text.IndexOf(oldName + ".")
            If index = 0 Then
                node.Text = newName + node.Text.Substring(oldName.Length)
            End If
            ' modify name.
            index = node.Name.IndexOf("." + oldName + ".")
            If index >= 0 Then
                node.Name = node.Name.Replace("." + oldName + ".", "." + newName + ".")
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns nodes in depth-first pre-order, with each node followed by all its descendants;
    ''' passing Nothing walks the whole tree.
    ''' </summary>
    Public Function GetAllNodes( _
        ByVal Nodes As TreeNodeCollection) As ArrayList

        GetAllNodes = New ArrayList
        If Nodes Is Nothing Then Nodes = Me.treeView.Nodes
        For Each Node As TreeNode In Nodes
            GetAllNodes.Add(Node)
            If Node.GetNodeCount(False) > 0 Then
                GetAllNodes.AddRange(GetAllNodes(Node.Nodes))
            End If
        Next

    End Function

    ''' <summary>
    ''' Matches on node Name, not Text, using StrComp under the file's Option Compare setting. The
    ''' search is pre-order and the first match wins, and the function returns Nothing when no node
    ''' matches.
    ''' </summary>
    Public Function GetNode( _
        ByVal Nodes As TreeNodeCollection, _
        ByVal nodeText As String) As TreeNode

        Dim SearchNode As TreeNode = Nothing
        Dim ResultNode As TreeNode = Nothing
        Dim m_nodeText As String

        If Nodes Is Nothing Then Nodes = treeView.Nodes
        For Each SearchNode In Nodes
            m_nodeText = SearchNode.Name
            If StrComp(m_nodeText, nodeText) = 0 Then
                ResultNode = SearchNode
                Exit For
            End If
            If SearchNode.GetNodeCount(False) > 0 Then
                ResultNode = GetNode(SearchNode.Nodes, nodeText)
                If Not ResultNode Is Nothing Then
                    Exit For
                End If
            End If
        Next
        GetNode = ResultNode

    End Function

    ''' <summary>
    ''' Climbs Parent until Level 0, so a root is returned as itself.
    ''' </summary>
    Public Function GetRootNode(ByVal node As TreeNode) As TreeNode
        While node.Level > 0
            node = node.Parent
        End While
        GetRootNode = node
    End Function

    Public Sub DeleteNode(ByVal Node As TreeNode)
        If Node Is Nothing Then Exit Sub
        Node.Remove()
    End Sub

    ''' <summary>
    ''' UnActive greys the text. Active highlights the background, greys unchecked nodes, and gives
    ''' a checked node its type colour only when its Name matches ActiveDataInfo. HealthCheck
    ''' restores the background and recolours the matching node. Any other state value changes
    ''' nothing.
    ''' </summary>
    Public Sub SetColorNode(ByVal node As TreeNode, ByVal state As Integer)

        If node Is Nothing Then Exit Sub

        'Set color of node
        Select Case state
            Case EnumActiveState.UnActive
                ' defaultBackColor holds Color.Empty until setInitialize records the tree's
                ' colour.
                node.BackColor = defaultBackColor
                node.ForeColor = unvisibleForeColor


            Case EnumActiveState.Active

                ' set Background color to Enable command color
                node.BackColor = selectBackColor

                If node.Checked Then
                    If node.Name = ActiveDataInfo.Name Then
                        node.ForeColor = DataColor(ActiveDataInfo.Type)
                    End If

                Else
                    node.ForeColor = unvisibleForeColor
                End If

            Case EnumActiveState.HealthCheck
                node.BackColor = defaultBackColor
                If node.Name = ActiveDataInfo.Name Then
                    node.ForeColor = DataColor(ActiveDataInfo.Type)
                End If

        End Select
    End Sub
    'clear the child nodes of the root nodes.
    Public Sub resetChildNodes()
        Dim node As TreeNode
        For Each node In Me.treeView.Nodes
            node.Nodes.Clear()
        Next
    End Sub

    Public Sub reset()
        treeView.Nodes.Clear()
        ' Leaves a one-element array that holds Nothing.
        ReDim m_rootNodes(0)
    End Sub

    ''' <summary>
    ''' Replaces the selected node's font with a regular one of the same family and size, undoing
    ''' the italics given to views. It needs a selected node whose NodeFont is set, as AddNode does
    ''' for children.
    ''' </summary>
    Public Function setIsTable() As Boolean
        treeView.SelectedNode.nodeFont = _
        New Font(Me.treeView.SelectedNode.nodeFont.FontFamily, Me.treeView.SelectedNode.nodeFont.Size)
    End Function

    Public Sub setInitialize( _
    ByVal callPrint As CallPrintMsgToVMS)
        'Finally clear treeview 
        Me.CallPrintMsgToVMS = callPrint
        reset()
        'Set default color for background and foreground of the treeview
        defaultBackColor = treeView.BackColor
        defaultForeColor = treeView.ForeColor

    End Sub

End Class
