Partial Class frmDataHandling
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("BandGroup", -1)
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("結果名")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("NOT結果名")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("BandCondition")
        Dim UltraGridBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("BandCondition", 0)
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("条件結合")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("列名")
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("列属性")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("条件演算")
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("対象")
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("最小")
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("1Q")
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("中央値")
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("平均")
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("3Q")
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn14 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("最大")
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn15 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("BandDetail")
        Dim UltraGridBand3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("BandDetail", 1)
        Dim UltraGridColumn16 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("選択")
        Dim UltraGridColumn17 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("内容")
        Dim UltraGridColumn18 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("件数")
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn19 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("パーセンテージ")
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridColumn20 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Counter")
        Dim UltraGridColumn21 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LineNo")
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraDataBand1 As Infragistics.Win.UltraWinDataSource.UltraDataBand = New Infragistics.Win.UltraWinDataSource.UltraDataBand("BandCondition")
        Dim UltraDataBand2 As Infragistics.Win.UltraWinDataSource.UltraDataBand = New Infragistics.Win.UltraWinDataSource.UltraDataBand("BandDetail")
        Dim UltraDataColumn1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("選択")
        Dim UltraDataColumn2 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("内容")
        Dim UltraDataColumn3 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("件数")
        Dim UltraDataColumn4 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("パーセンテージ")
        Dim UltraDataColumn5 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Counter")
        Dim UltraDataColumn6 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("LineNo")
        Dim UltraDataColumn7 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("条件結合")
        Dim UltraDataColumn8 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("列名")
        Dim UltraDataColumn9 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("列属性")
        Dim UltraDataColumn10 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("条件演算")
        Dim UltraDataColumn11 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("対象")
        Dim UltraDataColumn12 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("最小")
        Dim UltraDataColumn13 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("1Q")
        Dim UltraDataColumn14 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("中央値")
        Dim UltraDataColumn15 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("平均")
        Dim UltraDataColumn16 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("3Q")
        Dim UltraDataColumn17 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("最大")
        Dim UltraDataColumn18 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("結果名")
        Dim UltraDataColumn19 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("NOT結果名")
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("元データ名")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataHandling))
        Me.CloseButton = New System.Windows.Forms.Button
        Me.VMSHelpButton = New System.Windows.Forms.Button
        Me.NewExeButton = New System.Windows.Forms.Button
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.RowSel_TabPage = New System.Windows.Forms.TabPage
        Me.RowSel_UltraGrid = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.RowSel_ultDataSource = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.RowSel_CalcDescLabel = New System.Windows.Forms.Label
        Me.RowSel_DelDescLabel = New System.Windows.Forms.Label
        Me.RowSel_StrMaxTextBox = New System.Windows.Forms.TextBox
        Me.RowSel_StrMaxLabel = New System.Windows.Forms.Label
        Me.RowSel_AddCondButton = New System.Windows.Forms.Button
        Me.RowSel_AddResultButton = New System.Windows.Forms.Button
        Me.ColSel_TabPage = New System.Windows.Forms.TabPage
        Me.ColSel_ResultTextBox = New System.Windows.Forms.TextBox
        Me.ColSel_ResultLabel = New System.Windows.Forms.Label
        Me.ColSel_DataGridView = New System.Windows.Forms.DataGridView
        Me.ColSel_GridColumnSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.ColSel_GridColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColSel_GridColumnType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColAdd_TabPage = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ColAdd_DataGridView = New System.Windows.Forms.DataGridView
        Me.ColAdd_GridColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColAdd_GridForm = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColAdd_ListBox = New System.Windows.Forms.ListBox
        Me.ColAdd_ColNameLabel = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ColAdd_ResultTextBox = New System.Windows.Forms.TextBox
        Me.ColAdd_ResultLabel = New System.Windows.Forms.Label
        Me.Agg_TabPage = New System.Windows.Forms.TabPage
        Me.Agg_ResultTextBox = New System.Windows.Forms.TextBox
        Me.Agg_HSplitContainer = New System.Windows.Forms.SplitContainer
        Me.Agg_ItemGroupBox = New System.Windows.Forms.GroupBox
        Me.Agg_DataGridView = New System.Windows.Forms.DataGridView
        Me.Agg_GridColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Agg_GridColumnCount = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnSum = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnAve = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnVar = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnMin = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnMax = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnSumSq = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_GridColumnPro = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Agg_VSplitContainer = New System.Windows.Forms.SplitContainer
        Me.Agg_KeyGroupBox = New System.Windows.Forms.GroupBox
        Me.Agg_KeyCheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.Agg_CountByKeyCheckBox = New System.Windows.Forms.CheckBox
        Me.Agg_OpGroupBox = New System.Windows.Forms.GroupBox
        Me.Agg_WeightStatisticRadio = New System.Windows.Forms.RadioButton
        Me.Agg_WeightRecordRadio = New System.Windows.Forms.RadioButton
        Me.Agg_WeightCalcLabel = New System.Windows.Forms.Label
        Me.Agg_WeightLabel = New System.Windows.Forms.Label
        Me.Agg_WeightComboBox = New System.Windows.Forms.ComboBox
        Me.Agg_ResultLabel = New System.Windows.Forms.Label
        Me.DateProc_TabPage = New System.Windows.Forms.TabPage
        Me.Date_ResultTextBox = New System.Windows.Forms.TextBox
        Me.Date_TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Date_OrgDataOutputCheckBox = New System.Windows.Forms.CheckBox
        Me.Date_TgtGroupBox = New System.Windows.Forms.GroupBox
        Me.Date_TgtDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Date_TgtColComboBox = New System.Windows.Forms.ComboBox
        Me.Date_TgtDateRadioButton = New System.Windows.Forms.RadioButton
        Me.Date_TgtColRadioButton = New System.Windows.Forms.RadioButton
        Me.Date_TgtColLabel = New System.Windows.Forms.Label
        Me.Date_TgtColFmtButton = New System.Windows.Forms.Button
        Me.Date_TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Date_SepItemGroupBox = New System.Windows.Forms.GroupBox
        Me.Date_SepItemCheckBox = New System.Windows.Forms.CheckBox
        Me.Date_SepItemCheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.Date_SepItemLabel = New System.Windows.Forms.Label
        Me.Date_SepItemDowComboBox = New System.Windows.Forms.ComboBox
        Me.Date_SepItemDowLabel = New System.Windows.Forms.Label
        Me.Date_PeriodCalcGroupBox = New System.Windows.Forms.GroupBox
        Me.Date_PeriodCalcCheckBox = New System.Windows.Forms.CheckBox
        Me.Date_PeriodTgtDateTimePicker = New System.Windows.Forms.DateTimePicker
        Me.Date_PeriodCalcDirComboBox = New System.Windows.Forms.ComboBox
        Me.Date_PeriodTgtColComboBox = New System.Windows.Forms.ComboBox
        Me.Date_PeriodTgtColFmtButton = New System.Windows.Forms.Button
        Me.Date_PeriodTgtLabel = New System.Windows.Forms.Label
        Me.Date_PeriodCalcDirLabel = New System.Windows.Forms.Label
        Me.Date_PeriodTgtDateRadioButton = New System.Windows.Forms.RadioButton
        Me.Date_PeriodTgtColRadioButton = New System.Windows.Forms.RadioButton
        Me.Date_PeriodTgtColLabel = New System.Windows.Forms.Label
        Me.Date_PeriodCalcUnitCheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.Date_PeriodCalcUnitLabel = New System.Windows.Forms.Label
        Me.Date_OffsetGroupBox = New System.Windows.Forms.GroupBox
        Me.Date_OffsetCheckBox = New System.Windows.Forms.CheckBox
        Me.Date_OffsetColComboBox = New System.Windows.Forms.ComboBox
        Me.Date_OffsetValueRadioButton = New System.Windows.Forms.RadioButton
        Me.Date_OffsetColRadioButton = New System.Windows.Forms.RadioButton
        Me.Date_OffsetUnitCheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.Date_OffsetUnitLabel = New System.Windows.Forms.Label
        Me.Date_OffsetValueTextBox = New System.Windows.Forms.TextBox
        Me.Date_ResultLabel = New System.Windows.Forms.Label
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TargetTableTreeView = New System.Windows.Forms.TreeView
        Me.TargetTableLabel = New System.Windows.Forms.Label
        Me.BaseSplitContainer = New System.Windows.Forms.SplitContainer
        Me.DataInfoColLabel = New System.Windows.Forms.Label
        Me.DataInfoRowLabel = New System.Windows.Forms.Label
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.OutputVdtCheckBox = New System.Windows.Forms.CheckBox
        Me.MakeDBComboBox = New System.Windows.Forms.ComboBox
        Me.MakeDBLabel = New System.Windows.Forms.Label
        Me.BackSelTblButton = New System.Windows.Forms.Button
        Me.BigDataPropButton = New System.Windows.Forms.Button
        Me.ErrMsgLabel = New System.Windows.Forms.Label
        Me.TargetContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TargetMenuItem_createTbl = New System.Windows.Forms.ToolStripMenuItem
        Me.TargetMenuItem_sep = New System.Windows.Forms.ToolStripSeparator
        Me.TargetMenuItem_delete = New System.Windows.Forms.ToolStripMenuItem
        Me.TargetMenuItem_visible = New System.Windows.Forms.ToolStripMenuItem
        Me.TargetMenuItem_replay = New System.Windows.Forms.ToolStripMenuItem
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.CheckedListBox2 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.ComboBox7 = New System.Windows.Forms.ComboBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.CheckedListBox3 = New System.Windows.Forms.CheckedListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ComboBox6 = New System.Windows.Forms.ComboBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Label16 = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.CheckedListBox4 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckedListBox5 = New System.Windows.Forms.CheckedListBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TabControl.SuspendLayout()
        Me.RowSel_TabPage.SuspendLayout()
        CType(Me.RowSel_UltraGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RowSel_ultDataSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ColSel_TabPage.SuspendLayout()
        CType(Me.ColSel_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ColAdd_TabPage.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ColAdd_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Agg_TabPage.SuspendLayout()
        Me.Agg_HSplitContainer.Panel1.SuspendLayout()
        Me.Agg_HSplitContainer.Panel2.SuspendLayout()
        Me.Agg_HSplitContainer.SuspendLayout()
        Me.Agg_ItemGroupBox.SuspendLayout()
        CType(Me.Agg_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Agg_VSplitContainer.Panel1.SuspendLayout()
        Me.Agg_VSplitContainer.Panel2.SuspendLayout()
        Me.Agg_VSplitContainer.SuspendLayout()
        Me.Agg_KeyGroupBox.SuspendLayout()
        Me.Agg_OpGroupBox.SuspendLayout()
        Me.DateProc_TabPage.SuspendLayout()
        Me.Date_TableLayoutPanel1.SuspendLayout()
        Me.Date_TgtGroupBox.SuspendLayout()
        Me.Date_TableLayoutPanel2.SuspendLayout()
        Me.Date_SepItemGroupBox.SuspendLayout()
        Me.Date_PeriodCalcGroupBox.SuspendLayout()
        Me.Date_OffsetGroupBox.SuspendLayout()
        Me.BaseSplitContainer.Panel1.SuspendLayout()
        Me.BaseSplitContainer.Panel2.SuspendLayout()
        Me.BaseSplitContainer.SuspendLayout()
        Me.TargetContextMenu.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(847, 487)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(90, 23)
        Me.CloseButton.TabIndex = 11
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'VMSHelpButton
        '
        Me.VMSHelpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VMSHelpButton.Location = New System.Drawing.Point(887, 3)
        Me.VMSHelpButton.Name = "VMSHelpButton"
        Me.VMSHelpButton.Size = New System.Drawing.Size(50, 20)
        Me.VMSHelpButton.TabIndex = 9
        Me.VMSHelpButton.Text = "HELP"
        Me.VMSHelpButton.UseVisualStyleBackColor = True
        '
        'NewExeButton
        '
        Me.NewExeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewExeButton.Location = New System.Drawing.Point(751, 487)
        Me.NewExeButton.Name = "NewExeButton"
        Me.NewExeButton.Size = New System.Drawing.Size(90, 23)
        Me.NewExeButton.TabIndex = 10
        Me.NewExeButton.Text = "実行"
        Me.NewExeButton.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        Me.TabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl.Controls.Add(Me.RowSel_TabPage)
        Me.TabControl.Controls.Add(Me.ColSel_TabPage)
        Me.TabControl.Controls.Add(Me.ColAdd_TabPage)
        Me.TabControl.Controls.Add(Me.Agg_TabPage)
        Me.TabControl.Controls.Add(Me.DateProc_TabPage)
        Me.TabControl.Location = New System.Drawing.Point(3, 6)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(934, 452)
        Me.TabControl.TabIndex = 4
        '
        'RowSel_TabPage
        '
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_UltraGrid)
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_CalcDescLabel)
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_DelDescLabel)
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_StrMaxTextBox)
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_StrMaxLabel)
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_AddCondButton)
        Me.RowSel_TabPage.Controls.Add(Me.RowSel_AddResultButton)
        Me.RowSel_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.RowSel_TabPage.Name = "RowSel_TabPage"
        Me.RowSel_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.RowSel_TabPage.Size = New System.Drawing.Size(926, 426)
        Me.RowSel_TabPage.TabIndex = 0
        Me.RowSel_TabPage.Text = "行選択"
        Me.RowSel_TabPage.UseVisualStyleBackColor = True
        '
        'RowSel_UltraGrid
        '
        Me.RowSel_UltraGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowSel_UltraGrid.DataSource = Me.RowSel_ultDataSource
        Appearance23.BackColor = System.Drawing.Color.Transparent
        Appearance23.BackColor2 = System.Drawing.Color.Cornsilk
        Appearance23.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.RowSel_UltraGrid.DisplayLayout.Appearance = Appearance23
        UltraGridColumn1.Header.Caption = "条件に合致した結果名"
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn1.Width = 179
        UltraGridColumn2.Header.Caption = "合致しない結果名"
        UltraGridColumn2.Header.VisiblePosition = 1
        UltraGridColumn2.Width = 189
        UltraGridColumn3.Header.VisiblePosition = 2
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn2, UltraGridColumn3})
        UltraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        UltraGridColumn4.Header.VisiblePosition = 0
        UltraGridColumn4.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(51, 0)
        UltraGridColumn5.Header.VisiblePosition = 1
        UltraGridColumn5.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(113, 0)
        UltraGridColumn6.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        UltraGridColumn6.Header.VisiblePosition = 2
        UltraGridColumn6.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(93, 0)
        Appearance26.TextHAlign = Infragistics.Win.HAlign.Center
        UltraGridColumn7.CellAppearance = Appearance26
        UltraGridColumn7.Header.VisiblePosition = 3
        UltraGridColumn7.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(125, 0)
        Appearance27.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn8.CellAppearance = Appearance27
        UltraGridColumn8.Header.VisiblePosition = 4
        UltraGridColumn8.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(115, 0)
        UltraGridColumn9.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance28.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn9.CellAppearance = Appearance28
        UltraGridColumn9.Header.VisiblePosition = 5
        UltraGridColumn9.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(60, 0)
        UltraGridColumn10.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance29.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn10.CellAppearance = Appearance29
        UltraGridColumn10.Header.VisiblePosition = 6
        UltraGridColumn10.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(60, 0)
        UltraGridColumn11.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance30.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn11.CellAppearance = Appearance30
        UltraGridColumn11.Header.VisiblePosition = 7
        UltraGridColumn11.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(60, 0)
        UltraGridColumn12.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance31.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn12.CellAppearance = Appearance31
        UltraGridColumn12.Header.VisiblePosition = 8
        UltraGridColumn12.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(60, 0)
        UltraGridColumn13.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance32.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn13.CellAppearance = Appearance32
        UltraGridColumn13.Header.VisiblePosition = 9
        UltraGridColumn13.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(60, 0)
        UltraGridColumn14.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance33.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn14.CellAppearance = Appearance33
        UltraGridColumn14.Header.VisiblePosition = 10
        UltraGridColumn14.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(60, 0)
        UltraGridColumn15.Header.VisiblePosition = 11
        UltraGridBand2.Columns.AddRange(New Object() {UltraGridColumn4, UltraGridColumn5, UltraGridColumn6, UltraGridColumn7, UltraGridColumn8, UltraGridColumn9, UltraGridColumn10, UltraGridColumn11, UltraGridColumn12, UltraGridColumn13, UltraGridColumn14, UltraGridColumn15})
        UltraGridBand2.UseRowLayout = True
        UltraGridColumn16.Header.VisiblePosition = 0
        UltraGridColumn16.RowLayoutColumnInfo.OriginX = 0
        UltraGridColumn16.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn16.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(31, 0)
        UltraGridColumn16.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn16.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn17.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        UltraGridColumn17.Header.VisiblePosition = 1
        UltraGridColumn17.RowLayoutColumnInfo.OriginX = 2
        UltraGridColumn17.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn17.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(104, 0)
        UltraGridColumn17.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn17.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn18.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance24.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn18.CellAppearance = Appearance24
        UltraGridColumn18.Header.VisiblePosition = 2
        UltraGridColumn18.NullText = "***"
        UltraGridColumn18.RowLayoutColumnInfo.OriginX = 4
        UltraGridColumn18.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn18.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(69, 0)
        UltraGridColumn18.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn18.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn19.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance25.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn19.CellAppearance = Appearance25
        UltraGridColumn19.Format = "###.#0"
        UltraGridColumn19.Header.VisiblePosition = 3
        UltraGridColumn19.NullText = "***"
        UltraGridColumn19.RowLayoutColumnInfo.OriginX = 6
        UltraGridColumn19.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn19.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(98, 0)
        UltraGridColumn19.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn19.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn20.Header.VisiblePosition = 4
        UltraGridColumn20.Hidden = True
        UltraGridColumn21.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        Appearance15.TextHAlign = Infragistics.Win.HAlign.Right
        UltraGridColumn21.CellAppearance = Appearance15
        UltraGridColumn21.Header.Caption = "No."
        UltraGridColumn21.Header.VisiblePosition = 5
        UltraGridColumn21.RowLayoutColumnInfo.OriginX = 8
        UltraGridColumn21.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn21.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(50, 0)
        UltraGridColumn21.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn21.RowLayoutColumnInfo.SpanY = 2
        UltraGridBand3.Columns.AddRange(New Object() {UltraGridColumn16, UltraGridColumn17, UltraGridColumn18, UltraGridColumn19, UltraGridColumn20, UltraGridColumn21})
        UltraGridBand3.UseRowLayout = True
        Me.RowSel_UltraGrid.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.RowSel_UltraGrid.DisplayLayout.BandsSerializer.Add(UltraGridBand2)
        Me.RowSel_UltraGrid.DisplayLayout.BandsSerializer.Add(UltraGridBand3)
        Appearance16.BackColor = System.Drawing.SystemColors.Info
        Appearance16.ForeColor = System.Drawing.Color.Blue
        Me.RowSel_UltraGrid.DisplayLayout.Override.ActiveCellAppearance = Appearance16
        Appearance17.TextVAlign = Infragistics.Win.VAlign.Bottom
        Me.RowSel_UltraGrid.DisplayLayout.Override.CellAppearance = Appearance17
        Appearance18.ForeColor = System.Drawing.Color.Blue
        Me.RowSel_UltraGrid.DisplayLayout.Override.EditCellAppearance = Appearance18
        Appearance19.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(150, Byte), Integer))
        Appearance19.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(150, Byte), Integer))
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
        Appearance19.ForeColor = System.Drawing.Color.White
        Appearance19.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.RowSel_UltraGrid.DisplayLayout.Override.HeaderAppearance = Appearance19
        Appearance20.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(150, Byte), Integer))
        Appearance20.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(59, Byte), Integer), CType(CType(150, Byte), Integer))
        Appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump
        Me.RowSel_UltraGrid.DisplayLayout.Override.RowSelectorAppearance = Appearance20
        Me.RowSel_UltraGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.RowSel_UltraGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.RowSel_UltraGrid.Location = New System.Drawing.Point(3, 3)
        Me.RowSel_UltraGrid.Name = "RowSel_UltraGrid"
        Me.RowSel_UltraGrid.Size = New System.Drawing.Size(920, 389)
        Me.RowSel_UltraGrid.TabIndex = 1
        '
        'RowSel_ultDataSource
        '
        UltraDataColumn1.DataType = GetType(Boolean)
        UltraDataColumn3.AllowDBNull = Infragistics.Win.DefaultableBoolean.[True]
        UltraDataColumn3.DataType = GetType(Double)
        UltraDataColumn4.AllowDBNull = Infragistics.Win.DefaultableBoolean.[True]
        UltraDataColumn4.DataType = GetType(Double)
        UltraDataColumn6.DataType = GetType(Decimal)
        UltraDataBand2.Columns.AddRange(New Object() {UltraDataColumn1, UltraDataColumn2, UltraDataColumn3, UltraDataColumn4, UltraDataColumn5, UltraDataColumn6})
        UltraDataBand1.ChildBands.AddRange(New Object() {UltraDataBand2})
        UltraDataBand1.Columns.AddRange(New Object() {UltraDataColumn7, UltraDataColumn8, UltraDataColumn9, UltraDataColumn10, UltraDataColumn11, UltraDataColumn12, UltraDataColumn13, UltraDataColumn14, UltraDataColumn15, UltraDataColumn16, UltraDataColumn17})
        Me.RowSel_ultDataSource.Band.ChildBands.AddRange(New Object() {UltraDataBand1})
        Me.RowSel_ultDataSource.Band.Columns.AddRange(New Object() {UltraDataColumn18, UltraDataColumn19})
        Me.RowSel_ultDataSource.Band.Key = "BandGroup"
        '
        'RowSel_CalcDescLabel
        '
        Me.RowSel_CalcDescLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowSel_CalcDescLabel.AutoSize = True
        Me.RowSel_CalcDescLabel.Location = New System.Drawing.Point(732, 412)
        Me.RowSel_CalcDescLabel.Name = "RowSel_CalcDescLabel"
        Me.RowSel_CalcDescLabel.Size = New System.Drawing.Size(190, 12)
        Me.RowSel_CalcDescLabel.TabIndex = 7
        Me.RowSel_CalcDescLabel.Text = "(値の表示 = 「***」セルをダブルクリック)"
        '
        'RowSel_DelDescLabel
        '
        Me.RowSel_DelDescLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RowSel_DelDescLabel.AutoSize = True
        Me.RowSel_DelDescLabel.Location = New System.Drawing.Point(732, 395)
        Me.RowSel_DelDescLabel.Name = "RowSel_DelDescLabel"
        Me.RowSel_DelDescLabel.Size = New System.Drawing.Size(138, 12)
        Me.RowSel_DelDescLabel.TabIndex = 6
        Me.RowSel_DelDescLabel.Text = "(削除 = 行選択 + Delキー)"
        '
        'RowSel_StrMaxTextBox
        '
        Me.RowSel_StrMaxTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RowSel_StrMaxTextBox.Location = New System.Drawing.Point(319, 400)
        Me.RowSel_StrMaxTextBox.Name = "RowSel_StrMaxTextBox"
        Me.RowSel_StrMaxTextBox.Size = New System.Drawing.Size(100, 19)
        Me.RowSel_StrMaxTextBox.TabIndex = 5
        Me.RowSel_StrMaxTextBox.Text = "100"
        '
        'RowSel_StrMaxLabel
        '
        Me.RowSel_StrMaxLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RowSel_StrMaxLabel.AutoSize = True
        Me.RowSel_StrMaxLabel.Location = New System.Drawing.Point(190, 403)
        Me.RowSel_StrMaxLabel.Name = "RowSel_StrMaxLabel"
        Me.RowSel_StrMaxLabel.Size = New System.Drawing.Size(123, 12)
        Me.RowSel_StrMaxLabel.TabIndex = 4
        Me.RowSel_StrMaxLabel.Text = "文字列の最大表示個数"
        '
        'RowSel_AddCondButton
        '
        Me.RowSel_AddCondButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RowSel_AddCondButton.Location = New System.Drawing.Point(84, 398)
        Me.RowSel_AddCondButton.Name = "RowSel_AddCondButton"
        Me.RowSel_AddCondButton.Size = New System.Drawing.Size(75, 23)
        Me.RowSel_AddCondButton.TabIndex = 3
        Me.RowSel_AddCondButton.Text = "条件追加"
        Me.RowSel_AddCondButton.UseVisualStyleBackColor = True
        '
        'RowSel_AddResultButton
        '
        Me.RowSel_AddResultButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RowSel_AddResultButton.Location = New System.Drawing.Point(3, 398)
        Me.RowSel_AddResultButton.Name = "RowSel_AddResultButton"
        Me.RowSel_AddResultButton.Size = New System.Drawing.Size(75, 23)
        Me.RowSel_AddResultButton.TabIndex = 2
        Me.RowSel_AddResultButton.Text = "結果追加"
        Me.RowSel_AddResultButton.UseVisualStyleBackColor = True
        '
        'ColSel_TabPage
        '
        Me.ColSel_TabPage.Controls.Add(Me.ColSel_ResultTextBox)
        Me.ColSel_TabPage.Controls.Add(Me.ColSel_ResultLabel)
        Me.ColSel_TabPage.Controls.Add(Me.ColSel_DataGridView)
        Me.ColSel_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.ColSel_TabPage.Name = "ColSel_TabPage"
        Me.ColSel_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ColSel_TabPage.Size = New System.Drawing.Size(926, 426)
        Me.ColSel_TabPage.TabIndex = 1
        Me.ColSel_TabPage.Text = "列選択"
        Me.ColSel_TabPage.UseVisualStyleBackColor = True
        '
        'ColSel_ResultTextBox
        '
        Me.ColSel_ResultTextBox.Location = New System.Drawing.Point(59, 6)
        Me.ColSel_ResultTextBox.Name = "ColSel_ResultTextBox"
        Me.ColSel_ResultTextBox.Size = New System.Drawing.Size(259, 19)
        Me.ColSel_ResultTextBox.TabIndex = 2
        '
        'ColSel_ResultLabel
        '
        Me.ColSel_ResultLabel.AutoSize = True
        Me.ColSel_ResultLabel.Location = New System.Drawing.Point(6, 9)
        Me.ColSel_ResultLabel.Name = "ColSel_ResultLabel"
        Me.ColSel_ResultLabel.Size = New System.Drawing.Size(47, 12)
        Me.ColSel_ResultLabel.TabIndex = 1
        Me.ColSel_ResultLabel.Text = "結果名："
        '
        'ColSel_DataGridView
        '
        Me.ColSel_DataGridView.AllowUserToAddRows = False
        Me.ColSel_DataGridView.AllowUserToDeleteRows = False
        Me.ColSel_DataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColSel_DataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ColSel_DataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColSel_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.ColSel_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ColSel_DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColSel_GridColumnSelect, Me.ColSel_GridColumnName, Me.ColSel_GridColumnType})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColSel_DataGridView.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColSel_DataGridView.Location = New System.Drawing.Point(3, 31)
        Me.ColSel_DataGridView.MultiSelect = False
        Me.ColSel_DataGridView.Name = "ColSel_DataGridView"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColSel_DataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.ColSel_DataGridView.RowHeadersVisible = False
        Me.ColSel_DataGridView.RowTemplate.Height = 21
        Me.ColSel_DataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ColSel_DataGridView.Size = New System.Drawing.Size(917, 392)
        Me.ColSel_DataGridView.TabIndex = 3
        '
        'ColSel_GridColumnSelect
        '
        Me.ColSel_GridColumnSelect.FalseValue = "False"
        Me.ColSel_GridColumnSelect.HeaderText = "　　選択"
        Me.ColSel_GridColumnSelect.Name = "ColSel_GridColumnSelect"
        Me.ColSel_GridColumnSelect.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColSel_GridColumnSelect.TrueValue = "True"
        Me.ColSel_GridColumnSelect.Width = 60
        '
        'ColSel_GridColumnName
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColSel_GridColumnName.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColSel_GridColumnName.HeaderText = "列名"
        Me.ColSel_GridColumnName.Name = "ColSel_GridColumnName"
        Me.ColSel_GridColumnName.ReadOnly = True
        Me.ColSel_GridColumnName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColSel_GridColumnName.Width = 150
        '
        'ColSel_GridColumnType
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColSel_GridColumnType.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColSel_GridColumnType.HeaderText = "列属性"
        Me.ColSel_GridColumnType.Name = "ColSel_GridColumnType"
        Me.ColSel_GridColumnType.ReadOnly = True
        Me.ColSel_GridColumnType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColAdd_TabPage
        '
        Me.ColAdd_TabPage.Controls.Add(Me.TableLayoutPanel3)
        Me.ColAdd_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.ColAdd_TabPage.Name = "ColAdd_TabPage"
        Me.ColAdd_TabPage.Size = New System.Drawing.Size(926, 426)
        Me.ColAdd_TabPage.TabIndex = 2
        Me.ColAdd_TabPage.Text = "列追加"
        Me.ColAdd_TabPage.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 420.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel3.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(926, 426)
        Me.TableLayoutPanel3.TabIndex = 5
        '
        'SplitContainer1
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.SplitContainer1, 2)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 31)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ColAdd_DataGridView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ColAdd_ListBox)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ColAdd_ColNameLabel)
        Me.SplitContainer1.Size = New System.Drawing.Size(920, 392)
        Me.SplitContainer1.SplitterDistance = 689
        Me.SplitContainer1.TabIndex = 6
        '
        'ColAdd_DataGridView
        '
        Me.ColAdd_DataGridView.AllowUserToAddRows = False
        Me.ColAdd_DataGridView.AllowUserToDeleteRows = False
        Me.ColAdd_DataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ColAdd_DataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle13
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColAdd_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.ColAdd_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ColAdd_DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColAdd_GridColumnName, Me.ColAdd_GridForm})
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColAdd_DataGridView.DefaultCellStyle = DataGridViewCellStyle15
        Me.ColAdd_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColAdd_DataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ColAdd_DataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ColAdd_DataGridView.MultiSelect = False
        Me.ColAdd_DataGridView.Name = "ColAdd_DataGridView"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColAdd_DataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.ColAdd_DataGridView.RowHeadersWidth = 25
        Me.ColAdd_DataGridView.RowTemplate.Height = 21
        Me.ColAdd_DataGridView.Size = New System.Drawing.Size(689, 392)
        Me.ColAdd_DataGridView.TabIndex = 3
        '
        'ColAdd_GridColumnName
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColAdd_GridColumnName.DefaultCellStyle = DataGridViewCellStyle10
        Me.ColAdd_GridColumnName.HeaderText = "列名"
        Me.ColAdd_GridColumnName.Name = "ColAdd_GridColumnName"
        Me.ColAdd_GridColumnName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColAdd_GridColumnName.Width = 150
        '
        'ColAdd_GridForm
        '
        Me.ColAdd_GridForm.HeaderText = "計算式"
        Me.ColAdd_GridForm.Name = "ColAdd_GridForm"
        Me.ColAdd_GridForm.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColAdd_GridForm.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColAdd_GridForm.Width = 300
        '
        'ColAdd_ListBox
        '
        Me.ColAdd_ListBox.FormattingEnabled = True
        Me.ColAdd_ListBox.ItemHeight = 12
        Me.ColAdd_ListBox.Location = New System.Drawing.Point(3, 17)
        Me.ColAdd_ListBox.Name = "ColAdd_ListBox"
        Me.ColAdd_ListBox.Size = New System.Drawing.Size(221, 376)
        Me.ColAdd_ListBox.TabIndex = 6
        '
        'ColAdd_ColNameLabel
        '
        Me.ColAdd_ColNameLabel.AutoSize = True
        Me.ColAdd_ColNameLabel.Location = New System.Drawing.Point(61, 0)
        Me.ColAdd_ColNameLabel.Name = "ColAdd_ColNameLabel"
        Me.ColAdd_ColNameLabel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ColAdd_ColNameLabel.Size = New System.Drawing.Size(101, 15)
        Me.ColAdd_ColNameLabel.TabIndex = 5
        Me.ColAdd_ColNameLabel.Text = "選択 = ダブルクリック"
        Me.ColAdd_ColNameLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ColAdd_ResultTextBox)
        Me.Panel1.Controls.Add(Me.ColAdd_ResultLabel)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(328, 22)
        Me.Panel1.TabIndex = 6
        '
        'ColAdd_ResultTextBox
        '
        Me.ColAdd_ResultTextBox.Location = New System.Drawing.Point(56, 3)
        Me.ColAdd_ResultTextBox.Name = "ColAdd_ResultTextBox"
        Me.ColAdd_ResultTextBox.Size = New System.Drawing.Size(259, 19)
        Me.ColAdd_ResultTextBox.TabIndex = 2
        '
        'ColAdd_ResultLabel
        '
        Me.ColAdd_ResultLabel.AutoSize = True
        Me.ColAdd_ResultLabel.Location = New System.Drawing.Point(3, 6)
        Me.ColAdd_ResultLabel.Name = "ColAdd_ResultLabel"
        Me.ColAdd_ResultLabel.Size = New System.Drawing.Size(47, 12)
        Me.ColAdd_ResultLabel.TabIndex = 1
        Me.ColAdd_ResultLabel.Text = "結果名："
        '
        'Agg_TabPage
        '
        Me.Agg_TabPage.Controls.Add(Me.Agg_ResultTextBox)
        Me.Agg_TabPage.Controls.Add(Me.Agg_HSplitContainer)
        Me.Agg_TabPage.Controls.Add(Me.Agg_ResultLabel)
        Me.Agg_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.Agg_TabPage.Name = "Agg_TabPage"
        Me.Agg_TabPage.Size = New System.Drawing.Size(926, 426)
        Me.Agg_TabPage.TabIndex = 3
        Me.Agg_TabPage.Text = "集計"
        Me.Agg_TabPage.UseVisualStyleBackColor = True
        '
        'Agg_ResultTextBox
        '
        Me.Agg_ResultTextBox.Location = New System.Drawing.Point(59, 6)
        Me.Agg_ResultTextBox.Name = "Agg_ResultTextBox"
        Me.Agg_ResultTextBox.Size = New System.Drawing.Size(259, 19)
        Me.Agg_ResultTextBox.TabIndex = 2
        '
        'Agg_HSplitContainer
        '
        Me.Agg_HSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Agg_HSplitContainer.Location = New System.Drawing.Point(3, 31)
        Me.Agg_HSplitContainer.Name = "Agg_HSplitContainer"
        Me.Agg_HSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'Agg_HSplitContainer.Panel1
        '
        Me.Agg_HSplitContainer.Panel1.Controls.Add(Me.Agg_ItemGroupBox)
        '
        'Agg_HSplitContainer.Panel2
        '
        Me.Agg_HSplitContainer.Panel2.Controls.Add(Me.Agg_VSplitContainer)
        Me.Agg_HSplitContainer.Size = New System.Drawing.Size(920, 392)
        Me.Agg_HSplitContainer.SplitterDistance = 202
        Me.Agg_HSplitContainer.TabIndex = 6
        '
        'Agg_ItemGroupBox
        '
        Me.Agg_ItemGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Agg_ItemGroupBox.Controls.Add(Me.Agg_DataGridView)
        Me.Agg_ItemGroupBox.Location = New System.Drawing.Point(0, 5)
        Me.Agg_ItemGroupBox.Name = "Agg_ItemGroupBox"
        Me.Agg_ItemGroupBox.Size = New System.Drawing.Size(920, 193)
        Me.Agg_ItemGroupBox.TabIndex = 3
        Me.Agg_ItemGroupBox.TabStop = False
        Me.Agg_ItemGroupBox.Text = "集計項目"
        '
        'Agg_DataGridView
        '
        Me.Agg_DataGridView.AllowUserToAddRows = False
        Me.Agg_DataGridView.AllowUserToDeleteRows = False
        Me.Agg_DataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Agg_DataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle17
        Me.Agg_DataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Agg_DataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.Agg_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Agg_DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Agg_GridColumnName, Me.Agg_GridColumnCount, Me.Agg_GridColumnSum, Me.Agg_GridColumnAve, Me.Agg_GridColumnVar, Me.Agg_GridColumnMin, Me.Agg_GridColumnMax, Me.Agg_GridColumnSumSq, Me.Agg_GridColumnPro})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_DataGridView.DefaultCellStyle = DataGridViewCellStyle9
        Me.Agg_DataGridView.Location = New System.Drawing.Point(3, 15)
        Me.Agg_DataGridView.MultiSelect = False
        Me.Agg_DataGridView.Name = "Agg_DataGridView"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Agg_DataGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.Agg_DataGridView.RowHeadersVisible = False
        Me.Agg_DataGridView.RowTemplate.Height = 21
        Me.Agg_DataGridView.Size = New System.Drawing.Size(911, 172)
        Me.Agg_DataGridView.TabIndex = 4
        '
        'Agg_GridColumnName
        '
        Me.Agg_GridColumnName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Agg_GridColumnName.DefaultCellStyle = DataGridViewCellStyle11
        Me.Agg_GridColumnName.Frozen = True
        Me.Agg_GridColumnName.HeaderText = "列名"
        Me.Agg_GridColumnName.Name = "Agg_GridColumnName"
        Me.Agg_GridColumnName.ReadOnly = True
        Me.Agg_GridColumnName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Agg_GridColumnName.Width = 150
        '
        'Agg_GridColumnCount
        '
        Me.Agg_GridColumnCount.HeaderText = "件数"
        Me.Agg_GridColumnCount.Name = "Agg_GridColumnCount"
        Me.Agg_GridColumnCount.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnCount.Width = 47
        '
        'Agg_GridColumnSum
        '
        Me.Agg_GridColumnSum.HeaderText = "合計"
        Me.Agg_GridColumnSum.Name = "Agg_GridColumnSum"
        Me.Agg_GridColumnSum.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnSum.Width = 47
        '
        'Agg_GridColumnAve
        '
        Me.Agg_GridColumnAve.HeaderText = "平均"
        Me.Agg_GridColumnAve.Name = "Agg_GridColumnAve"
        Me.Agg_GridColumnAve.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnAve.Width = 47
        '
        'Agg_GridColumnVar
        '
        Me.Agg_GridColumnVar.HeaderText = "分散"
        Me.Agg_GridColumnVar.Name = "Agg_GridColumnVar"
        Me.Agg_GridColumnVar.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnVar.Width = 47
        '
        'Agg_GridColumnMin
        '
        Me.Agg_GridColumnMin.HeaderText = "最小"
        Me.Agg_GridColumnMin.Name = "Agg_GridColumnMin"
        Me.Agg_GridColumnMin.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnMin.Width = 47
        '
        'Agg_GridColumnMax
        '
        Me.Agg_GridColumnMax.HeaderText = "最大"
        Me.Agg_GridColumnMax.Name = "Agg_GridColumnMax"
        Me.Agg_GridColumnMax.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnMax.Width = 47
        '
        'Agg_GridColumnSumSq
        '
        Me.Agg_GridColumnSumSq.HeaderText = "二乗和"
        Me.Agg_GridColumnSumSq.Name = "Agg_GridColumnSumSq"
        Me.Agg_GridColumnSumSq.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnSumSq.Width = 47
        '
        'Agg_GridColumnPro
        '
        Me.Agg_GridColumnPro.HeaderText = "積"
        Me.Agg_GridColumnPro.Name = "Agg_GridColumnPro"
        Me.Agg_GridColumnPro.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Agg_GridColumnPro.Width = 47
        '
        'Agg_VSplitContainer
        '
        Me.Agg_VSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Agg_VSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.Agg_VSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.Agg_VSplitContainer.Name = "Agg_VSplitContainer"
        '
        'Agg_VSplitContainer.Panel1
        '
        Me.Agg_VSplitContainer.Panel1.Controls.Add(Me.Agg_KeyGroupBox)
        Me.Agg_VSplitContainer.Panel1MinSize = 100
        '
        'Agg_VSplitContainer.Panel2
        '
        Me.Agg_VSplitContainer.Panel2.Controls.Add(Me.Agg_OpGroupBox)
        Me.Agg_VSplitContainer.Size = New System.Drawing.Size(925, 185)
        Me.Agg_VSplitContainer.SplitterDistance = 242
        Me.Agg_VSplitContainer.TabIndex = 8
        '
        'Agg_KeyGroupBox
        '
        Me.Agg_KeyGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Agg_KeyGroupBox.Controls.Add(Me.Agg_KeyCheckedListBox)
        Me.Agg_KeyGroupBox.Controls.Add(Me.Agg_CountByKeyCheckBox)
        Me.Agg_KeyGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.Agg_KeyGroupBox.Name = "Agg_KeyGroupBox"
        Me.Agg_KeyGroupBox.Size = New System.Drawing.Size(242, 182)
        Me.Agg_KeyGroupBox.TabIndex = 6
        Me.Agg_KeyGroupBox.TabStop = False
        Me.Agg_KeyGroupBox.Text = "キー列"
        '
        'Agg_KeyCheckedListBox
        '
        Me.Agg_KeyCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Agg_KeyCheckedListBox.FormattingEnabled = True
        Me.Agg_KeyCheckedListBox.HorizontalScrollbar = True
        Me.Agg_KeyCheckedListBox.Location = New System.Drawing.Point(3, 33)
        Me.Agg_KeyCheckedListBox.Name = "Agg_KeyCheckedListBox"
        Me.Agg_KeyCheckedListBox.Size = New System.Drawing.Size(233, 144)
        Me.Agg_KeyCheckedListBox.TabIndex = 8
        '
        'Agg_CountByKeyCheckBox
        '
        Me.Agg_CountByKeyCheckBox.AutoSize = True
        Me.Agg_CountByKeyCheckBox.Checked = True
        Me.Agg_CountByKeyCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Agg_CountByKeyCheckBox.Location = New System.Drawing.Point(6, 15)
        Me.Agg_CountByKeyCheckBox.Name = "Agg_CountByKeyCheckBox"
        Me.Agg_CountByKeyCheckBox.Size = New System.Drawing.Size(101, 16)
        Me.Agg_CountByKeyCheckBox.TabIndex = 7
        Me.Agg_CountByKeyCheckBox.Text = "キー列のカウント"
        Me.Agg_CountByKeyCheckBox.UseVisualStyleBackColor = True
        '
        'Agg_OpGroupBox
        '
        Me.Agg_OpGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Agg_OpGroupBox.Controls.Add(Me.Agg_WeightStatisticRadio)
        Me.Agg_OpGroupBox.Controls.Add(Me.Agg_WeightRecordRadio)
        Me.Agg_OpGroupBox.Controls.Add(Me.Agg_WeightCalcLabel)
        Me.Agg_OpGroupBox.Controls.Add(Me.Agg_WeightLabel)
        Me.Agg_OpGroupBox.Controls.Add(Me.Agg_WeightComboBox)
        Me.Agg_OpGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.Agg_OpGroupBox.Name = "Agg_OpGroupBox"
        Me.Agg_OpGroupBox.Size = New System.Drawing.Size(674, 182)
        Me.Agg_OpGroupBox.TabIndex = 9
        Me.Agg_OpGroupBox.TabStop = False
        Me.Agg_OpGroupBox.Text = "重み付け"
        '
        'Agg_WeightStatisticRadio
        '
        Me.Agg_WeightStatisticRadio.AutoSize = True
        Me.Agg_WeightStatisticRadio.Enabled = False
        Me.Agg_WeightStatisticRadio.Location = New System.Drawing.Point(190, 42)
        Me.Agg_WeightStatisticRadio.Name = "Agg_WeightStatisticRadio"
        Me.Agg_WeightStatisticRadio.Size = New System.Drawing.Size(104, 16)
        Me.Agg_WeightStatisticRadio.TabIndex = 14
        Me.Agg_WeightStatisticRadio.Text = "統計的重み付け"
        Me.Agg_WeightStatisticRadio.UseVisualStyleBackColor = True
        '
        'Agg_WeightRecordRadio
        '
        Me.Agg_WeightRecordRadio.AutoSize = True
        Me.Agg_WeightRecordRadio.Checked = True
        Me.Agg_WeightRecordRadio.Enabled = False
        Me.Agg_WeightRecordRadio.Location = New System.Drawing.Point(74, 42)
        Me.Agg_WeightRecordRadio.Name = "Agg_WeightRecordRadio"
        Me.Agg_WeightRecordRadio.Size = New System.Drawing.Size(104, 16)
        Me.Agg_WeightRecordRadio.TabIndex = 13
        Me.Agg_WeightRecordRadio.TabStop = True
        Me.Agg_WeightRecordRadio.Text = "レコード値を変換"
        Me.Agg_WeightRecordRadio.UseVisualStyleBackColor = True
        '
        'Agg_WeightCalcLabel
        '
        Me.Agg_WeightCalcLabel.AutoSize = True
        Me.Agg_WeightCalcLabel.Enabled = False
        Me.Agg_WeightCalcLabel.Location = New System.Drawing.Point(6, 44)
        Me.Agg_WeightCalcLabel.Name = "Agg_WeightCalcLabel"
        Me.Agg_WeightCalcLabel.Size = New System.Drawing.Size(53, 12)
        Me.Agg_WeightCalcLabel.TabIndex = 12
        Me.Agg_WeightCalcLabel.Text = "計算方法"
        '
        'Agg_WeightLabel
        '
        Me.Agg_WeightLabel.AutoSize = True
        Me.Agg_WeightLabel.Location = New System.Drawing.Point(6, 21)
        Me.Agg_WeightLabel.Name = "Agg_WeightLabel"
        Me.Agg_WeightLabel.Size = New System.Drawing.Size(40, 12)
        Me.Agg_WeightLabel.TabIndex = 10
        Me.Agg_WeightLabel.Text = "重み列"
        '
        'Agg_WeightComboBox
        '
        Me.Agg_WeightComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Agg_WeightComboBox.FormattingEnabled = True
        Me.Agg_WeightComboBox.Location = New System.Drawing.Point(74, 15)
        Me.Agg_WeightComboBox.Name = "Agg_WeightComboBox"
        Me.Agg_WeightComboBox.Size = New System.Drawing.Size(150, 20)
        Me.Agg_WeightComboBox.TabIndex = 11
        '
        'Agg_ResultLabel
        '
        Me.Agg_ResultLabel.AutoSize = True
        Me.Agg_ResultLabel.Location = New System.Drawing.Point(6, 9)
        Me.Agg_ResultLabel.Name = "Agg_ResultLabel"
        Me.Agg_ResultLabel.Size = New System.Drawing.Size(47, 12)
        Me.Agg_ResultLabel.TabIndex = 1
        Me.Agg_ResultLabel.Text = "結果名："
        '
        'DateProc_TabPage
        '
        Me.DateProc_TabPage.Controls.Add(Me.Date_ResultTextBox)
        Me.DateProc_TabPage.Controls.Add(Me.Date_TableLayoutPanel1)
        Me.DateProc_TabPage.Controls.Add(Me.Date_TableLayoutPanel2)
        Me.DateProc_TabPage.Controls.Add(Me.Date_ResultLabel)
        Me.DateProc_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.DateProc_TabPage.Name = "DateProc_TabPage"
        Me.DateProc_TabPage.Size = New System.Drawing.Size(926, 426)
        Me.DateProc_TabPage.TabIndex = 4
        Me.DateProc_TabPage.Text = "日付時刻処理"
        Me.DateProc_TabPage.UseVisualStyleBackColor = True
        '
        'Date_ResultTextBox
        '
        Me.Date_ResultTextBox.Location = New System.Drawing.Point(59, 6)
        Me.Date_ResultTextBox.Name = "Date_ResultTextBox"
        Me.Date_ResultTextBox.Size = New System.Drawing.Size(259, 19)
        Me.Date_ResultTextBox.TabIndex = 1
        '
        'Date_TableLayoutPanel1
        '
        Me.Date_TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.Date_TableLayoutPanel1.ColumnCount = 2
        Me.Date_TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.96499!))
        Me.Date_TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.03501!))
        Me.Date_TableLayoutPanel1.Controls.Add(Me.Date_OrgDataOutputCheckBox, 1, 0)
        Me.Date_TableLayoutPanel1.Controls.Add(Me.Date_TgtGroupBox, 0, 0)
        Me.Date_TableLayoutPanel1.Location = New System.Drawing.Point(5, 30)
        Me.Date_TableLayoutPanel1.Name = "Date_TableLayoutPanel1"
        Me.Date_TableLayoutPanel1.RowCount = 1
        Me.Date_TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Date_TableLayoutPanel1.Size = New System.Drawing.Size(914, 96)
        Me.Date_TableLayoutPanel1.TabIndex = 11
        '
        'Date_OrgDataOutputCheckBox
        '
        Me.Date_OrgDataOutputCheckBox.Location = New System.Drawing.Point(349, 3)
        Me.Date_OrgDataOutputCheckBox.Name = "Date_OrgDataOutputCheckBox"
        Me.Date_OrgDataOutputCheckBox.Padding = New System.Windows.Forms.Padding(10, 10, 0, 0)
        Me.Date_OrgDataOutputCheckBox.Size = New System.Drawing.Size(99, 31)
        Me.Date_OrgDataOutputCheckBox.TabIndex = 9
        Me.Date_OrgDataOutputCheckBox.Text = "元データ出力"
        Me.Date_OrgDataOutputCheckBox.UseVisualStyleBackColor = True
        '
        'Date_TgtGroupBox
        '
        Me.Date_TgtGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_TgtGroupBox.Controls.Add(Me.Date_TgtDateTimePicker)
        Me.Date_TgtGroupBox.Controls.Add(Me.Date_TgtColComboBox)
        Me.Date_TgtGroupBox.Controls.Add(Me.Date_TgtDateRadioButton)
        Me.Date_TgtGroupBox.Controls.Add(Me.Date_TgtColRadioButton)
        Me.Date_TgtGroupBox.Controls.Add(Me.Date_TgtColLabel)
        Me.Date_TgtGroupBox.Controls.Add(Me.Date_TgtColFmtButton)
        Me.Date_TgtGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.Date_TgtGroupBox.MinimumSize = New System.Drawing.Size(220, 0)
        Me.Date_TgtGroupBox.Name = "Date_TgtGroupBox"
        Me.Date_TgtGroupBox.Size = New System.Drawing.Size(340, 90)
        Me.Date_TgtGroupBox.TabIndex = 2
        Me.Date_TgtGroupBox.TabStop = False
        Me.Date_TgtGroupBox.Text = "処理対象 ( = 期間計算の始期 )"
        '
        'Date_TgtDateTimePicker
        '
        Me.Date_TgtDateTimePicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_TgtDateTimePicker.CustomFormat = "yyyy年MM月dd日　HH:mm:ss"
        Me.Date_TgtDateTimePicker.Enabled = False
        Me.Date_TgtDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date_TgtDateTimePicker.Location = New System.Drawing.Point(64, 56)
        Me.Date_TgtDateTimePicker.Name = "Date_TgtDateTimePicker"
        Me.Date_TgtDateTimePicker.Size = New System.Drawing.Size(217, 19)
        Me.Date_TgtDateTimePicker.TabIndex = 8
        '
        'Date_TgtColComboBox
        '
        Me.Date_TgtColComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_TgtColComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Date_TgtColComboBox.FormattingEnabled = True
        Me.Date_TgtColComboBox.Location = New System.Drawing.Point(64, 17)
        Me.Date_TgtColComboBox.Name = "Date_TgtColComboBox"
        Me.Date_TgtColComboBox.Size = New System.Drawing.Size(217, 20)
        Me.Date_TgtColComboBox.TabIndex = 4
        '
        'Date_TgtDateRadioButton
        '
        Me.Date_TgtDateRadioButton.AutoSize = True
        Me.Date_TgtDateRadioButton.Location = New System.Drawing.Point(11, 59)
        Me.Date_TgtDateRadioButton.Name = "Date_TgtDateRadioButton"
        Me.Date_TgtDateRadioButton.Size = New System.Drawing.Size(47, 16)
        Me.Date_TgtDateRadioButton.TabIndex = 7
        Me.Date_TgtDateRadioButton.Text = "日時"
        Me.Date_TgtDateRadioButton.UseVisualStyleBackColor = True
        '
        'Date_TgtColRadioButton
        '
        Me.Date_TgtColRadioButton.AutoSize = True
        Me.Date_TgtColRadioButton.Checked = True
        Me.Date_TgtColRadioButton.Location = New System.Drawing.Point(11, 18)
        Me.Date_TgtColRadioButton.Name = "Date_TgtColRadioButton"
        Me.Date_TgtColRadioButton.Size = New System.Drawing.Size(47, 16)
        Me.Date_TgtColRadioButton.TabIndex = 3
        Me.Date_TgtColRadioButton.TabStop = True
        Me.Date_TgtColRadioButton.Text = "列名"
        Me.Date_TgtColRadioButton.UseVisualStyleBackColor = True
        '
        'Date_TgtColLabel
        '
        Me.Date_TgtColLabel.AutoSize = True
        Me.Date_TgtColLabel.Location = New System.Drawing.Point(62, 40)
        Me.Date_TgtColLabel.Name = "Date_TgtColLabel"
        Me.Date_TgtColLabel.Size = New System.Drawing.Size(119, 12)
        Me.Date_TgtColLabel.TabIndex = 6
        Me.Date_TgtColLabel.Text = "（日付形式=自動検出）"
        '
        'Date_TgtColFmtButton
        '
        Me.Date_TgtColFmtButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_TgtColFmtButton.Location = New System.Drawing.Point(287, 17)
        Me.Date_TgtColFmtButton.Name = "Date_TgtColFmtButton"
        Me.Date_TgtColFmtButton.Size = New System.Drawing.Size(47, 20)
        Me.Date_TgtColFmtButton.TabIndex = 5
        Me.Date_TgtColFmtButton.Text = "形式"
        Me.Date_TgtColFmtButton.UseVisualStyleBackColor = True
        '
        'Date_TableLayoutPanel2
        '
        Me.Date_TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_TableLayoutPanel2.AutoScroll = True
        Me.Date_TableLayoutPanel2.ColumnCount = 3
        Me.Date_TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.99343!))
        Me.Date_TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 39.2779!))
        Me.Date_TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.61926!))
        Me.Date_TableLayoutPanel2.Controls.Add(Me.Date_SepItemGroupBox, 0, 0)
        Me.Date_TableLayoutPanel2.Controls.Add(Me.Date_PeriodCalcGroupBox, 1, 0)
        Me.Date_TableLayoutPanel2.Controls.Add(Me.Date_OffsetGroupBox, 2, 0)
        Me.Date_TableLayoutPanel2.Location = New System.Drawing.Point(5, 132)
        Me.Date_TableLayoutPanel2.Name = "Date_TableLayoutPanel2"
        Me.Date_TableLayoutPanel2.RowCount = 1
        Me.Date_TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Date_TableLayoutPanel2.Size = New System.Drawing.Size(914, 291)
        Me.Date_TableLayoutPanel2.TabIndex = 10
        '
        'Date_SepItemGroupBox
        '
        Me.Date_SepItemGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_SepItemGroupBox.Controls.Add(Me.Date_SepItemCheckBox)
        Me.Date_SepItemGroupBox.Controls.Add(Me.Date_SepItemCheckedListBox)
        Me.Date_SepItemGroupBox.Controls.Add(Me.Date_SepItemLabel)
        Me.Date_SepItemGroupBox.Controls.Add(Me.Date_SepItemDowComboBox)
        Me.Date_SepItemGroupBox.Controls.Add(Me.Date_SepItemDowLabel)
        Me.Date_SepItemGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.Date_SepItemGroupBox.Name = "Date_SepItemGroupBox"
        Me.Date_SepItemGroupBox.Size = New System.Drawing.Size(259, 285)
        Me.Date_SepItemGroupBox.TabIndex = 12
        Me.Date_SepItemGroupBox.TabStop = False
        Me.Date_SepItemGroupBox.Text = "　　　　　　　　　"
        '
        'Date_SepItemCheckBox
        '
        Me.Date_SepItemCheckBox.AutoSize = True
        Me.Date_SepItemCheckBox.Location = New System.Drawing.Point(11, -1)
        Me.Date_SepItemCheckBox.Name = "Date_SepItemCheckBox"
        Me.Date_SepItemCheckBox.Size = New System.Drawing.Size(72, 16)
        Me.Date_SepItemCheckBox.TabIndex = 11
        Me.Date_SepItemCheckBox.Text = "分解出力"
        Me.Date_SepItemCheckBox.UseVisualStyleBackColor = True
        '
        'Date_SepItemCheckedListBox
        '
        Me.Date_SepItemCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_SepItemCheckedListBox.CheckOnClick = True
        Me.Date_SepItemCheckedListBox.Enabled = False
        Me.Date_SepItemCheckedListBox.FormattingEnabled = True
        Me.Date_SepItemCheckedListBox.HorizontalScrollbar = True
        Me.Date_SepItemCheckedListBox.Location = New System.Drawing.Point(6, 36)
        Me.Date_SepItemCheckedListBox.MultiColumn = True
        Me.Date_SepItemCheckedListBox.Name = "Date_SepItemCheckedListBox"
        Me.Date_SepItemCheckedListBox.Size = New System.Drawing.Size(247, 144)
        Me.Date_SepItemCheckedListBox.TabIndex = 14
        '
        'Date_SepItemLabel
        '
        Me.Date_SepItemLabel.AutoSize = True
        Me.Date_SepItemLabel.Enabled = False
        Me.Date_SepItemLabel.Location = New System.Drawing.Point(6, 21)
        Me.Date_SepItemLabel.Name = "Date_SepItemLabel"
        Me.Date_SepItemLabel.Size = New System.Drawing.Size(53, 12)
        Me.Date_SepItemLabel.TabIndex = 13
        Me.Date_SepItemLabel.Text = "出力項目"
        '
        'Date_SepItemDowComboBox
        '
        Me.Date_SepItemDowComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_SepItemDowComboBox.Enabled = False
        Me.Date_SepItemDowComboBox.FormattingEnabled = True
        Me.Date_SepItemDowComboBox.Location = New System.Drawing.Point(6, 206)
        Me.Date_SepItemDowComboBox.Name = "Date_SepItemDowComboBox"
        Me.Date_SepItemDowComboBox.Size = New System.Drawing.Size(246, 20)
        Me.Date_SepItemDowComboBox.TabIndex = 16
        '
        'Date_SepItemDowLabel
        '
        Me.Date_SepItemDowLabel.AutoSize = True
        Me.Date_SepItemDowLabel.Enabled = False
        Me.Date_SepItemDowLabel.Location = New System.Drawing.Point(6, 191)
        Me.Date_SepItemDowLabel.Name = "Date_SepItemDowLabel"
        Me.Date_SepItemDowLabel.Size = New System.Drawing.Size(53, 12)
        Me.Date_SepItemDowLabel.TabIndex = 15
        Me.Date_SepItemDowLabel.Text = "曜日形式"
        '
        'Date_PeriodCalcGroupBox
        '
        Me.Date_PeriodCalcGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodCalcCheckBox)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtDateTimePicker)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodCalcDirComboBox)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtColComboBox)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtColFmtButton)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtLabel)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodCalcDirLabel)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtDateRadioButton)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtColRadioButton)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodTgtColLabel)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodCalcUnitCheckedListBox)
        Me.Date_PeriodCalcGroupBox.Controls.Add(Me.Date_PeriodCalcUnitLabel)
        Me.Date_PeriodCalcGroupBox.Location = New System.Drawing.Point(268, 3)
        Me.Date_PeriodCalcGroupBox.Name = "Date_PeriodCalcGroupBox"
        Me.Date_PeriodCalcGroupBox.Size = New System.Drawing.Size(353, 285)
        Me.Date_PeriodCalcGroupBox.TabIndex = 18
        Me.Date_PeriodCalcGroupBox.TabStop = False
        Me.Date_PeriodCalcGroupBox.Text = "　　　　　　　　　"
        '
        'Date_PeriodCalcCheckBox
        '
        Me.Date_PeriodCalcCheckBox.AutoSize = True
        Me.Date_PeriodCalcCheckBox.Location = New System.Drawing.Point(11, -1)
        Me.Date_PeriodCalcCheckBox.Name = "Date_PeriodCalcCheckBox"
        Me.Date_PeriodCalcCheckBox.Size = New System.Drawing.Size(72, 16)
        Me.Date_PeriodCalcCheckBox.TabIndex = 17
        Me.Date_PeriodCalcCheckBox.Text = "期間計算"
        Me.Date_PeriodCalcCheckBox.UseVisualStyleBackColor = True
        '
        'Date_PeriodTgtDateTimePicker
        '
        Me.Date_PeriodTgtDateTimePicker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_PeriodTgtDateTimePicker.CustomFormat = "yyyy年MM月dd日　HH:mm:ss"
        Me.Date_PeriodTgtDateTimePicker.Enabled = False
        Me.Date_PeriodTgtDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Date_PeriodTgtDateTimePicker.Location = New System.Drawing.Point(76, 75)
        Me.Date_PeriodTgtDateTimePicker.Name = "Date_PeriodTgtDateTimePicker"
        Me.Date_PeriodTgtDateTimePicker.Size = New System.Drawing.Size(217, 19)
        Me.Date_PeriodTgtDateTimePicker.TabIndex = 25
        '
        'Date_PeriodCalcDirComboBox
        '
        Me.Date_PeriodCalcDirComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_PeriodCalcDirComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Date_PeriodCalcDirComboBox.Enabled = False
        Me.Date_PeriodCalcDirComboBox.Items.AddRange(New Object() {"始期から終期", "終期から始期"})
        Me.Date_PeriodCalcDirComboBox.Location = New System.Drawing.Point(76, 113)
        Me.Date_PeriodCalcDirComboBox.Name = "Date_PeriodCalcDirComboBox"
        Me.Date_PeriodCalcDirComboBox.Size = New System.Drawing.Size(126, 20)
        Me.Date_PeriodCalcDirComboBox.TabIndex = 27
        '
        'Date_PeriodTgtColComboBox
        '
        Me.Date_PeriodTgtColComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_PeriodTgtColComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Date_PeriodTgtColComboBox.Enabled = False
        Me.Date_PeriodTgtColComboBox.FormattingEnabled = True
        Me.Date_PeriodTgtColComboBox.Location = New System.Drawing.Point(76, 35)
        Me.Date_PeriodTgtColComboBox.Name = "Date_PeriodTgtColComboBox"
        Me.Date_PeriodTgtColComboBox.Size = New System.Drawing.Size(217, 20)
        Me.Date_PeriodTgtColComboBox.TabIndex = 21
        '
        'Date_PeriodTgtColFmtButton
        '
        Me.Date_PeriodTgtColFmtButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_PeriodTgtColFmtButton.Enabled = False
        Me.Date_PeriodTgtColFmtButton.Location = New System.Drawing.Point(299, 35)
        Me.Date_PeriodTgtColFmtButton.Name = "Date_PeriodTgtColFmtButton"
        Me.Date_PeriodTgtColFmtButton.Size = New System.Drawing.Size(47, 20)
        Me.Date_PeriodTgtColFmtButton.TabIndex = 22
        Me.Date_PeriodTgtColFmtButton.Text = "形式"
        Me.Date_PeriodTgtColFmtButton.UseVisualStyleBackColor = True
        '
        'Date_PeriodTgtLabel
        '
        Me.Date_PeriodTgtLabel.AutoSize = True
        Me.Date_PeriodTgtLabel.Enabled = False
        Me.Date_PeriodTgtLabel.Location = New System.Drawing.Point(6, 21)
        Me.Date_PeriodTgtLabel.Name = "Date_PeriodTgtLabel"
        Me.Date_PeriodTgtLabel.Size = New System.Drawing.Size(29, 12)
        Me.Date_PeriodTgtLabel.TabIndex = 19
        Me.Date_PeriodTgtLabel.Text = "終期"
        '
        'Date_PeriodCalcDirLabel
        '
        Me.Date_PeriodCalcDirLabel.AutoSize = True
        Me.Date_PeriodCalcDirLabel.Enabled = False
        Me.Date_PeriodCalcDirLabel.Location = New System.Drawing.Point(6, 116)
        Me.Date_PeriodCalcDirLabel.Name = "Date_PeriodCalcDirLabel"
        Me.Date_PeriodCalcDirLabel.Size = New System.Drawing.Size(60, 12)
        Me.Date_PeriodCalcDirLabel.TabIndex = 26
        Me.Date_PeriodCalcDirLabel.Text = "計算の向き"
        '
        'Date_PeriodTgtDateRadioButton
        '
        Me.Date_PeriodTgtDateRadioButton.AutoSize = True
        Me.Date_PeriodTgtDateRadioButton.Enabled = False
        Me.Date_PeriodTgtDateRadioButton.Location = New System.Drawing.Point(23, 78)
        Me.Date_PeriodTgtDateRadioButton.Name = "Date_PeriodTgtDateRadioButton"
        Me.Date_PeriodTgtDateRadioButton.Size = New System.Drawing.Size(47, 16)
        Me.Date_PeriodTgtDateRadioButton.TabIndex = 24
        Me.Date_PeriodTgtDateRadioButton.Text = "日時"
        Me.Date_PeriodTgtDateRadioButton.UseVisualStyleBackColor = True
        '
        'Date_PeriodTgtColRadioButton
        '
        Me.Date_PeriodTgtColRadioButton.AutoSize = True
        Me.Date_PeriodTgtColRadioButton.Checked = True
        Me.Date_PeriodTgtColRadioButton.Enabled = False
        Me.Date_PeriodTgtColRadioButton.Location = New System.Drawing.Point(23, 36)
        Me.Date_PeriodTgtColRadioButton.Name = "Date_PeriodTgtColRadioButton"
        Me.Date_PeriodTgtColRadioButton.Size = New System.Drawing.Size(47, 16)
        Me.Date_PeriodTgtColRadioButton.TabIndex = 20
        Me.Date_PeriodTgtColRadioButton.TabStop = True
        Me.Date_PeriodTgtColRadioButton.Text = "列名"
        Me.Date_PeriodTgtColRadioButton.UseVisualStyleBackColor = True
        '
        'Date_PeriodTgtColLabel
        '
        Me.Date_PeriodTgtColLabel.AutoSize = True
        Me.Date_PeriodTgtColLabel.Enabled = False
        Me.Date_PeriodTgtColLabel.Location = New System.Drawing.Point(74, 58)
        Me.Date_PeriodTgtColLabel.Name = "Date_PeriodTgtColLabel"
        Me.Date_PeriodTgtColLabel.Size = New System.Drawing.Size(119, 12)
        Me.Date_PeriodTgtColLabel.TabIndex = 23
        Me.Date_PeriodTgtColLabel.Text = "（日付形式=自動検出）"
        '
        'Date_PeriodCalcUnitCheckedListBox
        '
        Me.Date_PeriodCalcUnitCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_PeriodCalcUnitCheckedListBox.CheckOnClick = True
        Me.Date_PeriodCalcUnitCheckedListBox.Enabled = False
        Me.Date_PeriodCalcUnitCheckedListBox.FormattingEnabled = True
        Me.Date_PeriodCalcUnitCheckedListBox.HorizontalScrollbar = True
        Me.Date_PeriodCalcUnitCheckedListBox.Items.AddRange(New Object() {"年数", "月数", "週数", "日数", "時数", "分数", "秒数", "満年数", "満月数", "満週数"})
        Me.Date_PeriodCalcUnitCheckedListBox.Location = New System.Drawing.Point(6, 155)
        Me.Date_PeriodCalcUnitCheckedListBox.MultiColumn = True
        Me.Date_PeriodCalcUnitCheckedListBox.Name = "Date_PeriodCalcUnitCheckedListBox"
        Me.Date_PeriodCalcUnitCheckedListBox.Size = New System.Drawing.Size(341, 102)
        Me.Date_PeriodCalcUnitCheckedListBox.TabIndex = 29
        '
        'Date_PeriodCalcUnitLabel
        '
        Me.Date_PeriodCalcUnitLabel.AutoSize = True
        Me.Date_PeriodCalcUnitLabel.Enabled = False
        Me.Date_PeriodCalcUnitLabel.Location = New System.Drawing.Point(6, 141)
        Me.Date_PeriodCalcUnitLabel.Name = "Date_PeriodCalcUnitLabel"
        Me.Date_PeriodCalcUnitLabel.Size = New System.Drawing.Size(53, 12)
        Me.Date_PeriodCalcUnitLabel.TabIndex = 28
        Me.Date_PeriodCalcUnitLabel.Text = "出力項目"
        '
        'Date_OffsetGroupBox
        '
        Me.Date_OffsetGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetCheckBox)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetColComboBox)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetValueRadioButton)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetColRadioButton)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetUnitCheckedListBox)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetUnitLabel)
        Me.Date_OffsetGroupBox.Controls.Add(Me.Date_OffsetValueTextBox)
        Me.Date_OffsetGroupBox.Location = New System.Drawing.Point(627, 3)
        Me.Date_OffsetGroupBox.Name = "Date_OffsetGroupBox"
        Me.Date_OffsetGroupBox.Size = New System.Drawing.Size(284, 285)
        Me.Date_OffsetGroupBox.TabIndex = 31
        Me.Date_OffsetGroupBox.TabStop = False
        Me.Date_OffsetGroupBox.Text = "　　　　　　　　　　　"
        '
        'Date_OffsetCheckBox
        '
        Me.Date_OffsetCheckBox.AutoSize = True
        Me.Date_OffsetCheckBox.Location = New System.Drawing.Point(11, -1)
        Me.Date_OffsetCheckBox.Name = "Date_OffsetCheckBox"
        Me.Date_OffsetCheckBox.Size = New System.Drawing.Size(90, 16)
        Me.Date_OffsetCheckBox.TabIndex = 30
        Me.Date_OffsetCheckBox.Text = "オフセット計算"
        Me.Date_OffsetCheckBox.UseVisualStyleBackColor = True
        '
        'Date_OffsetColComboBox
        '
        Me.Date_OffsetColComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_OffsetColComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Date_OffsetColComboBox.Enabled = False
        Me.Date_OffsetColComboBox.FormattingEnabled = True
        Me.Date_OffsetColComboBox.Location = New System.Drawing.Point(59, 19)
        Me.Date_OffsetColComboBox.Name = "Date_OffsetColComboBox"
        Me.Date_OffsetColComboBox.Size = New System.Drawing.Size(217, 20)
        Me.Date_OffsetColComboBox.TabIndex = 33
        '
        'Date_OffsetValueRadioButton
        '
        Me.Date_OffsetValueRadioButton.AutoSize = True
        Me.Date_OffsetValueRadioButton.Enabled = False
        Me.Date_OffsetValueRadioButton.Location = New System.Drawing.Point(6, 46)
        Me.Date_OffsetValueRadioButton.Name = "Date_OffsetValueRadioButton"
        Me.Date_OffsetValueRadioButton.Size = New System.Drawing.Size(35, 16)
        Me.Date_OffsetValueRadioButton.TabIndex = 34
        Me.Date_OffsetValueRadioButton.Text = "値"
        Me.Date_OffsetValueRadioButton.UseVisualStyleBackColor = True
        '
        'Date_OffsetColRadioButton
        '
        Me.Date_OffsetColRadioButton.AutoSize = True
        Me.Date_OffsetColRadioButton.Checked = True
        Me.Date_OffsetColRadioButton.Enabled = False
        Me.Date_OffsetColRadioButton.Location = New System.Drawing.Point(6, 21)
        Me.Date_OffsetColRadioButton.Name = "Date_OffsetColRadioButton"
        Me.Date_OffsetColRadioButton.Size = New System.Drawing.Size(47, 16)
        Me.Date_OffsetColRadioButton.TabIndex = 32
        Me.Date_OffsetColRadioButton.TabStop = True
        Me.Date_OffsetColRadioButton.Text = "列名"
        Me.Date_OffsetColRadioButton.UseVisualStyleBackColor = True
        '
        'Date_OffsetUnitCheckedListBox
        '
        Me.Date_OffsetUnitCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_OffsetUnitCheckedListBox.CheckOnClick = True
        Me.Date_OffsetUnitCheckedListBox.Enabled = False
        Me.Date_OffsetUnitCheckedListBox.FormattingEnabled = True
        Me.Date_OffsetUnitCheckedListBox.HorizontalScrollbar = True
        Me.Date_OffsetUnitCheckedListBox.Items.AddRange(New Object() {"年数", "月数", "週数", "日数", "時数", "分数", "秒数"})
        Me.Date_OffsetUnitCheckedListBox.Location = New System.Drawing.Point(6, 93)
        Me.Date_OffsetUnitCheckedListBox.MultiColumn = True
        Me.Date_OffsetUnitCheckedListBox.Name = "Date_OffsetUnitCheckedListBox"
        Me.Date_OffsetUnitCheckedListBox.Size = New System.Drawing.Size(272, 102)
        Me.Date_OffsetUnitCheckedListBox.TabIndex = 37
        '
        'Date_OffsetUnitLabel
        '
        Me.Date_OffsetUnitLabel.AutoSize = True
        Me.Date_OffsetUnitLabel.Enabled = False
        Me.Date_OffsetUnitLabel.Location = New System.Drawing.Point(6, 78)
        Me.Date_OffsetUnitLabel.Name = "Date_OffsetUnitLabel"
        Me.Date_OffsetUnitLabel.Size = New System.Drawing.Size(53, 12)
        Me.Date_OffsetUnitLabel.TabIndex = 36
        Me.Date_OffsetUnitLabel.Text = "出力項目"
        '
        'Date_OffsetValueTextBox
        '
        Me.Date_OffsetValueTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Date_OffsetValueTextBox.Enabled = False
        Me.Date_OffsetValueTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Date_OffsetValueTextBox.Location = New System.Drawing.Point(59, 45)
        Me.Date_OffsetValueTextBox.Name = "Date_OffsetValueTextBox"
        Me.Date_OffsetValueTextBox.Size = New System.Drawing.Size(217, 19)
        Me.Date_OffsetValueTextBox.TabIndex = 35
        '
        'Date_ResultLabel
        '
        Me.Date_ResultLabel.AutoSize = True
        Me.Date_ResultLabel.Location = New System.Drawing.Point(6, 9)
        Me.Date_ResultLabel.Name = "Date_ResultLabel"
        Me.Date_ResultLabel.Size = New System.Drawing.Size(47, 12)
        Me.Date_ResultLabel.TabIndex = 0
        Me.Date_ResultLabel.Text = "結果名："
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridViewTextBoxColumn1.HeaderText = "選択"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn2.HeaderText = "列名"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridViewTextBoxColumn3.HeaderText = "列属性"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "列名"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 150
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "計算式"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 300
        '
        'TargetTableTreeView
        '
        Me.TargetTableTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TargetTableTreeView.BackColor = System.Drawing.SystemColors.Window
        Me.TargetTableTreeView.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.TargetTableTreeView.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TargetTableTreeView.ForeColor = System.Drawing.Color.Black
        Me.TargetTableTreeView.Location = New System.Drawing.Point(3, 30)
        Me.TargetTableTreeView.Name = "TargetTableTreeView"
        TreeNode1.Name = "SourceTableNode"
        TreeNode1.Text = "元データ名"
        Me.TargetTableTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.TargetTableTreeView.ShowNodeToolTips = True
        Me.TargetTableTreeView.ShowRootLines = False
        Me.TargetTableTreeView.Size = New System.Drawing.Size(188, 483)
        Me.TargetTableTreeView.TabIndex = 2
        '
        'TargetTableLabel
        '
        Me.TargetTableLabel.AutoSize = True
        Me.TargetTableLabel.Location = New System.Drawing.Point(3, 15)
        Me.TargetTableLabel.Name = "TargetTableLabel"
        Me.TargetTableLabel.Size = New System.Drawing.Size(63, 12)
        Me.TargetTableLabel.TabIndex = 0
        Me.TargetTableLabel.Text = "対象データ："
        '
        'BaseSplitContainer
        '
        Me.BaseSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BaseSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.BaseSplitContainer.Name = "BaseSplitContainer"
        '
        'BaseSplitContainer.Panel1
        '
        Me.BaseSplitContainer.Panel1.Controls.Add(Me.TargetTableTreeView)
        Me.BaseSplitContainer.Panel1.Controls.Add(Me.TargetTableLabel)
        Me.BaseSplitContainer.Panel1.Controls.Add(Me.DataInfoColLabel)
        Me.BaseSplitContainer.Panel1.Controls.Add(Me.DataInfoRowLabel)
        '
        'BaseSplitContainer.Panel2
        '
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.CheckBox8)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.OutputVdtCheckBox)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.MakeDBComboBox)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.MakeDBLabel)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.BackSelTblButton)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.BigDataPropButton)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.ErrMsgLabel)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.VMSHelpButton)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.CloseButton)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.NewExeButton)
        Me.BaseSplitContainer.Panel2.Controls.Add(Me.TabControl)
        Me.BaseSplitContainer.Size = New System.Drawing.Size(1139, 516)
        Me.BaseSplitContainer.SplitterDistance = 194
        Me.BaseSplitContainer.TabIndex = 3
        '
        'DataInfoColLabel
        '
        Me.DataInfoColLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataInfoColLabel.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataInfoColLabel.Location = New System.Drawing.Point(90, 18)
        Me.DataInfoColLabel.Name = "DataInfoColLabel"
        Me.DataInfoColLabel.Size = New System.Drawing.Size(103, 12)
        Me.DataInfoColLabel.TabIndex = 1
        Me.DataInfoColLabel.Text = "列数"
        Me.DataInfoColLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DataInfoRowLabel
        '
        Me.DataInfoRowLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataInfoRowLabel.Font = New System.Drawing.Font("MS UI Gothic", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataInfoRowLabel.Location = New System.Drawing.Point(90, 5)
        Me.DataInfoRowLabel.Name = "DataInfoRowLabel"
        Me.DataInfoRowLabel.Size = New System.Drawing.Size(103, 13)
        Me.DataInfoRowLabel.TabIndex = 1
        Me.DataInfoRowLabel.Text = "行数"
        Me.DataInfoRowLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBox8
        '
        Me.CheckBox8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(751, 465)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox8.TabIndex = 16
        Me.CheckBox8.Text = "列名指定"
        Me.CheckBox8.UseVisualStyleBackColor = True
        Me.CheckBox8.Visible = False
        '
        'OutputVdtCheckBox
        '
        Me.OutputVdtCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutputVdtCheckBox.AutoSize = True
        Me.OutputVdtCheckBox.Location = New System.Drawing.Point(585, 465)
        Me.OutputVdtCheckBox.Name = "OutputVdtCheckBox"
        Me.OutputVdtCheckBox.Size = New System.Drawing.Size(95, 16)
        Me.OutputVdtCheckBox.TabIndex = 16
        Me.OutputVdtCheckBox.Text = "VAP形式出力"
        Me.OutputVdtCheckBox.UseVisualStyleBackColor = True
        '
        'MakeDBComboBox
        '
        Me.MakeDBComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MakeDBComboBox.FormattingEnabled = True
        Me.MakeDBComboBox.Items.AddRange(New Object() {"テーブル", "ビュー", "なし"})
        Me.MakeDBComboBox.Location = New System.Drawing.Point(640, 489)
        Me.MakeDBComboBox.Name = "MakeDBComboBox"
        Me.MakeDBComboBox.Size = New System.Drawing.Size(78, 20)
        Me.MakeDBComboBox.TabIndex = 14
        Me.MakeDBComboBox.Text = "テーブル"
        '
        'MakeDBLabel
        '
        Me.MakeDBLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MakeDBLabel.AutoSize = True
        Me.MakeDBLabel.Location = New System.Drawing.Point(583, 492)
        Me.MakeDBLabel.Name = "MakeDBLabel"
        Me.MakeDBLabel.Size = New System.Drawing.Size(51, 12)
        Me.MakeDBLabel.TabIndex = 15
        Me.MakeDBLabel.Text = "DB出力："
        '
        'BackSelTblButton
        '
        Me.BackSelTblButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackSelTblButton.Location = New System.Drawing.Point(446, 487)
        Me.BackSelTblButton.Name = "BackSelTblButton"
        Me.BackSelTblButton.Size = New System.Drawing.Size(120, 23)
        Me.BackSelTblButton.TabIndex = 8
        Me.BackSelTblButton.Text = "テーブル選択へ戻る"
        Me.BackSelTblButton.UseVisualStyleBackColor = True
        '
        'BigDataPropButton
        '
        Me.BigDataPropButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BigDataPropButton.Location = New System.Drawing.Point(754, 3)
        Me.BigDataPropButton.Name = "BigDataPropButton"
        Me.BigDataPropButton.Size = New System.Drawing.Size(111, 20)
        Me.BigDataPropButton.TabIndex = 11
        Me.BigDataPropButton.Text = "Big Data プロパティ"
        Me.BigDataPropButton.UseVisualStyleBackColor = True
        '
        'ErrMsgLabel
        '
        Me.ErrMsgLabel.AutoSize = True
        Me.ErrMsgLabel.Location = New System.Drawing.Point(8, 495)
        Me.ErrMsgLabel.Name = "ErrMsgLabel"
        Me.ErrMsgLabel.Size = New System.Drawing.Size(65, 12)
        Me.ErrMsgLabel.TabIndex = 5
        Me.ErrMsgLabel.Text = "ErrMessage"
        Me.ErrMsgLabel.Visible = False
        '
        'TargetContextMenu
        '
        Me.TargetContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TargetMenuItem_createTbl, Me.TargetMenuItem_sep, Me.TargetMenuItem_delete, Me.TargetMenuItem_visible, Me.TargetMenuItem_replay})
        Me.TargetContextMenu.Name = "TargetContextMenu"
        Me.TargetContextMenu.Size = New System.Drawing.Size(185, 98)
        '
        'TargetMenuItem_createTbl
        '
        Me.TargetMenuItem_createTbl.Name = "TargetMenuItem_createTbl"
        Me.TargetMenuItem_createTbl.Size = New System.Drawing.Size(184, 22)
        Me.TargetMenuItem_createTbl.Text = "テーブル作成"
        '
        'TargetMenuItem_sep
        '
        Me.TargetMenuItem_sep.Name = "TargetMenuItem_sep"
        Me.TargetMenuItem_sep.Size = New System.Drawing.Size(181, 6)
        '
        'TargetMenuItem_delete
        '
        Me.TargetMenuItem_delete.Name = "TargetMenuItem_delete"
        Me.TargetMenuItem_delete.ShortcutKeyDisplayString = "Del"
        Me.TargetMenuItem_delete.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.TargetMenuItem_delete.Size = New System.Drawing.Size(184, 22)
        Me.TargetMenuItem_delete.Text = "削除(&D)"
        '
        'TargetMenuItem_visible
        '
        Me.TargetMenuItem_visible.Name = "TargetMenuItem_visible"
        Me.TargetMenuItem_visible.Size = New System.Drawing.Size(184, 22)
        Me.TargetMenuItem_visible.Text = "表示"
        '
        'TargetMenuItem_replay
        '
        Me.TargetMenuItem_replay.Name = "TargetMenuItem_replay"
        Me.TargetMenuItem_replay.Size = New System.Drawing.Size(184, 22)
        Me.TargetMenuItem_replay.Text = "実行パラメータ再現"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(365, 52)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(88, 16)
        Me.CheckBox1.TabIndex = 66
        Me.CheckBox1.Text = "元データ出力"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox4, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(8, 129)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(875, 320)
        Me.TableLayoutPanel1.TabIndex = 65
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ComboBox3)
        Me.GroupBox1.Controls.Add(Me.CheckedListBox2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 314)
        Me.GroupBox1.TabIndex = 62
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "　　　　　　　　　　"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(10, -1)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox2.TabIndex = 25
        Me.CheckBox2.Text = "列分解出力"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(6, 181)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "曜日形式"
        '
        'ComboBox3
        '
        Me.ComboBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Enabled = False
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(6, 196)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(243, 20)
        Me.ComboBox3.TabIndex = 24
        '
        'CheckedListBox2
        '
        Me.CheckedListBox2.FormattingEnabled = True
        Me.CheckedListBox2.HorizontalScrollbar = True
        Me.CheckedListBox2.Items.AddRange(New Object() {"年", "月", "日", "時", "分", "秒", "午前・午後", "年通算週", "月通算週", "年通算日", "休日フラグ", "休日", "休日名", "曜日", "月末", "次月初"})
        Me.CheckedListBox2.Location = New System.Drawing.Point(5, 21)
        Me.CheckedListBox2.MultiColumn = True
        Me.CheckedListBox2.Name = "CheckedListBox2"
        Me.CheckedListBox2.Size = New System.Drawing.Size(244, 144)
        Me.CheckedListBox2.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBox4)
        Me.GroupBox4.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.TextBox2)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(615, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(257, 314)
        Me.GroupBox4.TabIndex = 64
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "　　　　　　　　"
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(8, 0)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(66, 16)
        Me.CheckBox4.TabIndex = 43
        Me.CheckBox4.Text = "オフセット"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Enabled = False
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.HorizontalScrollbar = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"年数", "月数", "週数", "日数", "時数", "分数", "秒数"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(6, 63)
        Me.CheckedListBox1.MultiColumn = True
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(243, 102)
        Me.CheckedListBox1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(6, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "単位"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "値"
        '
        'TextBox2
        '
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(35, 18)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(216, 19)
        Me.TextBox2.TabIndex = 6
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox3)
        Me.GroupBox3.Controls.Add(Me.ComboBox7)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.RadioButton6)
        Me.GroupBox3.Controls.Add(Me.RadioButton5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.ComboBox4)
        Me.GroupBox3.Controls.Add(Me.RadioButton4)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.CheckedListBox3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(265, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(344, 314)
        Me.GroupBox3.TabIndex = 63
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "　　　　　　　　　"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(10, -1)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox3.TabIndex = 42
        Me.CheckBox3.Text = "期間計算"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'ComboBox7
        '
        Me.ComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox7.Enabled = False
        Me.ComboBox7.FormattingEnabled = True
        Me.ComboBox7.Location = New System.Drawing.Point(76, 35)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(209, 20)
        Me.ComboBox7.TabIndex = 41
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(291, 34)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(47, 20)
        Me.Button2.TabIndex = 40
        Me.Button2.Text = "形式"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(8, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 12)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "終期"
        '
        'RadioButton6
        '
        Me.RadioButton6.Enabled = False
        Me.RadioButton6.Location = New System.Drawing.Point(133, 131)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(90, 16)
        Me.RadioButton6.TabIndex = 38
        Me.RadioButton6.Text = "基準日時まで"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.Checked = True
        Me.RadioButton5.Enabled = False
        Me.RadioButton5.Location = New System.Drawing.Point(23, 131)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(89, 16)
        Me.RadioButton5.TabIndex = 37
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "基準日時から"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Enabled = False
        Me.Label6.Location = New System.Drawing.Point(6, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 12)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "日付計算の向き"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Enabled = False
        Me.RadioButton3.Location = New System.Drawing.Point(23, 78)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton3.TabIndex = 35
        Me.RadioButton3.Text = "日付"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'ComboBox4
        '
        Me.ComboBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.Enabled = False
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(76, 78)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(211, 20)
        Me.ComboBox4.TabIndex = 34
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Enabled = False
        Me.RadioButton4.Location = New System.Drawing.Point(23, 36)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton4.TabIndex = 33
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "列名"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Enabled = False
        Me.Label5.Location = New System.Drawing.Point(74, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 12)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "（日付形式=自動検出）"
        '
        'CheckedListBox3
        '
        Me.CheckedListBox3.Enabled = False
        Me.CheckedListBox3.FormattingEnabled = True
        Me.CheckedListBox3.HorizontalScrollbar = True
        Me.CheckedListBox3.Items.AddRange(New Object() {"年数", "月数", "週数", "日数", "時数", "分数", "秒数", "満年数", "満月数", "満週数"})
        Me.CheckedListBox3.Location = New System.Drawing.Point(6, 179)
        Me.CheckedListBox3.MultiColumn = True
        Me.CheckedListBox3.Name = "CheckedListBox3"
        Me.CheckedListBox3.Size = New System.Drawing.Size(332, 102)
        Me.CheckedListBox3.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(6, 164)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "単位"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "結果名"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(61, 8)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(273, 19)
        Me.TextBox1.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboBox6)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.ComboBox2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 33)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(335, 90)
        Me.GroupBox2.TabIndex = 61
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "処理対象 (始期)"
        '
        'ComboBox6
        '
        Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Location = New System.Drawing.Point(64, 17)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(209, 20)
        Me.ComboBox6.TabIndex = 31
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Enabled = False
        Me.RadioButton2.Location = New System.Drawing.Point(11, 59)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton2.TabIndex = 29
        Me.RadioButton2.Text = "日付"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Enabled = False
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(64, 58)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(209, 20)
        Me.ComboBox2.TabIndex = 28
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(11, 18)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton1.TabIndex = 27
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "列名"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(62, 40)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(119, 12)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "（日付形式=自動検出）"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(282, 17)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(47, 20)
        Me.Button4.TabIndex = 25
        Me.Button4.Text = "形式"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(383, 37)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(88, 16)
        Me.CheckBox5.TabIndex = 71
        Me.CheckBox5.Text = "元データ出力"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox5, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBox6)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.ComboBox1)
        Me.GroupBox5.Controls.Add(Me.CheckedListBox4)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(54, 94)
        Me.GroupBox5.TabIndex = 62
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "　　　　　　　　　　"
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Checked = True
        Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox6.Location = New System.Drawing.Point(10, -1)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox6.TabIndex = 25
        Me.CheckBox6.Text = "列分解出力"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Enabled = False
        Me.Label9.Location = New System.Drawing.Point(6, 181)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "曜日形式"
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Enabled = False
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(6, 196)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(243, 20)
        Me.ComboBox1.TabIndex = 24
        '
        'CheckedListBox4
        '
        Me.CheckedListBox4.FormattingEnabled = True
        Me.CheckedListBox4.HorizontalScrollbar = True
        Me.CheckedListBox4.Items.AddRange(New Object() {"年", "月", "日", "時", "分", "秒", "午前・午後", "年通算週", "月通算週", "年通算日", "休日フラグ", "休日", "休日名", "曜日", "月末", "次月初"})
        Me.CheckedListBox4.Location = New System.Drawing.Point(5, 21)
        Me.CheckedListBox4.MultiColumn = True
        Me.CheckedListBox4.Name = "CheckedListBox4"
        Me.CheckedListBox4.Size = New System.Drawing.Size(244, 144)
        Me.CheckedListBox4.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBox7)
        Me.GroupBox6.Controls.Add(Me.CheckedListBox5)
        Me.GroupBox6.Controls.Add(Me.Label10)
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.TextBox3)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox6.Location = New System.Drawing.Point(615, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(257, 314)
        Me.GroupBox6.TabIndex = 64
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "　　　　　　　　"
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(8, 0)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(66, 16)
        Me.CheckBox7.TabIndex = 43
        Me.CheckBox7.Text = "オフセット"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckedListBox5
        '
        Me.CheckedListBox5.Enabled = False
        Me.CheckedListBox5.FormattingEnabled = True
        Me.CheckedListBox5.HorizontalScrollbar = True
        Me.CheckedListBox5.Items.AddRange(New Object() {"年数", "月数", "週数", "日数", "時数", "分数", "秒数"})
        Me.CheckedListBox5.Location = New System.Drawing.Point(6, 63)
        Me.CheckedListBox5.MultiColumn = True
        Me.CheckedListBox5.Name = "CheckedListBox5"
        Me.CheckedListBox5.Size = New System.Drawing.Size(243, 102)
        Me.CheckedListBox5.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(6, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 12)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "単位"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Enabled = False
        Me.Label11.Location = New System.Drawing.Point(6, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(17, 12)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "値"
        '
        'TextBox3
        '
        Me.TextBox3.Enabled = False
        Me.TextBox3.Location = New System.Drawing.Point(35, 18)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(216, 19)
        Me.TextBox3.TabIndex = 6
        '
        'frmDataHandling
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1139, 516)
        Me.Controls.Add(Me.BaseSplitContainer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(780, 300)
        Me.Name = "frmDataHandling"
        Me.Text = "データハンドリング"
        Me.TabControl.ResumeLayout(False)
        Me.RowSel_TabPage.ResumeLayout(False)
        Me.RowSel_TabPage.PerformLayout()
        CType(Me.RowSel_UltraGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RowSel_ultDataSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ColSel_TabPage.ResumeLayout(False)
        Me.ColSel_TabPage.PerformLayout()
        CType(Me.ColSel_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ColAdd_TabPage.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ColAdd_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Agg_TabPage.ResumeLayout(False)
        Me.Agg_TabPage.PerformLayout()
        Me.Agg_HSplitContainer.Panel1.ResumeLayout(False)
        Me.Agg_HSplitContainer.Panel2.ResumeLayout(False)
        Me.Agg_HSplitContainer.ResumeLayout(False)
        Me.Agg_ItemGroupBox.ResumeLayout(False)
        CType(Me.Agg_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Agg_VSplitContainer.Panel1.ResumeLayout(False)
        Me.Agg_VSplitContainer.Panel2.ResumeLayout(False)
        Me.Agg_VSplitContainer.ResumeLayout(False)
        Me.Agg_KeyGroupBox.ResumeLayout(False)
        Me.Agg_KeyGroupBox.PerformLayout()
        Me.Agg_OpGroupBox.ResumeLayout(False)
        Me.Agg_OpGroupBox.PerformLayout()
        Me.DateProc_TabPage.ResumeLayout(False)
        Me.DateProc_TabPage.PerformLayout()
        Me.Date_TableLayoutPanel1.ResumeLayout(False)
        Me.Date_TgtGroupBox.ResumeLayout(False)
        Me.Date_TgtGroupBox.PerformLayout()
        Me.Date_TableLayoutPanel2.ResumeLayout(False)
        Me.Date_SepItemGroupBox.ResumeLayout(False)
        Me.Date_SepItemGroupBox.PerformLayout()
        Me.Date_PeriodCalcGroupBox.ResumeLayout(False)
        Me.Date_PeriodCalcGroupBox.PerformLayout()
        Me.Date_OffsetGroupBox.ResumeLayout(False)
        Me.Date_OffsetGroupBox.PerformLayout()
        Me.BaseSplitContainer.Panel1.ResumeLayout(False)
        Me.BaseSplitContainer.Panel1.PerformLayout()
        Me.BaseSplitContainer.Panel2.ResumeLayout(False)
        Me.BaseSplitContainer.Panel2.PerformLayout()
        Me.BaseSplitContainer.ResumeLayout(False)
        Me.TargetContextMenu.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
