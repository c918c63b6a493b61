' Dialog for the parallel-run count and the output-folder settings. loadObject reads them from
' m_vmsObj into the controls and into fields, the Load handler pushes the fields back into the
' controls, and OK validates and copies the control values into the fields before closing with
' DialogResult OK. Cancel closes without copying, so the fields keep their earlier values.
Imports BDMCommon

Public Class frmBigDataProperty
    Private m_isAuto As Boolean
    Private m_outputFolder As String

    ''' <summary>
    ''' vmsObj 初期表示用
    ''' </summary>
    Public Sub loadObject()

        ' When setNParallel returns False, the count falls back to 1 and the control is set to
        ' match.
        If BDMCommon.BDMCommon.setNParallel(m_vmsObj, NPalNumericUpDown, 0) Then
            NParallel = Convert.ToInt32(NPalNumericUpDown.Value)
        Else
            NParallel = 1
            NPalNumericUpDown.Value = NParallel
        End If

        BigDataOutputFolder.loadObject(m_vmsObj)
        BigDataOutputFolder.readIfo()
        m_isAuto = BigDataOutputFolder.isAuto
        ' The folder is only remembered in manual mode; in auto mode m_outputFolder keeps its
        ' earlier value.
        If Not m_isAuto Then
            m_outputFolder = BigDataOutputFolder.outputFolder
        End If
    End Sub

    Public Property IsAuto As Boolean
        Set(value As Boolean)
            BigDataOutputFolder.isAuto = value
            m_isAuto = value
        End Set
        Get
            ' Getters read the control rather than the field, so they reflect edits not yet
            ' confirmed with OK.
            Return BigDataOutputFolder.isAuto
        End Get
    End Property

    Public Property OutputFolder As String
        Set(value As String)
            BigDataOutputFolder.outputFolder = value
            m_outputFolder = value
        End Set
        Get
            Return BigDataOutputFolder.outputFolder
        End Get
    End Property

    Public WriteOnly Property EnableOutputFolder As Boolean
        Set(value As Boolean)
            BigDataOutputFolder.enabled = value
            If value Then
                CautionLabel.Text = ""
            Else
                CautionLabel.Text = "注) 既に一度出力があるため、出力フォルダは変更できません"
            End If
        End Set
    End Property


    Private Sub frmBigDataProperty_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NPalNumericUpDown.Value = NParallel
        BigDataOutputFolder.isAuto = m_isAuto
        If Not m_isAuto Then
            BigDataOutputFolder.outputFolder = m_outputFolder
        End If
    End Sub

    Private Sub CancelDlgButton_Click(sender As Object, e As EventArgs) Handles CancelDlgButton.Click
        Me.Close()
    End Sub
    Private Sub OKDlgButton_Click(sender As Object, e As EventArgs) Handles OKDlgButton.Click

        ' An emptied up-down box still holds its last Value, which is written back into the text
        ' before the dialog stays open.
        If NPalNumericUpDown.Text = "" Then
            modCommon.MsgBoxExclaModal("1 以上の並列実行数を設定してください。")
            NPalNumericUpDown.Text = NPalNumericUpDown.Value.ToString()
            Exit Sub
        End If

        If Not BigDataOutputFolder.checkOutputFolder() Then
            Exit Sub
        End If
        NParallel = Convert.ToInt32(NPalNumericUpDown.Value)
        m_isAuto = BigDataOutputFolder.isAuto
        m_outputFolder = BigDataOutputFolder.outputFolder

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

End Class
