' Stand-in for the maker's BDMCommon library: BigDataOutputFolder, the output-folder part of the
' big-data property dialog (automatic folder, or a folder the user gives with a browse button).
Imports System.IO
Imports System.Windows.Forms

Namespace BDMCommon

    Public Class BigDataOutputFolder
        Inherits UserControl

        Private m_vmsObj As Object
        Private WithEvents AutoRadio As New RadioButton With {.Text = "自動", .AutoSize = True}
        Private WithEvents UserRadio As New RadioButton With {.Text = "ユーザ指定", .AutoSize = True}
        Private FolderText As New TextBox
        Private WithEvents BrowseButton As New Button With {.Text = "参照...", .AutoSize = True}

        Public Sub New()
            Dim box As New GroupBox With {.Text = "出力フォルダ", .Dock = DockStyle.Fill}
            Dim panel As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 4, .RowCount = 1}
            panel.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            panel.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            panel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            panel.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            FolderText.Dock = DockStyle.Fill
            panel.Controls.AddRange(New Control() {AutoRadio, UserRadio, FolderText, BrowseButton})
            box.Controls.Add(panel)
            Controls.Add(box)
            isAuto = True
        End Sub

        ''' <summary>True: the folder is made beside the icon's info file; False: the user's folder.</summary>
        Public Property isAuto As Boolean
            Get
                Return AutoRadio.Checked
            End Get
            Set(value As Boolean)
                AutoRadio.Checked = value
                UserRadio.Checked = Not value
            End Set
        End Property

        ''' <summary>
        ''' The user's folder; in automatic mode the folder named after the icon's info file
        ''' (vdmNode12.name.ifo gives vdmNode12.name_output beside it), or "" before loadObject.
        ''' </summary>
        Public Property outputFolder As String
            Get
                If Not isAuto Then Return FolderText.Text.Trim()
                If m_vmsObj Is Nothing Then Return ""
                Dim infoFile As String = CStr(m_vmsObj.getMyInfoFile())
                Return Path.Combine(Path.GetDirectoryName(infoFile), Path.GetFileNameWithoutExtension(infoFile) & "_output")
            End Get
            Set(value As String)
                FolderText.Text = value
            End Set
        End Property

        Public Sub loadObject(ByVal vmsObj As Object)
            m_vmsObj = vmsObj
        End Sub

        ''' <summary>
        ''' Reads back the info file's 出力フォルダ指定方法 (自動 or ユーザ指定) and 出力フォルダ.
        ''' Without them the choice is automatic.
        ''' </summary>
        Public Sub readIfo()
            Dim how As String = ""
            Dim folder As String = ""
            If m_vmsObj.readInfoMsg("出力フォルダ指定方法", how) AndAlso how = "ユーザ指定" Then
                m_vmsObj.readInfoMsg("出力フォルダ", folder)
                isAuto = False
                outputFolder = folder
            Else
                isAuto = True
            End If
        End Sub

        ''' <summary>
        ''' A user folder must be given, be a full path and exist or be creatable. Says why not in a
        ''' message box.
        ''' </summary>
        Public Function checkOutputFolder() As Boolean
            If isAuto Then Return True
            Dim folder As String = outputFolder
            Dim why As String = Nothing
            If folder = "" Then
                why = "出力フォルダを指定してください。"
            ElseIf Not Path.IsPathRooted(folder) Then
                why = "出力フォルダは絶対パスで指定してください。"
            Else
                Try
                    Directory.CreateDirectory(folder)
                Catch ex As Exception
                    why = "出力フォルダを使用できません。" & vbCrLf & ex.Message
                End Try
            End If
            If why Is Nothing Then Return True
            MessageBox.Show(FindForm(), why, "出力フォルダ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Function

        Private Sub Choice_CheckedChanged(sender As Object, e As EventArgs) Handles AutoRadio.CheckedChanged, UserRadio.CheckedChanged
            FolderText.Enabled = UserRadio.Checked
            BrowseButton.Enabled = UserRadio.Checked
        End Sub

        Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
            Using dlg As New FolderBrowserDialog With {.SelectedPath = FolderText.Text}
                If dlg.ShowDialog(FindForm()) = DialogResult.OK Then FolderText.Text = dlg.SelectedPath
            End Using
        End Sub
    End Class

End Namespace
