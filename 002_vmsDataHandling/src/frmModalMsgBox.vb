''' <summary>
''' Shows a modal message dialog whose icon and buttons follow the MsgBoxStyle given to
''' ShowMsgDialog, with an optional checkbox read back through NoAgain. ShowMsgDialog draws a system
''' icon onto a bitmap sized to the picture box and shows the form modally. It then releases that
''' image once the dialog closes. Each button handler sets DialogResult and closes the form, and
''' that result becomes ShowMsgDialog's return value.
''' </summary>
Public Class frmModalMsgBox
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private canvas As Bitmap
    Private g As Graphics

    ''' <summary>
    ''' Mirrors the checkbox, so callers can read it after ShowMsgDialog returns, even when the
    ''' checkbox was hidden.
    ''' </summary>
    Public Property NoAgain() As Boolean
        Get
            Return CheckBox.Checked
        End Get
        Set(ByVal value As Boolean)
            CheckBox.Checked = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Yes_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Yes_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Yes

        Me.Close()

    End Sub

    Private Sub No_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NO_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.No

        Me.Close()
    End Sub

    Public Function ShowMsgDialog(text As String, type As MsgBoxStyle, Optional check As Boolean = False) As DialogResult '表示するテキストとタイプからダイアログを返す関数
        MessageLabel.Text = text
        CheckBox.Visible = check
        With Me
            canvas = New Bitmap(PictureBox.Width, PictureBox.Height)
            g = Graphics.FromImage(canvas)

            ' Only Information, Exclamation and Question are handled; any other style leaves the
            ' picture box without an image and the button visibility unchanged from before.
            Select Case type
                Case MsgBoxStyle.Information
                    g.DrawIcon(SystemIcons.Information, 0, 0)
                    PictureBox.Image = canvas
                    OK_Button.Visible = True
                    Yes_Button.Visible = False
                    NO_Button.Visible = False
                Case MsgBoxStyle.Exclamation
                    g.DrawIcon(SystemIcons.Exclamation, 0, 0)
                    PictureBox.Image = canvas
                    OK_Button.Visible = True
                    Yes_Button.Visible = False
                    NO_Button.Visible = False
                Case MsgBoxStyle.Question
                    g.DrawIcon(SystemIcons.Question, 0, 0)
                    PictureBox.Image = canvas
                    OK_Button.Visible = False
                    Yes_Button.Visible = True
                    NO_Button.Visible = True
            End Select
            g.Dispose()

            .TopMost = True
            ' Without an Owner the dialog centers on the screen; otherwise it centers on and is
            ' shown over that owner.
            If .Owner Is Nothing Then
                .StartPosition = FormStartPosition.CenterScreen
                ShowMsgDialog = .ShowDialog()
            Else
                .StartPosition = FormStartPosition.CenterParent
                ShowMsgDialog = .ShowDialog(.Owner)
            End If
            ' The drawn icon is released after the dialog closes, so the next call draws onto a
            ' new bitmap.
            If PictureBox.Image IsNot Nothing Then
                PictureBox.Image.Dispose()
            End If
            PictureBox.Image = Nothing
            canvas.Dispose()
            canvas = Nothing
        End With
    End Function

End Class
