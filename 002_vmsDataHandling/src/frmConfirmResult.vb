Public Class frmConfirmResult
    Private _owner As Object '呼び出し元を条件にダイアログの表示を変える場合

    ''' <summary>ＯＫボタンのClickイベント</summary>
    Private Sub doExeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles doExeBtn.Click
        '【結果】
        Me.DialogResult = Windows.Forms.DialogResult.OK

        '【ダイアログを閉じる】
        Me.Close()
    End Sub

    ''' <summary>ＣＡＮＣＥＬボタンのClickイベント</summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        '【結果】
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Public Sub New(ByVal owner)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        '【呼び出し元】
        _owner = owner

        '【アイコン設定】
        'Pictureboxにアイコン描画
        'Bitmap（ビットマップ）を作成
        Dim bmp As New Bitmap(PictureBox.Width, PictureBox.Height)
        '何を描くのか取得
        Dim g1 As Graphics = Graphics.FromImage(bmp)
        g1.DrawIcon(SystemIcons.Warning, 0, 0)
        '後始末
        g1.Dispose()
        'PictureBox.Imageプロパティに表示するBitmapを設定
        Me.PictureBox.Image = bmp

    End Sub

    ''' <summary>
    ''' Shows the names joined by commas, for example {"A", "B"} gives "A, B". OK gets focus so
    ''' Enter confirms the overwrite.
    ''' </summary>
    Public Overloads Function ShowDialog(entryName As String()) As DialogResult

        MsgLabel2.Text = String.Join(", ", entryName)

        doExeBtn.Select()
        ' Only the one-argument constructor sets _owner and draws the warning icon. _owner is
        ' passed on as the owner window; without a window the dialog has no owner.
        Return ShowDialog(TryCast(_owner, IWin32Window))
    End Function
End Class
