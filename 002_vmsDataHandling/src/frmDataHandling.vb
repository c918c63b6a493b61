' Runs a data-handling form that keeps a tree of target tables and five tab-handler objects, and
' joins each handler to the controls of its own tab. setInitialize builds the tree and the
' handlers, gives every handler the same output controls, confirmation form and callbacks into
' this form, and then marks the current tab as active. The event handlers pass button clicks to
' the right handler and keep dependent controls enabled or disabled to match the checkbox or radio
' that governs them. Choosing the tables again replaces DBTblList and DBName, then resets and
' reloads the form's parameters.
Option Strict Off
Option Explicit On

Imports VRPCore
Imports RServCommon
Imports System.Text
Imports Encryption

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDataHandling
    Inherits System.Windows.Forms.Form

    '********* データハンドリング用メインフォームクラス *********
    '機能：クラス最上位
    '引数：無し
    '戻値：無し

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses in this class can bind to their events; the
    ''' tab-specific ones among them are also handed to the handler objects in setInitialize.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox3 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckedListBox4 As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckedListBox5 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The Date_ controls are given to m_datetimeProc in setInitialize, and their Enabled states
    ''' are kept in step by the CheckedChanged handlers further down.
    ''' </summary>
    Friend WithEvents Date_TgtDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Date_PeriodCalcDirComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents Date_PeriodTgtDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Date_OffsetColComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Date_OffsetValueRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Date_OffsetColRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Date_SepItemLabel As System.Windows.Forms.Label
    Friend WithEvents Date_TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ColSel_GridColumnSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColSel_GridColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColSel_GridColumnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ColAdd_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents ColAdd_ColNameLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ColAdd_ResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColAdd_ResultLabel As System.Windows.Forms.Label
    Friend WithEvents ColAdd_DataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ColAdd_GridColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColAdd_GridForm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' These three controls are enabled only while Agg_WeightComboBox has an index above 0, and
    ''' setInitialize passes both radios to m_aggregate.
    ''' </summary>
    Friend WithEvents Agg_WeightCalcLabel As System.Windows.Forms.Label
    Friend WithEvents Agg_WeightRecordRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Agg_WeightStatisticRadio As System.Windows.Forms.RadioButton

#Region "変数"

    'クラス自身の名称格納

    '親フォームから指定される基本項目
    Private m_myCaption As String    'キャプション
    Private m_myIcon As String       'アイコンファイル名
    Private m_myIconKey As Short     '親フォーム上で一意のキー
    Private m_success As Boolean '呼び出し側に返す成功フラグ
    Private m_cancelPushed As Boolean
    Private m_DBCancelPushed As Boolean
    Private m_initStart As Boolean


    'グラフ描画ツールのプロセス・ハンドラー情報格納（GraphView2用）
    ' いずれも返却需要に備え一応残しておく
    Private gv2 As System.Diagnostics.Process
    Private gv2FrameId As String
    Private gv2Sync As Boolean '同期モード
    Private gv2PrefFile As String

    '選択後のXML通信用（タブ間通信有のため）
    Private xmlFile As String '最終出力ファイル名
    Private selXmlFile As String

    '<<ツリー>>
    Private m_dataTree As clsDataTree           '制約条件指定のtree

    '各タブの処理クラスへの参照定数の格納
    Private m_activeTab As clsBase  'タブコントロールに現在選択されているTabPageへの参照
    ''' <summary>
    ''' setInitialize also places each of these five objects in m_tabs, so one instance is reached
    ''' by name from the button handlers and through the array for the setup they share.
    ''' </summary>
    Private m_rowSelection As clsRowSelection
    Private m_colSelection As clsColSelection
    Private m_colAddition As clsColAddition
    Private m_aggregate As clsAggregate
    Private m_datetimeProc As clsDateTimeProc
    ''' <summary>
    ''' Filled in the order row selection, column selection, column addition, aggregate, date/time,
    ''' and nothing else in this class changes it after that.
    ''' </summary>
    Private m_tabs() As clsBase

    '丸数字のテーブルと半角数字をマッピングする　クラス
    Private m_revWord As BDMCommon.clsRevWord

    '20100826 R用にマッピングするクラス
    Private m_RRsvWord As clsRRsvWord

    '<<入出力情報>>
    Private name2InputDataInfo As System.Collections.Specialized.OrderedDictionary
    Private name2OutputDataInfo As System.Collections.Specialized.OrderedDictionary
    Private result2SnG As System.Collections.Specialized.OrderedDictionary
    Private dataInfo2DeleteScript As System.Collections.Specialized.OrderedDictionary
    Private deleteBDDir As System.Collections.ArrayList

    ' .ifoファイル
    Private ifoFile As String
    Private ifoDataFile As String
    Private ifoSptFile As String
    Private ifoGUIFile As String
    Private ifoActFile As String
    Private ifoGv2File As String

    '20101108 追加
    Private remakeIfo As Boolean

    '20091130

    'IFO - メイン
    Private ifoMainHeader As String       'ヘッダー

    'DBGUI
    Private m_dbScript As clsDBScript

    '********** 時分秒ビッグデータ 関連 ****//

    Private DBName As String    ':DB名称
    ''' <summary>
    ''' Each entry is a dotted name; BackSelTblButton_Click reads entry 0, so a selection with no
    ''' tables cannot give a database name there.
    ''' </summary>
    Private DBTblList() As String    ':ファイル名
    Private DBScriptFile As String    ':DBScriptファイル
    Private DBTxtFile As String    ':ResultTxtファイル

    Private m_ODBC As clsODBC

    '20100706
    Private makeVdtForDB As Boolean        'DB出力にてvdtを出力するかを格納

    'ビッグデータR_Exe作成用変数
    Private RScriptFile As String    ':Rファイル
    Private RTxtFile As String    'RResultTxtファイル
    Private ifoMainHeaderForR As String

    '20100628

    'ビッグデータR_Exe作成用変数
    Private CurrREnvID As Long
    Private CurrRID As Integer

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Its three-argument ShowDialog receives the current table list, and its TableList property
    ''' supplies the new list once the dialog returns OK.
    ''' </summary>
    Private frmTableSelection As frmTableSelection   ' [2010/05/25] added.

    ''' <summary>
    ''' setInitialize copies this reference into every tab, so it has to be assigned before
    ''' setInitialize runs, or the tabs keep Nothing even if it is set later.
    ''' </summary>
    Private frmConfirmResult As frmConfirmResult     '[2009/12/21] added. "selected table return Yes" message.

    Public CallSetIO As callSetIO

#End Region

    ''' <summary>
    ''' Disposes the designer's component container only on explicit disposal, and the Finally block
    ''' runs the base Form cleanup even when that call throws.
    ''' </summary>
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

#Region "初期化"
    ''' <summary>
    ''' Creates the data tree and the five tab objects and joins them to the form's controls. The
    ''' tabs get their controls before their own setInitialize, which already touches them.
    ''' </summary>
    Private Sub setInitialize()
        ' The tree gets its TreeView and context menu before its own setInitialize, and the
        ' message callback lets it report through this form.
        m_dataTree = New clsDataTree
        m_dataTree.treeView = TargetTableTreeView
        m_dataTree.contextMenu = TargetContextMenu
        m_dataTree.m_vmsObj = m_vmsObj
        m_dataTree.setInitialize(AddressOf printMsgToVMS)

        m_revWord = New BDMCommon.clsRevWord
        m_RRsvWord = New clsRRsvWord

        ' rowSelGrid and RowSel_UltraGrid both receive the same grid, so both have to be updated
        ' together if the control is ever replaced.
        m_rowSelection = New clsRowSelection
        m_rowSelection.rowSelGrid = RowSel_UltraGrid
        m_rowSelection.RowSel_UltraGrid = RowSel_UltraGrid
        m_rowSelection.dataSource = RowSel_ultDataSource
        m_rowSelection.strMaxText = RowSel_StrMaxTextBox

        ' As with the row tab, the two grid properties here point to one DataGridView, and the
        ' column-addition and aggregate tabs below pair their properties the same way.
        m_colSelection = New clsColSelection
        m_colSelection.colSelGrid = ColSel_DataGridView
        m_colSelection.ColSel_DataGrid = ColSel_DataGridView
        m_colSelection.resultNameText = ColSel_ResultTextBox

        m_colAddition = New clsColAddition
        m_colAddition.colAddGrid = ColAdd_DataGridView
        m_colAddition.ColAdd_DataGrid = ColAdd_DataGridView
        m_colAddition.colNameList = ColAdd_ListBox
        m_colAddition.ColAdd_ListBox = ColAdd_ListBox
        m_colAddition.resultNameText = ColAdd_ResultTextBox

        m_aggregate = New clsAggregate
        m_aggregate.aggGrid = Agg_DataGridView
        m_aggregate.Agg_DataGrid = Agg_DataGridView
        m_aggregate.keyListBox = Agg_KeyCheckedListBox
        m_aggregate.Agg_KeyListBox = Agg_KeyCheckedListBox
        m_aggregate.weightComboBox = Agg_WeightComboBox
        m_aggregate.countCheckBox = Agg_CountByKeyCheckBox
        m_aggregate.Agg_CountCheckBox = Agg_CountByKeyCheckBox
        m_aggregate.resultNameText = Agg_ResultTextBox
        m_aggregate.weightRecordRadio = Agg_WeightRecordRadio
        m_aggregate.weightStRadio = Agg_WeightStatisticRadio

        ' Each handler property receives the same-named Date_ control; the Enabled rules for these
        ' controls are kept by this form's event handlers.
        m_datetimeProc = New clsDateTimeProc
        With m_datetimeProc
            .TgtColRadioButton = Date_TgtColRadioButton
            .TgtColCombobox = Date_TgtColComboBox
            .Date_TgtColFmtButton = Date_TgtColFmtButton
            .TgtColLabel = Date_TgtColLabel
            .TgtDateRadioButton = Date_TgtDateRadioButton
            .TgtDateTimePicker = Date_TgtDateTimePicker
            .OrgDataOutputCheckBox = Date_OrgDataOutputCheckBox
            .SepItemCheckBox = Date_SepItemCheckBox
            .SepItemCheckedListBox = Date_SepItemCheckedListBox
            .SepItemDowComboBox = Date_SepItemDowComboBox
            .PeriodCalcCheckBox = Date_PeriodCalcCheckBox
            .PeriodTgtColRadioButton = Date_PeriodTgtColRadioButton
            .PeriodTgtColComboBox = Date_PeriodTgtColComboBox
            .Date_PeriodTgtColFmtButton = Date_PeriodTgtColFmtButton
            .PeriodTgtColLabel = Date_PeriodTgtColLabel
            .PeriodTgtDateRadioButton = Date_PeriodTgtDateRadioButton
            .PeriodTgtDateTimePicker = Date_PeriodTgtDateTimePicker
            .PeriodCalcDirComboBox = Date_PeriodCalcDirComboBox
            .PeriodCalcUnitCheckedListBox = Date_PeriodCalcUnitCheckedListBox
            .OffsetCheckBox = Date_OffsetCheckBox
            .OffsetColRadioButton = Date_OffsetColRadioButton
            .OffsetColComboBox = Date_OffsetColComboBox
            .OffsetValueRadioButton = Date_OffsetValueRadioButton
            .OffsetValueTextBox = Date_OffsetValueTextBox
            .OffsetUnitCheckedListBox = Date_OffsetUnitCheckedListBox
            .resultNameText = Date_ResultTextBox
        End With

        ' m_revWord and m_RRsvWord were created above, so the AddressOf delegates built in this
        ' loop bind to existing instances.
        m_tabs = New clsBase() {m_rowSelection, m_colSelection, m_colAddition, m_aggregate, m_datetimeProc}
        For Each tab As clsBase In m_tabs
            ' Every tab shares one VAP-format checkbox and one database-type combo, so a change
            ' made on one tab is what all the others read.
            tab.OutputVdtCheck = OutputVdtCheckBox
            tab.DBTypeCombo = MakeDBComboBox
            tab.frmConfirmResult = Me.frmConfirmResult
            ' isForR selects the setInitialize overload: the R form also receives m_RUtils and the
            ' R reserved-word check, while the other form receives only the common reserved-word
            ' check.
            If isForR Then
                tab.setInitialize(m_dbScript, m_RUtils, AddressOf printMsgToVMS, AddressOf getAllDataNames, AddressOf doExe, _
                                  AddressOf m_revWord.IsRevWord, AddressOf m_RRsvWord.IsRRsvWord)
            Else
                tab.setInitialize(m_dbScript, AddressOf printMsgToVMS, AddressOf getAllDataNames, AddressOf doExe, _
                                  AddressOf m_revWord.IsRevWord)
            End If
        Next
        ' Runs once every tab exists, because SelectedIndexChanged fires only on a change and
        ' would not report the page already selected at start-up.
        ChangeActiveTab(TabControl.SelectedIndex)
    End Sub
#End Region

#Region "イベント"
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        ' Every tab switch goes through ChangeActiveTab with the new index, the same path
        ' setInitialize takes for the first page.
        ChangeActiveTab(TabControl.SelectedIndex)
    End Sub

    Private Sub RowSel_AddResultButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowSel_AddResultButton.Click
        ' The form does no work of its own here; building the result is left to m_rowSelection.
        m_rowSelection.RowSel_AddResult()
    End Sub

    Private Sub RowSel_AddCondButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowSel_AddCondButton.Click
        m_rowSelection.RowSel_AddCond()
    End Sub

    ''' <summary>
    ''' The output folder can be changed only while no big-data result exists.
    ''' </summary>
    Private Sub BigDataPropButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BigDataPropButton.Click
        ' Set again each time the dialog opens, so it reflects whether big-data output exists at
        ' that moment.
        BigDataProperty.EnableOutputFolder = Not existBDOutput()
        BigDataProperty.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Re-selecting the tables erases the current results (frmTableSelection asks first).
    ''' </summary>
    Private Sub BackSelTblButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackSelTblButton.Click
        ' Cancel or any other result leaves DBTblList, DBName and the current results unchanged.
        If Me.frmTableSelection.ShowDialog(Me, m_dbScript, DBTblList) <> Windows.Forms.DialogResult.OK Then Exit Sub
        DBTblList = CType(Me.frmTableSelection.TableList, String())
        ' Split breaks at every dot and element 0 is kept; for example "sales.orders" gives DBName
        ' "sales".
        DBName = Split(DBTblList(0), ".")(0)
        ' resetParam runs before setInfoFromInputFile, both with True, and by then DBTblList and
        ' DBName already hold the new selection.
        resetParam(True)
        setInfoFromInputFile(True)
    End Sub

    ''' <summary>
    ''' "なし" (index 2) makes no database output, so the VAP-format box is then disabled.
    ''' </summary>
    Private Sub MakeDBComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MakeDBComboBox.SelectedIndexChanged
        ' Index 0 or 1 enables the box and index 2 disables it; it is also disabled at any index
        ' while the combo itself is disabled.
        OutputVdtCheckBox.Enabled = MakeDBComboBox.Enabled AndAlso MakeDBComboBox.SelectedIndex <> 2
    End Sub

    ''' <summary>
    ''' Toggles the selected node's check; AfterCheck shows or hides the result.
    ''' </summary>
    Private Sub TargetMenuItem_visible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetMenuItem_visible.Click
        ' With no node selected the menu item does nothing.
        If TargetTableTreeView.SelectedNode Is Nothing Then Exit Sub
        TargetTableTreeView.SelectedNode.Checked = Not TargetTableTreeView.SelectedNode.Checked
    End Sub

    ''' <summary>
    ''' The weighting choice matters only when a weight column (not "なし") is chosen.
    ''' </summary>
    Private Sub Agg_WeightComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Agg_WeightComboBox.SelectedIndexChanged
        ' SelectedIndex -1 (nothing chosen) and 0 both count as unweighted; for example, choosing
        ' index 3 enables the label and both radios.
        Dim weighted As Boolean = Agg_WeightComboBox.SelectedIndex > 0
        Agg_WeightCalcLabel.Enabled = weighted
        Agg_WeightRecordRadio.Enabled = weighted
        Agg_WeightStatisticRadio.Enabled = weighted
    End Sub

    Private Sub Date_TgtColRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Date_TgtColRadioButton.CheckedChanged, Date_TgtDateRadioButton.CheckedChanged
        ' Bound to both radios, so a change to either one re-evaluates every control; each control
        ' follows the Checked state of its own radio.
        Date_TgtColComboBox.Enabled = Date_TgtColRadioButton.Checked
        Date_TgtColFmtButton.Enabled = Date_TgtColRadioButton.Checked
        Date_TgtColLabel.Enabled = Date_TgtColRadioButton.Checked
        Date_TgtDateTimePicker.Enabled = Date_TgtDateRadioButton.Checked
    End Sub

    Private Sub Date_SepItemCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Date_SepItemCheckBox.CheckedChanged, Date_SepItemCheckedListBox.SelectedIndexChanged
        ' Also bound to the list's SelectedIndexChanged, so moving through the list re-evaluates
        ' the weekday controls as well as ticking the main box.
        Date_SepItemLabel.Enabled = Date_SepItemCheckBox.Checked
        Date_SepItemCheckedListBox.Enabled = Date_SepItemCheckBox.Checked
        ' The weekday format is needed only when the weekday item is ticked.
        Dim dow As Boolean = Date_SepItemCheckBox.Checked AndAlso Date_SepItemCheckedListBox.CheckedItems.Contains("曜日")
        Date_SepItemDowLabel.Enabled = dow
        Date_SepItemDowComboBox.Enabled = dow
    End Sub

    Private Sub Date_PeriodCalcCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Date_PeriodCalcCheckBox.CheckedChanged, Date_PeriodTgtColRadioButton.CheckedChanged
        ' byCol already includes onPeriod, so every column-side control is off whenever period
        ' calculation is off, whatever the radio shows.
        Dim onPeriod As Boolean = Date_PeriodCalcCheckBox.Checked
        Dim byCol As Boolean = onPeriod AndAlso Date_PeriodTgtColRadioButton.Checked
        Date_PeriodTgtLabel.Enabled = onPeriod
        Date_PeriodTgtColRadioButton.Enabled = onPeriod
        Date_PeriodTgtDateRadioButton.Enabled = onPeriod
        Date_PeriodTgtColComboBox.Enabled = byCol
        Date_PeriodTgtColFmtButton.Enabled = byCol
        Date_PeriodTgtColLabel.Enabled = byCol
        ' For example, with period on and the column radio checked, the combo, format button and
        ' label are enabled and the picker is disabled; with period off, all of them are disabled.
        Date_PeriodTgtDateTimePicker.Enabled = onPeriod AndAlso Not byCol
        Date_PeriodCalcDirLabel.Enabled = onPeriod
        Date_PeriodCalcDirComboBox.Enabled = onPeriod
        Date_PeriodCalcUnitLabel.Enabled = onPeriod
        Date_PeriodCalcUnitCheckedListBox.Enabled = onPeriod
    End Sub

    Private Sub Date_OffsetCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Date_OffsetCheckBox.CheckedChanged, Date_OffsetColRadioButton.CheckedChanged
        ' The column combo and the value box are enabled by opposite tests on
        ' Date_OffsetColRadioButton, so at most one of them is usable at a time, and neither while
        ' offset is off.
        Dim onOffset As Boolean = Date_OffsetCheckBox.Checked
        Date_OffsetColRadioButton.Enabled = onOffset
        Date_OffsetValueRadioButton.Enabled = onOffset
        Date_OffsetColComboBox.Enabled = onOffset AndAlso Date_OffsetColRadioButton.Checked
        Date_OffsetValueTextBox.Enabled = onOffset AndAlso Not Date_OffsetColRadioButton.Checked
        Date_OffsetUnitLabel.Enabled = onOffset
        Date_OffsetUnitCheckedListBox.Enabled = onOffset
    End Sub

    ''' <summary>
    ''' The offset value is a whole number: digits, one leading minus sign and editing keys only.
    ''' </summary>
    Private Sub Date_OffsetValueTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Date_OffsetValueTextBox.KeyPress
        ' Digits, and control characters such as Backspace, are always let through.
        If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then Exit Sub
        ' A minus sign is accepted only at caret position 0 and only when the text has none; for
        ' example, with "12" and the caret at 0 it gives "-12", but after the "1" it is refused.
        If e.KeyChar = "-"c AndAlso Date_OffsetValueTextBox.SelectionStart = 0 AndAlso Not Date_OffsetValueTextBox.Text.Contains("-") Then Exit Sub
        ' Setting Handled stops any other character from reaching the text box.
        e.Handled = True
    End Sub
#End Region

End Class
