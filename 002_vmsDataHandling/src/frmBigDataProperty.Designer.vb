<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBigDataProperty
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBigDataProperty))
        Me.CancelDlgButton = New System.Windows.Forms.Button()
        Me.OKDlgButton = New System.Windows.Forms.Button()
        Me.NPalLabel = New System.Windows.Forms.Label()
        Me.NPalNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ComGroupBox = New System.Windows.Forms.GroupBox()
        Me.BigDataOutputFolder = New BDMCommon.BigDataOutputFolder()
        Me.CautionLabel = New System.Windows.Forms.Label()
        CType(Me.NPalNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelDlgButton
        '
        Me.CancelDlgButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelDlgButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelDlgButton.Location = New System.Drawing.Point(362, 134)
        Me.CancelDlgButton.Name = "CancelDlgButton"
        Me.CancelDlgButton.Size = New System.Drawing.Size(90, 23)
        Me.CancelDlgButton.TabIndex = 11
        Me.CancelDlgButton.Text = "Cancel"
        Me.CancelDlgButton.UseVisualStyleBackColor = True
        '
        'OKDlgButton
        '
        Me.OKDlgButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKDlgButton.Location = New System.Drawing.Point(266, 134)
        Me.OKDlgButton.Name = "OKDlgButton"
        Me.OKDlgButton.Size = New System.Drawing.Size(90, 23)
        Me.OKDlgButton.TabIndex = 10
        Me.OKDlgButton.Text = "OK"
        Me.OKDlgButton.UseVisualStyleBackColor = True
        '
        'NPalLabel
        '
        Me.NPalLabel.AutoSize = True
        Me.NPalLabel.Location = New System.Drawing.Point(13, 20)
        Me.NPalLabel.Name = "NPalLabel"
        Me.NPalLabel.Size = New System.Drawing.Size(65, 12)
        Me.NPalLabel.TabIndex = 2
        Me.NPalLabel.Text = "並列実行数"
        '
        'NPalNumericUpDown
        '
        Me.NPalNumericUpDown.Location = New System.Drawing.Point(84, 18)
        Me.NPalNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NPalNumericUpDown.Name = "NPalNumericUpDown"
        Me.NPalNumericUpDown.Size = New System.Drawing.Size(68, 19)
        Me.NPalNumericUpDown.TabIndex = 3
        Me.NPalNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ComGroupBox
        '
        Me.ComGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComGroupBox.Controls.Add(Me.NPalNumericUpDown)
        Me.ComGroupBox.Controls.Add(Me.NPalLabel)
        Me.ComGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.ComGroupBox.Name = "ComGroupBox"
        Me.ComGroupBox.Size = New System.Drawing.Size(441, 47)
        Me.ComGroupBox.TabIndex = 1
        Me.ComGroupBox.TabStop = False
        Me.ComGroupBox.Text = "共通"
        '
        'BigDataOutputFolder
        '
        Me.BigDataOutputFolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BigDataOutputFolder.isAuto = False
        Me.BigDataOutputFolder.Location = New System.Drawing.Point(12, 65)
        Me.BigDataOutputFolder.MinimumSize = New System.Drawing.Size(300, 45)
        Me.BigDataOutputFolder.Name = "BigDataOutputFolder"
        Me.BigDataOutputFolder.outputFolder = ""
        Me.BigDataOutputFolder.Size = New System.Drawing.Size(441, 51)
        Me.BigDataOutputFolder.TabIndex = 12
        '
        'CautionLabel
        '
        Me.CautionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CautionLabel.AutoSize = True
        Me.CautionLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CautionLabel.Location = New System.Drawing.Point(26, 119)
        Me.CautionLabel.Name = "CautionLabel"
        Me.CautionLabel.Size = New System.Drawing.Size(291, 12)
        Me.CautionLabel.TabIndex = 13
        Me.CautionLabel.Text = "注) 既に一度出力があるため、出力フォルダは変更できません"
        '
        'frmBigDataProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelDlgButton
        Me.ClientSize = New System.Drawing.Size(464, 162)
        Me.Controls.Add(Me.CancelDlgButton)
        Me.Controls.Add(Me.OKDlgButton)
        Me.Controls.Add(Me.CautionLabel)
        Me.Controls.Add(Me.BigDataOutputFolder)
        Me.Controls.Add(Me.ComGroupBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1000, 200)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 200)
        Me.Name = "frmBigDataProperty"
        Me.Text = "Big Data 共通プロパティ"
        CType(Me.NPalNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComGroupBox.ResumeLayout(False)
        Me.ComGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CancelDlgButton As System.Windows.Forms.Button
    Friend WithEvents OKDlgButton As System.Windows.Forms.Button
    Friend WithEvents NPalLabel As System.Windows.Forms.Label
    Friend WithEvents NPalNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel8 As System.Windows.Forms.TableLayoutPanel
    Protected WithEvents Button4 As System.Windows.Forms.Button
    Protected WithEvents TextBox_outputFolder As System.Windows.Forms.TextBox
    Friend WithEvents ComGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents BigDataOutputFolder As BDMCommon.BigDataOutputFolder
    Friend WithEvents CautionLabel As System.Windows.Forms.Label
End Class
