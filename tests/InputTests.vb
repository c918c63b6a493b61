Imports System.Drawing
Imports vmsDataHandling

''' <summary>Each input kind reaches the data-handling dialog through initSet/loadObject (issue 9).</summary>
Public Class InputTests

    ''' <summary>
    ''' Writes the lines joined by line feeds, plus a final line feed, to folder\name and returns
    ''' the full path so it can go straight to addParent. The first line is the header row and each
    ''' later line is one record.
    ''' </summary>
    Private Shared Function DataFile(ByVal folder As String, ByVal name As String, ParamArray lines() As String) As String
        Dim p As String = Path.Combine(folder, name)
        File.WriteAllText(p, String.Join(vbLf, lines) & vbLf)
        Return p
    End Function

    ''' <summary>
    ''' Returns the texts of the tree's top-level nodes in tree order. The tests compare this list
    ''' with the expected root names.
    ''' </summary>
    Private Shared Function Roots(ByVal form As frmDataHandling) As String()
        Return form.TargetTableTreeView.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>Selects root i and gives the row and column counts the dialog shows.</summary>
    Private Shared Function SelectRoot(ByVal form As frmDataHandling, ByVal i As Integer) As String()
        ' The labels are read after the selection changes, so they show the counts of node i.
        form.TargetTableTreeView.SelectedNode = form.TargetTableTreeView.Nodes(i)
        Return {form.DataInfoRowLabel.Text, form.DataInfoColLabel.Text}
    End Function

    <Fact>
    Public Sub DataFilesAreRootsWithTheirCounts()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        host.addParent(2, "sales", DataFile(host.WorkFolder, "a.vdt", "id,name,price", "1,apple,120.5", "2,orange,80", "3,apple,150"))
        ' The fourth argument gives the root the name "fruit.prices", which is the parent's name,
        ' a dot, then that argument.
        host.addParent(3, "fruit", DataFile(host.WorkFolder, "b.vdt", "name,kind", "kiwi,green"), "prices")
        Using form As frmDataHandling = OpenDialog(New HostProbe, host)
            Assert.Equal({"sales", "fruit.prices"}, Roots(form))
            ' Root 1 is fruit.prices. b.vdt has the header name,kind and one record, so the labels
            ' show 1 row and 2 columns.
            Assert.Equal({"1 行", "2 列"}, SelectRoot(form, 1))
        End Using
    End Sub

    <Fact>
    Public Sub BigDataListLoadsAsBigData()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        Dim part1 As String = DataFile(host.WorkFolder, "p1.vdt", "id,name", "1,a", "2,b")
        Dim part2 As String = DataFile(host.WorkFolder, "p2.vdt", "id,name", "3,c")
        ' list.vdt has the header vdtFiles and one line for each part file, so both parts appear
        ' as the single root "big".
        host.addParent(2, "big", DataFile(host.WorkFolder, "list.vdt", "vdtFiles", part1, part2))
        Using form As frmDataHandling = OpenDialog(New HostProbe, host)
            Assert.Equal({"big"}, Roots(form))
            ' The red fore color is how the tree marks this root as big data.
            Assert.Equal(Color.Red, form.TargetTableTreeView.Nodes(0).ForeColor)
            ' Rows add up across the parts: 2 in p1 plus 1 in p2 give 3. Both parts share the two
            ' columns id,name.
            Assert.Equal({"3 行", "2 列"}, SelectRoot(form, 0))
            Assert.True(form.BigDataPropButton.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseIconListsItsTablesForSelection()
        Dim d As String = TestDb.NewFolder()
        Dim db As New TestDb(d, "create table sales(id int)", "create table items(name text)")
        Dim host As New Host.VmsHost(d, 1, "dh")
        host.addDatabaseParent(2, "db", TestDb.Dsn, "", "", "SQLite3")
        Dim dbName As String = Nothing, tables() As String = Nothing
        ' Only the table-selection dialog gets special handling. Any other modal form, such as the
        ' message box that opens later, is accepted by Modal.Accept.
        Dim modal As New Modal(Sub(f As Form)
                                   Dim sel As frmTableSelection = TryCast(f, frmTableSelection)
                                   If sel Is Nothing Then Modal.Accept(f) : Return
                                   ' The database name and the table list are captured before any
                                   ' button is pressed, so they show what the dialog first offers.
                                   dbName = sel.TblSel_DBNameLabel.Text
                                   tables = sel.TblSel_SumTblListBox.Items.Cast(Of String).ToArray()
                                   ' from the dialog's own loop, so the message box it opens is answered too
                                   sel.BeginInvoke(Sub()
                                                       ' Pressing Next with no table chosen raises a
                                                       ' message box, which is recorded and answered. Then
                                                       ' every table is selected and Next continues.
                                                       sel.TblSel_NextButton.PerformClick()
                                                       sel.TblSel_SelAllButton.PerformClick()
                                                       sel.TblSel_NextButton.PerformClick()
                                                   End Sub)
                               End Sub)
        ' the chosen tables' rows come through the host's script engine (run_sql_on_db), which the
        ' stand-in does not run: loading stops there
        Assert.Null(OpenDialog(New HostProbe, host, modal))
        ' The label shows a fixed prefix followed by the data source name.
        Assert.Equal("接続データベース名： " & TestDb.Dsn, dbName)
        ' The tables are listed as items then sales, which is not the order they were created in.
        Assert.Equal({"items", "sales"}, tables)
        ' Messages(0) is the selection dialog's own text, because Modal records every modal form.
        ' Messages(1) is the box from pressing Next with nothing chosen.
        Assert.Equal("テーブルを 1 つ以上選択してください。", modal.Messages(1))
        ' The empty-record line in the host log shows where loading stopped.
        Assert.Contains("[printMsgToVMS] 空のレコードです。", File.ReadAllText(host.LogFile))
    End Sub

    <Fact>
    Public Sub CancelledTableSelectionStartsEmptyAgain()
        Dim d As String = TestDb.NewFolder()
        Dim db As New TestDb(d, "create table sales(id int)", "create table items(name text)")
        ' The host goes into the shared modCommon field rather than being passed to the script.
        modCommon.m_vmsObj = New Host.VmsHost(d, 1, "dh")
        Dim script As New clsDBScript()
        script.setInitialize(TestDb.Dsn, "", "", "SQLite3")
        Dim selected As New List(Of Integer)
        Dim takeAllAndCancel As Action(Of Form) = Sub(f As Form)
                                                      Dim sel As frmTableSelection = CType(f, frmTableSelection)
                                                      ' The number of already selected tables is recorded
                                                      ' at each showing, before any button is pressed.
                                                      selected.Add(sel.TblSel_SelTblListBox.Items.Count)
                                                      sel.TblSel_SelAllButton.PerformClick()
                                                      sel.SelTbl_CancelButton.PerformClick()
                                                  End Sub
        Using sel As New frmTableSelection
            ' the user takes every table, then cancels: the next showing starts as this one did
            For i As Integer = 1 To 2
                ' The same form instance is shown twice, each time inside Modal.Run so that the
                ' responder answers it.
                Call New Modal(takeAllAndCancel).Run(Sub() sel.ShowDialog(Nothing, script, Nothing))
            Next
        End Using
        ' Both showings start with zero selected tables, so taking every table and then cancelling
        ' leaves nothing behind on the reused form.
        Assert.Equal({0, 0}, selected)
    End Sub

    <Fact>
    Public Sub RDataGivesOneRootPerDataFrame()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "r")
        ' Saves two lists to the RData file whose path is the first argument. vrp1 holds data
        ' frames x and y plus the number n, and vrp2 holds the data frame z.
        RRun("vrp1 <- list(x = data.frame(a = 1:3), n = 1, y = data.frame(b = 1.5)); vrp2 <- list(z = data.frame(c = 1:2, d = 3:4)); " &
             "save(vrp1, vrp2, file = commandArgs(TRUE)[1])", REnv1(host))
        ' A names no data frame, so it stands for every data frame of vrp1
        AddRDataParent(host, 2, "A", 1, Nothing)
        ' The 2 selects vrp2, and "z" picks that list's single data frame.
        AddRDataParent(host, 3, "B", 2, "z")
        Using form As frmDataHandling = OpenDialog(New RProbe, host)
            ' n is not a data frame, so A gives only A.x and A.y. Each root is named
            ' parent.dataframe.
            Assert.Equal({"A.x", "A.y", "B.z"}, Roots(form))
            ' Root 2 is B.z, which has 2 rows (1:2) and the two columns c and d.
            Assert.Equal({"2 行", "2 列"}, SelectRoot(form, 2))
        End Using
        ' isForR is shared state, so it is cleared here to keep later tests out of R mode.
        RModCommon.isForR = False
    End Sub

    ''' <summary>
    ''' Expects the dialog to return Nothing after showing exactly one message, the given one. It
    ''' then clears isForR, as the R test does.
    ''' </summary>
    Private Shared Sub Refused(ByVal addin As clsStartBaseDataHandling, ByVal host As Host.VmsHost, ByVal message As String)
        Dim modal As New Modal
        Assert.Null(OpenDialog(addin, host, modal))
        Assert.Equal({message}, modal.Messages)
        RModCommon.isForR = False
    End Sub

    <Fact>
    Public Sub RDataIsRefusedByTheHostScriptDialog()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        ' The header vrpparameter,vrpvalue with REnvID and RID rows is the R data form that
        ' RDataTests recognises.
        host.addParent(2, "A", DataFile(host.WorkFolder, "a.vdt", "vrpparameter,vrpvalue", "REnvID,1", "RID,1"))
        Refused(New HostProbe, host, "Rデータは入力として受け付けられません。")
    End Sub

    <Fact>
    Public Sub OtherDataIsRefusedByTheRDialog()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "r")
        ' A plain data file with no R parameters.
        host.addParent(2, "A", DataFile(host.WorkFolder, "a.vdt", "a,b", "1,2"))
        Refused(New RProbe, host, "Rデータ以外は入力として受け付けられません。")
    End Sub

    <Fact>
    Public Sub OnlyOneDatabaseInputIsTaken()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        host.addDatabaseParent(2, "db", TestDb.Dsn, "", "", "SQLite3")
        ' The settings file is a key/value DB description. Together with the database icon it
        ' makes two database inputs.
        host.addParent(3, "settings", DataFile(host.WorkFolder, "s.vdt", "VAPDBImportKey,VAPDBImportValue", "DB種類,ODBC",
                                               "データソース," & TestDb.Dsn, "ユーザ名,", "暗号化パスワード,", "ドライバ名,SQLite3"))
        Refused(New HostProbe, host, "入力データアイコンは 1 つ以下にしてください。")
    End Sub
End Class
