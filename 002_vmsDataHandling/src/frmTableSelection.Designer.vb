<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTableSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTableSelection))
        Me.TblSel_SumTblListBox = New System.Windows.Forms.ListBox
        Me.TblSel_SelTblListBox = New System.Windows.Forms.ListBox
        Me.TblSel_NextButton = New System.Windows.Forms.Button
        Me.TblSel_SumLabel = New System.Windows.Forms.Label
        Me.TblSel_SelTblLabel = New System.Windows.Forms.Label
        Me.TblSel_GroupBox = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TblSel_SelButton = New System.Windows.Forms.Button
        Me.TblSel_RemoveButton = New System.Windows.Forms.Button
        Me.TblSel_SelAllButton = New System.Windows.Forms.Button
        Me.TblSel_RmvAllButton = New System.Windows.Forms.Button
        Me.TblSel_DBNameLabel = New System.Windows.Forms.Label
        Me.SelTbl_CancelButton = New System.Windows.Forms.Button
        Me.TblSel_GroupBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TblSel_SumTblListBox
        '
        Me.TblSel_SumTblListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TblSel_SumTblListBox.FormattingEnabled = True
        Me.TblSel_SumTblListBox.ItemHeight = 12
        Me.TblSel_SumTblListBox.Location = New System.Drawing.Point(3, 46)
        Me.TblSel_SumTblListBox.Name = "TblSel_SumTblListBox"
        Me.TableLayoutPanel1.SetRowSpan(Me.TblSel_SumTblListBox, 4)
        Me.TblSel_SumTblListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TblSel_SumTblListBox.Size = New System.Drawing.Size(189, 256)
        Me.TblSel_SumTblListBox.TabIndex = 2
        '
        'TblSel_SelTblListBox
        '
        Me.TblSel_SelTblListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TblSel_SelTblListBox.FormattingEnabled = True
        Me.TblSel_SelTblListBox.ItemHeight = 12
        Me.TblSel_SelTblListBox.Location = New System.Drawing.Point(288, 46)
        Me.TblSel_SelTblListBox.Name = "TblSel_SelTblListBox"
        Me.TableLayoutPanel1.SetRowSpan(Me.TblSel_SelTblListBox, 4)
        Me.TblSel_SelTblListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TblSel_SelTblListBox.Size = New System.Drawing.Size(189, 256)
        Me.TblSel_SelTblListBox.TabIndex = 8
        '
        'TblSel_NextButton
        '
        Me.TblSel_NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblSel_NextButton.Location = New System.Drawing.Point(336, 352)
        Me.TblSel_NextButton.Name = "TblSel_NextButton"
        Me.TblSel_NextButton.Size = New System.Drawing.Size(75, 23)
        Me.TblSel_NextButton.TabIndex = 9
        Me.TblSel_NextButton.Text = "次へ"
        Me.TblSel_NextButton.UseVisualStyleBackColor = True
        '
        'TblSel_SumLabel
        '
        Me.TblSel_SumLabel.AutoSize = True
        Me.TblSel_SumLabel.Location = New System.Drawing.Point(3, 30)
        Me.TblSel_SumLabel.Name = "TblSel_SumLabel"
        Me.TblSel_SumLabel.Size = New System.Drawing.Size(67, 12)
        Me.TblSel_SumLabel.TabIndex = 1
        Me.TblSel_SumLabel.Text = "テーブル一覧"
        '
        'TblSel_SelTblLabel
        '
        Me.TblSel_SelTblLabel.AutoSize = True
        Me.TblSel_SelTblLabel.Location = New System.Drawing.Point(288, 30)
        Me.TblSel_SelTblLabel.Name = "TblSel_SelTblLabel"
        Me.TblSel_SelTblLabel.Size = New System.Drawing.Size(67, 12)
        Me.TblSel_SelTblLabel.TabIndex = 7
        Me.TblSel_SelTblLabel.Text = "選択テーブル"
        '
        'TblSel_GroupBox
        '
        Me.TblSel_GroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TblSel_GroupBox.Controls.Add(Me.TableLayoutPanel1)
        Me.TblSel_GroupBox.Location = New System.Drawing.Point(8, 12)
        Me.TblSel_GroupBox.Name = "TblSel_GroupBox"
        Me.TblSel_GroupBox.Size = New System.Drawing.Size(486, 334)
        Me.TblSel_GroupBox.TabIndex = 0
        Me.TblSel_GroupBox.TabStop = False
        Me.TblSel_GroupBox.Text = "テーブル選択"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_SumTblListBox, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_SelTblListBox, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_SumLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_SelButton, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_RemoveButton, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_SelAllButton, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_RmvAllButton, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_SelTblLabel, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TblSel_DBNameLabel, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 13.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(480, 316)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'TblSel_SelButton
        '
        Me.TblSel_SelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TblSel_SelButton.Location = New System.Drawing.Point(198, 112)
        Me.TblSel_SelButton.Name = "TblSel_SelButton"
        Me.TblSel_SelButton.Size = New System.Drawing.Size(84, 23)
        Me.TblSel_SelButton.TabIndex = 3
        Me.TblSel_SelButton.Text = "追加　>"
        Me.TblSel_SelButton.UseVisualStyleBackColor = True
        '
        'TblSel_RemoveButton
        '
        Me.TblSel_RemoveButton.Location = New System.Drawing.Point(198, 141)
        Me.TblSel_RemoveButton.Name = "TblSel_RemoveButton"
        Me.TblSel_RemoveButton.Size = New System.Drawing.Size(84, 23)
        Me.TblSel_RemoveButton.TabIndex = 4
        Me.TblSel_RemoveButton.Text = "<　削除"
        Me.TblSel_RemoveButton.UseVisualStyleBackColor = True
        '
        'TblSel_SelAllButton
        '
        Me.TblSel_SelAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TblSel_SelAllButton.Location = New System.Drawing.Point(198, 192)
        Me.TblSel_SelAllButton.Name = "TblSel_SelAllButton"
        Me.TblSel_SelAllButton.Size = New System.Drawing.Size(84, 23)
        Me.TblSel_SelAllButton.TabIndex = 5
        Me.TblSel_SelAllButton.Text = "全て選択　>>"
        Me.TblSel_SelAllButton.UseVisualStyleBackColor = True
        '
        'TblSel_RmvAllButton
        '
        Me.TblSel_RmvAllButton.Location = New System.Drawing.Point(198, 221)
        Me.TblSel_RmvAllButton.Name = "TblSel_RmvAllButton"
        Me.TblSel_RmvAllButton.Size = New System.Drawing.Size(84, 23)
        Me.TblSel_RmvAllButton.TabIndex = 6
        Me.TblSel_RmvAllButton.Text = "<<　全て削除"
        Me.TblSel_RmvAllButton.UseVisualStyleBackColor = True
        '
        'TblSel_DBNameLabel
        '
        Me.TblSel_DBNameLabel.AutoSize = True
        Me.TblSel_DBNameLabel.Location = New System.Drawing.Point(3, 0)
        Me.TblSel_DBNameLabel.Name = "TblSel_DBNameLabel"
        Me.TblSel_DBNameLabel.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.TblSel_DBNameLabel.Size = New System.Drawing.Size(104, 17)
        Me.TblSel_DBNameLabel.TabIndex = 9
        Me.TblSel_DBNameLabel.Text = "接続データベース名："
        '
        'SelTbl_CancelButton
        '
        Me.SelTbl_CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelTbl_CancelButton.Location = New System.Drawing.Point(417, 352)
        Me.SelTbl_CancelButton.Name = "SelTbl_CancelButton"
        Me.SelTbl_CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.SelTbl_CancelButton.TabIndex = 10
        Me.SelTbl_CancelButton.Text = "Cancel"
        Me.SelTbl_CancelButton.UseVisualStyleBackColor = True
        '
        'frmTableSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 382)
        Me.Controls.Add(Me.SelTbl_CancelButton)
        Me.Controls.Add(Me.TblSel_GroupBox)
        Me.Controls.Add(Me.TblSel_NextButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(380, 300)
        Me.Name = "frmTableSelection"
        Me.Text = "データハンドリング テーブル選択"
        Me.TopMost = True
        Me.TblSel_GroupBox.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TblSel_SumTblListBox As System.Windows.Forms.ListBox
    Friend WithEvents TblSel_SelTblListBox As System.Windows.Forms.ListBox
    Friend WithEvents TblSel_NextButton As System.Windows.Forms.Button
    Friend WithEvents TblSel_SumLabel As System.Windows.Forms.Label
    Friend WithEvents TblSel_SelTblLabel As System.Windows.Forms.Label
    Friend WithEvents TblSel_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SelTbl_CancelButton As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TblSel_RmvAllButton As System.Windows.Forms.Button
    Friend WithEvents TblSel_RemoveButton As System.Windows.Forms.Button
    Friend WithEvents TblSel_SelButton As System.Windows.Forms.Button
    Friend WithEvents TblSel_SelAllButton As System.Windows.Forms.Button
    Friend WithEvents TblSel_DBNameLabel As System.Windows.Forms.Label
End Class
