''' <summary>
''' Results changed from the data tree's menu (a view made into a table) and the merged script's
''' output-folder line, on the host-script variant. A database result needs the host's engine to
''' read its rows, so the view results are put in place as Execute leaves them: the result, its
''' tree node and its stored script (SQLite).
''' </summary>
Public Class ResultEditTests

    ''' <summary>The host's engine fails the scripts that create a table; it records every script.</summary>
    Private Class NoCreateTableHost
        Inherits Host.VmsHost
        Public Sub New(ByVal folder As String)
            MyBase.New(folder, 1, "dh")
        End Sub

        Public Shadows Function runMyScript(ByVal scriptFile As String, ByVal caption As String) As Boolean
            Return MyBase.runMyScript(scriptFile, caption) AndAlso Not File.ReadAllText(scriptFile).Contains("create table")
        End Function
    End Class

    Private Shared Function Member(ByVal f As frmDataHandling, ByVal name As String) As Object
        Return GetType(frmDataHandling).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>
    ''' The dialog on one data input with view results of database db (name and select each), as
    ''' Execute adds them; those in stored also have their create script stored. The last view
    ''' is selected.
    ''' </summary>
    Private Shared Function OpenWithViews(ByVal host As Host.VmsHost, ByVal views(,) As String, ParamArray stored() As String) As frmDataHandling
        Dim data As String = Path.Combine(host.WorkFolder, "sales.csv")
        File.WriteAllText(data, "id,price" & vbLf & "1,120.5" & vbLf & "2,80" & vbLf)
        host.addParent(2, "sales", data)
        Dim f As frmDataHandling = OpenDialog(New HostProbe, host)
        Dim db As clsDBScript = Member(f, "m_dbScript")
        db.setInitialize(TestDb.Dsn, "", "", "SQLite3")
        Dim infos(views.GetLength(0) - 1) As DataInfo
        For i As Integer = 0 To infos.Length - 1
            infos(i) = New DataInfo("db." & views(i, 0), True, data, DataType.IsView)
            CType(Member(f, "name2OutputDataInfo"), OrderedDictionary).Add(infos(i).Name, infos(i))
            If Not stored.Contains(views(i, 0)) Then Continue For
            Dim script As String = db.getVAPRunScript(db.getDeleteTableScript(views(i, 0), 1)) & vbCrLf &
                db.getCreateTableScript(views(i, 0), views(i, 1), 1)
            CType(Member(f, "result2SnG"), OrderedDictionary).Add(infos(i).Name, New String() {script, ""})
        Next
        f.TargetTableTreeView.SelectedNode = f.TargetTableTreeView.Nodes(0)
        Member(f, "m_dataTree").AddNode(infos)
        f.TargetTableTreeView.SelectedNode = infos(infos.Length - 1).Node
        Return f
    End Function

    ''' <summary>The data tree's "create table" on the selected view; the messages shown.</summary>
    Private Shared Function CreateTable(ByVal f As frmDataHandling) As List(Of String)
        Return RExecuteTests.Answered(AddressOf f.TargetMenuItem_createTbl.PerformClick)
    End Function

    <Fact>
    Public Sub ViewBecomesATableFromItsOwnSelect()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        Using f As frmDataHandling = OpenWithViews(host, {{"dear2", "select * from sales where price > 50"},
                                                          {"dear", "select * from sales where price > 100"}}, "dear2", "dear")
            Assert.Empty(CreateTable(f))
            Dim script As String = DialogTests.LastScript(host)
            Assert.Contains("create table dear as select * from sales where price > 100", script)
            Assert.Equal(DataType.IsTable, OutputInfo(f, "db.dear").Type)
            Assert.Equal(DataType.IsView, OutputInfo(f, "db.dear2").Type)
        End Using
    End Sub

    <Fact>
    Public Sub FailedConversionKeepsTheView()
        Dim failed As String() = {"テーブルの作成に失敗しました。"}
        ' no stored create script: the view is not dropped
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        Using f As frmDataHandling = OpenWithViews(host, {{"dear", "select * from sales where price > 100"}})
            Assert.Equal(failed, CreateTable(f))
            Assert.DoesNotContain("drop view", File.ReadAllText(host.LogFile))
            Assert.Equal(DataType.IsView, OutputInfo(f, "db.dear").Type)
        End Using
        ' the table cannot be made: the view's own script makes it again
        host = New NoCreateTableHost(TestDb.NewFolder())
        Using f As frmDataHandling = OpenWithViews(host, {{"dear", "select * from sales where price > 100"}}, "dear")
            Assert.Equal(failed, CreateTable(f))
            Assert.Contains("create view dear as select * from sales where price > 100", DialogTests.LastScript(host))
            Assert.Equal(DataType.IsView, OutputInfo(f, "db.dear").Type)
        End Using
    End Sub

    ''' <summary>The merged script of a big-data result followed by another result gets the output folder after the "}" of that block.</summary>
    <Fact>
    Public Sub OutputFolderLineFollowsTheBigDataBlock()
        Dim host As Host.VmsHost = Nothing
        Using f As frmDataHandling = DialogTests.Open(host, "id,price" & vbLf & "1,80" & vbLf)
            BigDataProperty.OutputFolder = Path.Combine(host.WorkFolder, "out")
            Dim script As String = String.Join(vbCrLf, {"myFunction = procedure( inputFilePath, outputFolder, &outputFilePath ) {",
                "   table = read_binary( inputFilePath );", "}", "bd( ""vdtFiles"" ) = sel( result(1)!="""", result(1) );", "",
                "cs = table(""id"");", ""})
            Dim merged As String = GetType(frmDataHandling).GetMethod("insertScriptOutputFolder", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {script})
            Assert.Contains("}" & vbCrLf & "outputFolder = """ & BigDataProperty.OutputFolder & """;" & vbCrLf & "bd( ""vdtFiles"" )", merged)
            Assert.EndsWith(vbCrLf & "cs = table(""id"");" & vbCrLf, merged)
        End Using
    End Sub
End Class
