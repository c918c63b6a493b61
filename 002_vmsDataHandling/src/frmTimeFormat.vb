' Lets the user pick or type a date-time format string. The constructor fills the combo box with
' one of two format lists, chosen by ActiveDataInfo.Type, and the OK handler stores the combo box
' text in formatStr for the caller to read once the dialog closes.
Imports BDMCommon

Public Class frmTimeFormat
    Public formatStr As String


    ''' <summary>
    ''' Uses %-letter codes, which RformatText explains in the label.
    ''' </summary>
    Private Ritems() As String = {"%Y%m%d", "%Y/%m/%d", "%Y年%m月%d日", "%Y-%m-%d", "%Y.%m.%d", "%m%d", _
                                  "%Y%m%d %H:%M:%S", "%Y/%m/%d %H:%M:%S", "%Y年%m月%d日 %H:%M:%S", "%Y-%m-%d %H:%M:%S", "%Y.%m.%d %H:%M:%S", "%m%d %H:%M:%S"}
    Private RformatText As String = "Y:年、m:月、d:日、時間:H、分:M、秒:S"

    ''' <summary>
    ''' Uses .NET custom format patterns. The first entry is a choice offered alongside the
    ''' patterns.
    ''' </summary>
    Private items() As String = {"自動検出", "yyyyMMdd", "yyyy/MM/dd", "yyyy年MM月dd日", "yyyy-MM-dd", "yyyy.MM.dd", "MMdd", _
                                  "yyyyMMdd HH:mm:ss", "yyyy/MM/dd HH:mm:ss", "yyyy年MM月dd日 HH:mm:ss", "yyyy-MM-dd HH:mm:ss", "yyyy.MM.dd HH:mm:ss", "MMdd HH:mm:ss"}
    Private formatText As String = "y:年、M:月、d:日、時間:H、分:m、秒:s"


    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Reads Text rather than SelectedItem, so a hand-typed format is returned as well.
        Me.formatStr = TimeFormatComboBox.Text
        Me.Close()
    End Sub

    Public Sub New()
        MyBase.New()

        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        TimeFormatComboBox.Items.Clear()
        If ActiveDataInfo.Type = DataType.IsRData Then
            TimeFormatComboBox.Items.AddRange(Ritems)
            FormatLabel.Text = RformatText
            Me.Icon = My.Resources.VRP
        Else
            TimeFormatComboBox.Items.AddRange(items)
            FormatLabel.Text = formatText

            ' Borrows frmDataHandling's icon resource rather than this form's own.
            Dim res As New System.ComponentModel.ComponentResourceManager(GetType(frmDataHandling))
            Me.Icon = CType(res.GetObject("$this.Icon"), System.Drawing.Icon)
        End If

    End Sub
End Class
