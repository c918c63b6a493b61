<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfirmResult
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfirmResult))
        Me.doExeBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.MsgLabel1 = New System.Windows.Forms.Label()
        Me.MsgLabel2 = New System.Windows.Forms.Label()
        Me.MsgLabel3 = New System.Windows.Forms.Label()
        Me.MgsLabel4 = New System.Windows.Forms.Label()
        Me.MsgLabel5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'doExeBtn
        '
        Me.doExeBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.doExeBtn.Location = New System.Drawing.Point(256, 142)
        Me.doExeBtn.Name = "doExeBtn"
        Me.doExeBtn.Size = New System.Drawing.Size(75, 23)
        Me.doExeBtn.TabIndex = 6
        Me.doExeBtn.Text = "OK"
        Me.doExeBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(337, 142)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 7
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'PictureBox
        '
        Me.PictureBox.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox.Location = New System.Drawing.Point(12, 42)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox.TabIndex = 3
        Me.PictureBox.TabStop = False
        '
        'MsgLabel1
        '
        Me.MsgLabel1.AutoSize = True
        Me.MsgLabel1.Location = New System.Drawing.Point(62, 22)
        Me.MsgLabel1.Name = "MsgLabel1"
        Me.MsgLabel1.Size = New System.Drawing.Size(97, 12)
        Me.MsgLabel1.TabIndex = 0
        Me.MsgLabel1.Text = "指定された結果名 "
        '
        'MsgLabel2
        '
        Me.MsgLabel2.AutoSize = True
        Me.MsgLabel2.Location = New System.Drawing.Point(74, 42)
        Me.MsgLabel2.Name = "MsgLabel2"
        Me.MsgLabel2.Size = New System.Drawing.Size(23, 12)
        Me.MsgLabel2.TabIndex = 1
        Me.MsgLabel2.Text = "***"
        '
        'MsgLabel3
        '
        Me.MsgLabel3.AutoSize = True
        Me.MsgLabel3.Location = New System.Drawing.Point(62, 62)
        Me.MsgLabel3.Name = "MsgLabel3"
        Me.MsgLabel3.Size = New System.Drawing.Size(218, 12)
        Me.MsgLabel3.TabIndex = 2
        Me.MsgLabel3.Text = "は既に存在します。結果の上書きをしますか。"
        '
        'MgsLabel4
        '
        Me.MgsLabel4.AutoSize = True
        Me.MgsLabel4.Location = New System.Drawing.Point(62, 99)
        Me.MgsLabel4.Name = "MgsLabel4"
        Me.MgsLabel4.Size = New System.Drawing.Size(335, 12)
        Me.MgsLabel4.TabIndex = 3
        Me.MgsLabel4.Text = "※ 上書きをしたくない場合は Cancel ボタンを押して実行画面に戻り、"
        '
        'MsgLabel5
        '
        Me.MsgLabel5.AutoSize = True
        Me.MsgLabel5.Location = New System.Drawing.Point(78, 113)
        Me.MsgLabel5.Name = "MsgLabel5"
        Me.MsgLabel5.Size = New System.Drawing.Size(219, 12)
        Me.MsgLabel5.TabIndex = 5
        Me.MsgLabel5.Text = "結果名を重複しない名前に編集してください。"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(62, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(284, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "（ただし、既存の結果から作成された結果は削除されます。）"
        '
        'frmConfirmResult
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 177)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MsgLabel5)
        Me.Controls.Add(Me.MgsLabel4)
        Me.Controls.Add(Me.MsgLabel3)
        Me.Controls.Add(Me.MsgLabel2)
        Me.Controls.Add(Me.MsgLabel1)
        Me.Controls.Add(Me.PictureBox)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.doExeBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfirmResult"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "データハンドリング"
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents doExeBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents MsgLabel1 As System.Windows.Forms.Label
    Friend WithEvents MsgLabel2 As System.Windows.Forms.Label
    Friend WithEvents MsgLabel3 As System.Windows.Forms.Label
    Friend WithEvents MgsLabel4 As System.Windows.Forms.Label
    Friend WithEvents MsgLabel5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
