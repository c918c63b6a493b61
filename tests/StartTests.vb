Imports System.Text
Imports vmsDataHandling

''' <summary>The add-ins' start members, called as the host calls them (host stand-in as the host).</summary>
Public Class StartTests
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    Private Shared Function LogOf(ByVal host As Host.VmsHost) As String
        Return File.ReadAllText(host.LogFile)
    End Function

    <Fact>
    Public Sub InitSetDeclaresInputsAndOutputs()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "vms")
        Dim ifo As String = host.m_ifoFile
        Call New clsStartVmsDataHandling().initSet(host)
        Assert.Contains("[setIOInfo] inputs 1 (table, changeable True), outputs 1 (noName, changeable True), icon operate_data_handling.ico, help 3201", LogOf(host))
        ' initSet must leave the host's info-file path as it was.
        Assert.Equal(ifo, host.m_ifoFile)

        host = New Host.VmsHost(TestDb.NewFolder(), 1, "r")
        Call New clsStartRDataHandling().initSet(host)
        ' The R variant declares through setIOInfo_v2, and its help entry carries a chm path under
        ' the host's system root.
        Assert.Contains("[setIOInfo_v2] inputs 1 (table, changeable True), outputs 1 (noName, changeable True), icon VRP_operate_data_handling.ico, help 9108 " &
                        host.systemRoot & "\help\Visual R Platform\VRPHELP.chm", LogOf(host))

        host = New Host.VmsHost(TestDb.NewFolder(), 1, "odbc")
        Call New ODBCSelectTable.ODBCSelectTable().initSet(host)
        Assert.Contains("[setIOInfo] inputs 1 (ODBCSetting, changeable False), outputs 1 (result, changeable False), icon db_table.ico, help 1007", LogOf(host))
    End Sub

    ''' <summary>An info file as the dialog saves it: Shift-JIS, CRLF lines.</summary>
    Private Shared Function InfoFile() As String
        Dim ifo As String = Path.Combine(TestDb.NewFolder(), "vdmNode1.noName.ifo")
        ' The key, icon_name and memo lines hold old values, so the tests can see get_sys_proc_def
        ' replace them with the caller's key and caption.
        File.WriteAllText(ifo, "key=1" & vbCrLf & "icon_name=old" & vbCrLf & "memo=old" & vbCrLf &
                          "入力テーブル名=input" & vbCrLf & "出力テーブル名=out1,out2" & vbCrLf &
                          "出力フォルダ指定方法=1" & vbCrLf & "出力フォルダ=C:\out" & vbCrLf & "ODBC=dsn1" & vbCrLf &
                          "出力データ形式=vdt" & vbCrLf & "選択DBテーブル名=t1" & vbCrLf & "行選択方法=条件" & vbCrLf, SJIS)
        Return ifo
    End Function

    <Fact>
    Public Sub VmsSysProcDefHasOptionsAndDropsDbLines()
        Dim header As String = Nothing, detail As String = Nothing
        Assert.True(New clsStartVmsDataHandling().get_sys_proc_def("detail", "5", "加工", InfoFile(), header, detail))
        ' In detail mode, the host-script variant writes a commented-out outputFolder option and
        ' id/pswd options keyed by 5, then sys_proc with the input and each output prefixed by
        ' "?".
        Assert.Equal("//sys_proc_opt(5,""outputFolder"",""C:\out"");" & vbCrLf &
                     "sys_proc_opt(5,""id"",""User ID=""); // ユーザ名" & vbCrLf &
                     "sys_proc_opt(5,""pswd"",""Password=""); // パスワード" & vbCrLf &
                     "sys_proc(5,input,?out1,?out2); //加工", header)
        ' The folder-method, folder, ODBC, data-format and DB-table lines are left out of detail,
        ' while the row-selection line after them is kept.
        Assert.Equal("##======== Parameter for Process Icon ========" & vbCrLf &
                     "key=5" & vbCrLf & "icon_name=加工" & vbCrLf & "memo=加工" & vbCrLf &
                     "入力テーブル名=input" & vbCrLf & "出力テーブル名=out1,out2" & vbCrLf & "行選択方法=条件" & vbCrLf, detail)

        ' the header alone is keyed by the quoted caption
        Call New clsStartVmsDataHandling().get_sys_proc_def("header", "5", "加工", InfoFile(), header, detail)
        Assert.EndsWith("sys_proc(""加工"",input,?out1,?out2); //加工", header)
        ' Header mode leaves detail empty.
        Assert.Equal("", detail)
    End Sub

    <Fact>
    Public Sub SysProcDefKeepsALastLineItCannotCut()
        Dim ifo As String = Path.Combine(TestDb.NewFolder(), "vdmNode1.noName.ifo")
        ' The file is one line with no line break at its end.
        File.WriteAllText(ifo, "出力フォルダ=C:\out", SJIS)
        Dim header As String = Nothing, detail As String = Nothing
        Assert.True(New clsStartVmsDataHandling().get_sys_proc_def("detail", "5", "加工", ifo, header, detail))
        ' That lone folder line stays in detail even though such lines are dropped elsewhere, and
        ' no line break is added after it.
        Assert.Equal("##======== Parameter for Process Icon ========" & vbCrLf & "出力フォルダ=C:\out", detail)
    End Sub

    <Fact>
    Public Sub RSysProcDefKeepsEveryLine()
        Dim header As String = Nothing, detail As String = Nothing
        Assert.True(New clsStartRDataHandling().get_sys_proc_def("detail", "5", "加工", InfoFile(), header, detail))
        ' The R variant writes sys_proc with no sys_proc_opt lines before it.
        Assert.Equal("sys_proc(5,input,?out1,?out2); //加工", header)
        ' Every line is kept here; only key, icon_name and memo are rewritten.
        Assert.Equal("##======== Parameter for Process Icon ========" & vbCrLf &
                     "key=5" & vbCrLf & "icon_name=加工" & vbCrLf & "memo=加工" & vbCrLf &
                     "入力テーブル名=input" & vbCrLf & "出力テーブル名=out1,out2" & vbCrLf &
                     "出力フォルダ指定方法=1" & vbCrLf & "出力フォルダ=C:\out" & vbCrLf & "ODBC=dsn1" & vbCrLf &
                     "出力データ形式=vdt" & vbCrLf & "選択DBテーブル名=t1" & vbCrLf & "行選択方法=条件" & vbCrLf, detail)
    End Sub

    <Fact>
    Public Sub PopupMenus()
        Dim n As Integer, ids() As Short = Nothing, captions() As String = Nothing, visible() As Boolean = Nothing
        Call New clsStartVmsDataHandling().getNewPopupMenu(n, ids, captions, visible)
        ' The arrays are read from index 1, with index 0 unused, and n counts the entries.
        Assert.Equal(1, n)
        Assert.Equal(12S, ids(1))
        Assert.Equal("", captions(1))
        Assert.False(visible(1))

        Call New clsStartRDataHandling().getNewPopupMenu(n, ids, captions, visible)
        Assert.Equal(2, n)
        ' The R variant puts its visible entry, id 17, before the hidden entry 12 that both
        ' variants share.
        Assert.Equal({17S, 12S}, ids.Skip(1).ToArray())
        Assert.Equal({"Rソースエクスポート", ""}, captions.Skip(1).ToArray())
        Assert.Equal({True, False}, visible.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub VmsForgetResultDeletesResultsAndOutputFolder()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "vms")
        Dim input As String = Path.Combine(host.WorkFolder, "in.vdt")
        File.WriteAllText(input, "a" & vbLf & "1" & vbLf)
        ' addParent returns the path the host hands the add-in, and that path must survive
        ' forgetResult.
        input = host.addParent(2, "in", input)
        Dim outFolder As String = TestDb.NewFolder()
        File.WriteAllText(Path.Combine(outFolder, "part1.csv"), "a")
        ' The info file names outFolder as the output folder, so forgetResult removes that whole
        ' directory, part1.csv included.
        File.WriteAllText(host.m_ifoFile, "出力フォルダ=" & outFolder & vbCrLf, SJIS)
        Dim results() As String = {Path.Combine(host.WorkFolder, "vdmNode1.noName.vdt"), Path.Combine(host.WorkFolder, "vdmNode1.r2.vdt")}
        For Each f As String In results
            File.WriteAllText(f, "a" & vbLf & "1" & vbLf)
        Next

        Call New clsStartVmsDataHandling().forgetResult(host)
        ' Both node-1 result files are removed, the undeclared r2 as well as noName.
        Assert.False(results.Any(Function(f) File.Exists(f)))
        Assert.False(Directory.Exists(outFolder))
        Assert.True(File.Exists(input))
    End Sub

    <Fact>
    Public Sub RForgetResultDeletesResultsAndRData()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "r")
        Dim results() As String = {Path.Combine(host.WorkFolder, "vdmNode1.noName.vdt"), Path.Combine(host.WorkFolder, "vdmNode1.noName.RData")}
        For Each f As String In results
            File.WriteAllText(f, "a" & vbLf & "1" & vbLf)
        Next
        Dim other As String = Path.Combine(host.WorkFolder, "vdmNode2.table.vdt")
        File.WriteAllText(other, "a" & vbLf & "1" & vbLf)

        ' Only node 1's .vdt and .RData go; the vdmNode2 file must remain.
        Call New clsStartRDataHandling().forgetResult(host)
        Assert.False(results.Any(Function(f) File.Exists(f)))
        Assert.True(File.Exists(other))
    End Sub

    <Fact>
    Public Sub RLicenceCheckRefuses()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "r")
        ' checkLicense takes its message window as Object, so the host is passed through an Object
        ' variable.
        Dim msgWindow As Object = host
        ' 201 is the refusal code, and the refusal is reported through prtMessage in the host log.
        Assert.Equal(201, New clsStartRDataHandling().checkLicense("Visual R Platform", msgWindow))
        Assert.Contains("[prtMessage] Visual R Platform のライセンス情報が取得できませんでした。", LogOf(host))
    End Sub
End Class
