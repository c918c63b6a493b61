Imports vmsDataHandling

''' <summary>
''' Answers the modal dialogs that an action opens, as a user would: while the action runs, each
''' modal form that shows is handed to the responder (its text is recorded first). The default
''' responder presses OK (or Yes) on the part's message box and closes any other dialog.
''' </summary>
Public Class Modal
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_responder As Action(Of Form)

    Public Sub New(Optional ByVal responder As Action(Of Form) = Nothing)
        m_responder = If(responder, New Action(Of Form)(AddressOf Modal.Accept))
    End Sub

    ''' <summary>Runs the action and answers every modal dialog it opens.</summary>
    Public Sub Run(ByVal action As Action)
        Dim seen As New HashSet(Of Form)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If Not f.Modal OrElse Not f.Visible OrElse seen.Contains(f) Then Continue For
                                       seen.Add(f)
                                       Messages.Add(TextOf(f))
                                       ' answered from the message loop, so that a dialog the answer opens is answered too
                                       Dim dialog As Form = f
                                       f.BeginInvoke(New Action(Sub() m_responder(dialog)))
                                   Next
                               End Sub
            t.Start()
            action()
            t.Stop()
        End Using
    End Sub

    ''' <summary>The message of the part's message box, else all texts of the dialog.</summary>
    Public Shared Function TextOf(ByVal f As Form) As String
        Dim box As frmModalMsgBox = TryCast(f, frmModalMsgBox)
        If box IsNot Nothing Then Return box.MessageLabel.Text
        Dim texts As New List(Of String) From {f.Text}
        Dim stack As New Stack(Of Control)(f.Controls.Cast(Of Control))
        While stack.Count > 0
            Dim c As Control = stack.Pop()
            If c.Text <> "" Then texts.Add(c.Text)
            For Each child As Control In c.Controls
                stack.Push(child)
            Next
        End While
        Return String.Join(" ", texts)
    End Function

    Public Shared Sub Accept(ByVal f As Form)
        Dim box As frmModalMsgBox = TryCast(f, frmModalMsgBox)
        If box IsNot Nothing Then
            If box.Yes_Button.Visible Then box.Yes_Button.PerformClick() Else box.OK_Button.PerformClick()
            Return
        End If
        f.DialogResult = DialogResult.OK
        f.Close()
    End Sub
End Class
