Imports vmsDataHandling

Public Class BigDataPropertyTests
    <Fact>
    Public Sub OkChecksTheParallelCountAndKeepsTheUserFolder()
        Dim host As New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        ' The dialog finds its host through this module field, so it has to be set before
        ' loadObject reads the host's settings.
        modCommon.m_vmsObj = host
        ' A fresh shared message box, so the warning that OK raises below is shown through a box
        ' made for this test.
        modCommon.commonModalMsgBox = New frmModalMsgBox
        Using dlg As New frmBigDataProperty
            dlg.loadObject()
            ' Show is non-modal, so whether OK hid the dialog can be checked afterwards through
            ' Visible.
            dlg.Show()
            Dim modal As New Modal
            ' Run wraps the click so that the message box it opens is answered and its text is
            ' collected in Messages.
            modal.Run(Sub()
                          ' the user empties the box's text field
                          dlg.NPalNumericUpDown.Controls.OfType(Of TextBox).First().Text = ""
                          dlg.OKDlgButton.PerformClick()
                      End Sub)
            ' An empty parallel count is refused with exactly one message, and the dialog stays
            ' open.
            Assert.Equal({"1 以上の並列実行数を設定してください。"}, modal.Messages)
            Assert.True(dlg.Visible)

            Dim folder As String = Path.Combine(host.WorkFolder, "out")
            ' With automatic choice turned off, OK has to keep the given folder exactly as it is
            ' in OutputFolder.
            dlg.BigDataOutputFolder.isAuto = False
            dlg.BigDataOutputFolder.outputFolder = folder
            dlg.OKDlgButton.PerformClick()
            ' This second OK runs outside Modal and hides the dialog.
            Assert.False(dlg.Visible)
            Assert.Equal(folder, dlg.OutputFolder)
        End Using
    End Sub

    <Fact>
    Public Sub OkOnTheModalDialogReportsOk()
        modCommon.m_vmsObj = New Host.VmsHost(TestDb.NewFolder(), 1, "dh")
        Using dlg As New frmBigDataProperty
            dlg.loadObject()
            Dim result As DialogResult
            ' This Modal is handed the form that opens modally and clicks its OK, so that
            ' ShowDialog can return.
            Dim modal As New Modal(Sub(f As Form) CType(f, frmBigDataProperty).OKDlgButton.PerformClick())
            modal.Run(Sub() result = dlg.ShowDialog())
            Assert.Equal(DialogResult.OK, result)
        End Using
    End Sub
End Class
