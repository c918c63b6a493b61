''' <summary>Info files of an earlier session read back when the dialog opens again, and helpers of the part's dialogs.</summary>
Public Class SavedInfoTests
    ''' <summary>
    ''' Code page 932 is Shift-JIS; the info files are written and read back in it so that the
    ''' Japanese keys round-trip.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    <Fact>
    Public Sub ReopenAndCloseKeepEveryScriptAndGuiBlock()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        Dim csv As String = Path.Combine(host.WorkFolder, "sales.csv")
        File.WriteAllText(csv, "id,name" & vbLf & "1,apple" & vbLf)
        host.addParent(2, "sales", csv)
        ' the earlier session's outputs a and b; a's result and delete scripts are empty blocks,
        ' and the GUI file ends with the big-data line
        host.setIOInfoS(1, {"table"}, True, 2, {"a", "b"}, True)
        Dim ifo As String = host.getMyInfoFile()
        ' The Data file declares one input and two results, each result line naming the input
        ' table and the result after a backslash.
        File.WriteAllText(ifo & "Data", String.Join(vbCrLf, "入力数=1", "入力1=table,1,0,1", "結果数=2", "結果1=table\a,1,0,1", "結果2=table\b,1,0,1") & vbCrLf, SJIS)
        ' Result a's run and delete scripts are empty $$$start/$$$end blocks, while b's each hold
        ' one line; reopening must not drop a from either count.
        File.WriteAllText(ifo & "Spt", String.Join(vbCrLf, "実行数=2", "実行1=a", "スクリプト1=", "$$$start", "$$$end", "実行2=b", "スクリプト2=", "$$$start", "b = table(""id"");", "$$$end",
                                                   "削除数=2", "削除1=a", "Dスクリプト1=", "$$$start", "$$$end", "削除2=b", "Dスクリプト2=", "$$$start", "x = 1;", "$$$end") & vbCrLf, SJIS)
        ' The GUI file has no trailing line break, and its last block is the big-data heading with
        ' no keys under it.
        File.WriteAllText(ifo & "GUI", String.Join(vbCrLf, "## a", "操作=2", "結果=a", "列名=id", "## b", "操作=2", "結果=b", "列名=id", "## BigData フォルダ出力プロパティ"), SJIS)

        ' Opening and closing the dialog with no edits rewrites the info files from what it read.
        Using f As frmDataHandling = OpenDialog(New HostProbe, host)
            f.CloseButton.PerformClick()
        End Using
        Dim spt() As String = File.ReadAllLines(ifo & "Spt", SJIS)
        ' Matching only the count and name lines leaves the script bodies out, so the check is
        ' that both names and both counts survive in their original order.
        Assert.Equal({"実行数=2", "実行1=a", "実行2=b", "削除数=2", "削除1=a", "削除2=b"}, spt.Where(Function(l) l Like "実行*=*" Or l Like "削除*=*"))
        Assert.Equal({"結果=a", "結果=b"}, File.ReadAllLines(ifo & "GUI", SJIS).Where(Function(l) l.StartsWith("結果=")))
    End Sub

    <Fact>
    Public Sub ConfirmationWithoutOwnerShowsTheNames()
        Using dlg As New frmConfirmResult
            Dim result As DialogResult
            Dim modal As New Modal
            modal.Run(Sub() result = dlg.ShowDialog({"a", "b"}))
            Assert.Equal(DialogResult.OK, result)
            ' With no owner, the names are joined with ", " into the one message the Modal helper
            ' captured.
            Assert.Contains("a, b", modal.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub KeyIndexOfAStringKey()
        Dim dict As New Specialized.OrderedDictionary From {{"a", 10}, {"b", 20}}
        ' Lookup follows insertion order, so "b" gives index 1, and a missing key gives -1 rather
        ' than an exception.
        Assert.Equal(1, modCommon.getIndexKeyOrderedDictionary("b", dict))
        Assert.Equal(-1, modCommon.getIndexKeyOrderedDictionary("c", dict))
    End Sub
End Class
