Imports vmsDataHandling

Public Class CommonRuleTests
    <Fact>
    Public Sub DataTreeBuildsRootsAndResults()
        Using tv As New TreeView
            Dim tree As New clsDataTree
            tree.treeView = tv
            tree.contextMenu = New ContextMenuStrip
            ' setInitialize comes before SetNode.
            tree.setInitialize(Nothing)
            Dim inputs() As DataInfo = {New DataInfo("in1", True, "a.vdt", DataType.IsVAP), New DataInfo("in2", False, "b.vdt", DataType.IsVAP)}
            ' Each DataInfo becomes a root node in the given order. Its second argument sets the
            ' node's Checked, and its Node field is set to the node that was created, as the Same
            ' check shows.
            tree.SetNode(inputs)
            Assert.Equal(2, tv.Nodes.Count)
            Assert.Same(inputs(0).Node, tv.Nodes(0))
            Assert.True(tv.Nodes(0).Checked)
            Assert.False(tv.Nodes(1).Checked)

            ' results go under the selected node
            Dim results() As DataInfo = {New DataInfo("db.t1", True, Nothing, DataType.IsTable), New DataInfo("db.v1", True, Nothing, DataType.IsView)}
            ' No selection is made here, yet after SetNode the results land under in1, the first
            ' root.
            tree.AddNode(results)
            Assert.Equal(2, tv.Nodes(0).Nodes.Count)
            Assert.Same(tv.Nodes(0), results(0).Node.Parent)
            Assert.False(results(0).Node.NodeFont.Italic)
            ' The view result (IsView) gets an italic font and the table result does not.
            Assert.True(results(1).Node.NodeFont.Italic)
            ' The view's node carries the tree's context menu.
            Assert.Same(tree.contextMenu, results(1).Node.ContextMenuStrip)
        End Using
    End Sub

    <Fact>
    Public Sub RenamingADatabaseRenamesItInTheKeysOfItsTables()
        Using tv As New TreeView
            Dim tree As New clsDataTree
            tree.treeView = tv
            ' The node's key is "main.shop.items" and its text is "shop.items". The rename has to
            ' change the database part of both.
            Dim table As TreeNode = tv.Nodes.Add("in1", "in1").Nodes.Add("main.shop.items", "shop.items")
            ' Renaming database shop to store gives text "store.items" and key "main.store.items".
            tree.renameChildNodes("shop", "store")
            Assert.Equal({"store.items", "main.store.items"}, {table.Text, table.Name})
        End Using
    End Sub

    <Fact>
    Public Sub ResultNameInTheTreeIsRefusedWhenItCannotBeConfirmed()
        Using tv As New TreeView
            Dim input As TreeNode = tv.Nodes.Add("in1", "in1")
            input.Nodes.Add("r1", "r1")
            ' The active data is module state. Its node already holds a result r1, so r1 counts as
            ' an existing result name.
            ActiveDataInfo = New DataInfo("in1", True, "a.vdt", DataType.IsVAP) With {.Node = input}
            Dim tab As New clsBase
            ' The lambda fills the module list AllDataNames with in1 and r1 when the tab asks for
            ' the taken names.
            tab.setInitialize(New clsDBScript, Nothing, Sub() AllDataNames = {"in1", "r1"}, Nothing, Nothing)
            ' the tab has no confirmation form, so the overwrite of r1 cannot be asked
            Dim name As String = Nothing
            Dim ok As Boolean = tab.checkResultName("r1", name)
            ' The module list is cleared so that later tests, which run one at a time in the same
            ' process, do not see these names.
            AllDataNames = Nothing
            Assert.False(ok)
        End Using
    End Sub

    <Fact>
    Public Sub TableListThroughOdbc()
        ' A new SQLite database with tables sales and shops, reached through TestDb.Dsn.
        Dim db As New TestDb(TestDb.NewFolder(), "CREATE TABLE sales(id INTEGER, name TEXT)", "CREATE TABLE shops(id INTEGER)")
        Dim script As New clsDBScript
        script.setInitialize(TestDb.Dsn, "", "", "SQLite3")
        Assert.False(String.IsNullOrEmpty(script.getConnectionDBName()))
        Dim names() As String = Nothing
        Assert.True(script.getTableNameList(False, False, names))
        ' The names are sorted before comparing, so the order the driver lists tables in does not
        ' matter.
        Assert.Equal({"sales", "shops"}, names.OrderBy(Function(n) n).ToArray())
    End Sub
End Class
