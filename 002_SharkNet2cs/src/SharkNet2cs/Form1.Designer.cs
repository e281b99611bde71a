namespace SharkNet2cs
{
    partial class Form1
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea2 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea3 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.Legend legend1 = new System.Windows.Forms.DataVisualization.Charting.Legend();
            System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series();
            System.Windows.Forms.DataVisualization.Charting.Series series2 = new System.Windows.Forms.DataVisualization.Charting.Series();
            System.Windows.Forms.DataVisualization.Charting.Series series3 = new System.Windows.Forms.DataVisualization.Charting.Series();
            this.toolStrip1Menu = new System.Windows.Forms.MenuStrip();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.splitContainerMain = new System.Windows.Forms.SplitContainer();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.fileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.optionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.aboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.imageListTreeView = new System.Windows.Forms.ImageList(this.components);
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.startToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.stopToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.MetalBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.MetalDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.MetalTableAdapter();
            this.unitsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.unitsTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.UnitsTableAdapter();
            this.tableAdapterManager = new SharkNet2cs.SharkNetIIDataSetTableAdapters.TableAdapterManager();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.startAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addNewUnitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.stopAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.configurationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.numericUpDownTime = new System.Windows.Forms.NumericUpDown();
            this.checkBoxTime = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.timePickerEnd = new System.Windows.Forms.DateTimePicker();
            this.datePickerEnd = new System.Windows.Forms.DateTimePicker();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.timePickerStart = new System.Windows.Forms.DateTimePicker();
            this.datePickerStart = new System.Windows.Forms.DateTimePicker();
            this.EventsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.EventsDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.EventsTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.EventsTableAdapter();
            this.ParameterDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.toolStripStatusLabel2 = new System.Windows.Forms.ToolStripStatusLabel();
            this.paraReportViewer = new Microsoft.Reporting.WinForms.ReportViewer();
            this.ParameterBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.ParameterTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.ParameterTableAdapter();
            this.tabPage6 = new System.Windows.Forms.TabPage();
            this.IFSreportViewer = new Microsoft.Reporting.WinForms.ReportViewer();
            this.tabPage5 = new System.Windows.Forms.TabPage();
            this.paraUpdateBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.paraUpdateTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.ParaUpdateTableAdapter();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.checkBoxOther = new System.Windows.Forms.CheckBox();
            this.checkBoxError = new System.Windows.Forms.CheckBox();
            this.checkBoxParameter = new System.Windows.Forms.CheckBox();
            this.checkBoxPVS = new System.Windows.Forms.CheckBox();
            this.checkBoxProduct = new System.Windows.Forms.CheckBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.buttonParameters = new System.Windows.Forms.Button();
            this.buttonPassword = new System.Windows.Forms.Button();
            this.buttonIFS = new System.Windows.Forms.Button();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.buttonParaTransfer = new System.Windows.Forms.Button();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.comboBoxTime = new System.Windows.Forms.ComboBox();
            this.notifyIcon1 = new System.Windows.Forms.NotifyIcon(this.components);
            this.tableLayoutPanel5 = new System.Windows.Forms.TableLayoutPanel();
            this.label2 = new System.Windows.Forms.Label();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.groupBox6 = new System.Windows.Forms.GroupBox();
            this.button3 = new System.Windows.Forms.Button();
            this.button7 = new System.Windows.Forms.Button();
            this.button8 = new System.Windows.Forms.Button();
            this.pictureBox3 = new System.Windows.Forms.PictureBox();
            this.pictureBox4 = new System.Windows.Forms.PictureBox();
            this.pictureBoxSchedule = new System.Windows.Forms.PictureBox();
            this.labelConnections = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.pictureBoxAllMetal = new System.Windows.Forms.PictureBox();
            this.checkBoxActions = new System.Windows.Forms.CheckBox();
            this.tabPage7 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.pictureBoxS2Screen = new System.Windows.Forms.PictureBox();
            this.toolStripStatusLabel3 = new System.Windows.Forms.ToolStripStatusLabel();
            this.productCountBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productCountTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.ProductCountTableAdapter();
            this.labelGreen = new System.Windows.Forms.Label();
            this.labelGray = new System.Windows.Forms.Label();
            this.labelRed = new System.Windows.Forms.Label();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.configureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStrip3 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.exitToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.restoreToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel();
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.dataGridView2 = new System.Windows.Forms.DataGridView();
            this.label1 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.testToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exitToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.optionsToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.configurationToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.aboutToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripStatusLabel4 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel5 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel6 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
            this.toolStrip2Buttons = new System.Windows.Forms.ToolStrip();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton3 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton4 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.checkBoxAllUnits = new System.Windows.Forms.CheckBox();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton5 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton6 = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton7 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton8 = new System.Windows.Forms.ToolStripButton();
            this.combiDataSet = new SharkNet2cs.CombiParamDataSet();
            this.combiBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.combiParamTableAdapter = new SharkNet2cs.CombiParamDataSetTableAdapters.CombiParamTableAdapter();
            this.SharkNetIIDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.labelNoRemote = new System.Windows.Forms.Label();
            this.optionsNewUnitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.listViewMetalReport = new System.Windows.Forms.ListView();
            this.panel1 = new System.Windows.Forms.Panel();
            this.button1 = new System.Windows.Forms.Button();
            this.labelMetal = new System.Windows.Forms.Label();
            this.listView2 = new System.Windows.Forms.ListView();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.zedGraphControl1 = new ZedGraph.ZedGraphControl();
            this.button2 = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.button9 = new System.Windows.Forms.Button();
            this.listView3 = new System.Windows.Forms.ListView();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.button10 = new System.Windows.Forms.Button();
            this.label8 = new System.Windows.Forms.Label();
            this.listView4 = new System.Windows.Forms.ListView();
            this.columnHeader12 = new System.Windows.Forms.ColumnHeader();
            this.contextMenuListView = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
            this.labelOrange = new System.Windows.Forms.Label();
            this.labelBlue = new System.Windows.Forms.Label();
            this.labelPurple = new System.Windows.Forms.Label();
            this.eventReportViewer = new Microsoft.Reporting.WinForms.ReportViewer();
            this.metalReportViewer = new Microsoft.Reporting.WinForms.ReportViewer();
            this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
            this.toolTipProduct = new System.Windows.Forms.ToolTip(this.components);
            this.checkBoxMetal = new System.Windows.Forms.CheckBox();
            this.updateShark2ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.columnHeader13 = new System.Windows.Forms.ColumnHeader();
            this.metalBindingSource1 = new System.Windows.Forms.BindingSource(this.components);
            this.button4 = new System.Windows.Forms.Button();
            this.button5 = new System.Windows.Forms.Button();
            this.toolTipButtons = new System.Windows.Forms.ToolTip(this.components);
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.tableLayoutPanel7 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox7 = new System.Windows.Forms.GroupBox();
            this.button6 = new System.Windows.Forms.Button();
            this.timerIFSPrint = new System.Windows.Forms.Timer(this.components);
            this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
            this.resetAllMetalCountersToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetAllProductCountersToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.resetMetalCounterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetProductCounterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
            this.databaseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.backupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.newToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.numericUpFilterAmpMV = new System.Windows.Forms.NumericUpDown();
            this.timerReportUpdate = new System.Windows.Forms.Timer(this.components);
            this.restoreToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator10 = new System.Windows.Forms.ToolStripSeparator();
            this.tabPage8 = new System.Windows.Forms.TabPage();
            this.dataGridViewCW = new System.Windows.Forms.DataGridView();
            this.cWDataSet = new SharkNet2cs.CWDataSet();
            this.productWeightsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productWeightsTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.ProductWeightsTableAdapter();
            this.tableLayoutPanel8 = new System.Windows.Forms.TableLayoutPanel();
            this.zedGraphControlCW1 = new ZedGraph.ZedGraphControl();
            this.zedGraphControlCW2 = new ZedGraph.ZedGraphControl();
            this.tabControlCW = new System.Windows.Forms.TabControl();
            this.tabPageBatches = new System.Windows.Forms.TabPage();
            this.tabPageWeights = new System.Windows.Forms.TabPage();
            this.batchesBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.batchesTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.BatchesTableAdapter();
            this.tabPageOverview = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel9 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBox8 = new System.Windows.Forms.GroupBox();
            this.listViewCW = new System.Windows.Forms.ListView();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader14 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader15 = new System.Windows.Forms.ColumnHeader();
            this.buttonStartNewBatch = new System.Windows.Forms.Button();
            this.printDocument1 = new System.Drawing.Printing.PrintDocument();
            this.button11 = new System.Windows.Forms.Button();
            this.button12 = new System.Windows.Forms.Button();
            this.tabPage9 = new System.Windows.Forms.TabPage();
            this.listViewXrayEvents = new System.Windows.Forms.ListView();
            this.columnHeader16 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader17 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader18 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader19 = new System.Windows.Forms.ColumnHeader();
            this.tableLayoutPanel11 = new System.Windows.Forms.TableLayoutPanel();
            this.labelXrayEvents = new System.Windows.Forms.Label();
            this.listView6 = new System.Windows.Forms.ListView();
            this.columnHeaderID = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDate = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderTime = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDesc = new System.Windows.Forms.ColumnHeader();
            this.labelContaminations = new System.Windows.Forms.Label();
            this.labelXrayOnOff = new System.Windows.Forms.Label();
            this.tabPage10 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel12 = new System.Windows.Forms.TableLayoutPanel();
            this.listView7 = new System.Windows.Forms.ListView();
            this.columnHeader24 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader25 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader26 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader28 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader27 = new System.Windows.Forms.ColumnHeader();
            this.listView8 = new System.Windows.Forms.ListView();
            this.columnHeader29 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader30 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader31 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader32 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader33 = new System.Windows.Forms.ColumnHeader();
            this.pictureBoxXray = new System.Windows.Forms.PictureBox();
            this.columnHeaderContam = new System.Windows.Forms.ColumnHeader();
            this.numericUpDown1 = new System.Windows.Forms.NumericUpDown();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.label10 = new System.Windows.Forms.Label();
            this.zedGraphControlTA = new ZedGraph.ZedGraphControl();
            this.tabPage11 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel13 = new System.Windows.Forms.TableLayoutPanel();
            this.productGroupsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productGroupsTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.ProductGroupsTableAdapter();
            this.productNamesBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productNamesTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.ProductNamesTableAdapter();
            this.productMapBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productMapTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.ProductMapTableAdapter();
            this.groupBoxPN = new System.Windows.Forms.GroupBox();
            this.listView9 = new System.Windows.Forms.ListView();
            this.columnHeader35 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader36 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader37 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader38 = new System.Windows.Forms.ColumnHeader();
            this.label12 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.comboBoxProducts = new System.Windows.Forms.ComboBox();
            this.buttonAssign = new System.Windows.Forms.Button();
            this.numericUpDownPNr = new System.Windows.Forms.NumericUpDown();
            this.productViewBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productViewTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.ProductViewTableAdapter();
            this.tableLayoutPanel14 = new System.Windows.Forms.TableLayoutPanel();
            this.treeView2 = new System.Windows.Forms.TreeView();
            this.contextMenuStripGroups = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripProducts = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.deleteGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripRoot = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addNewGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteProductToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStripProductAssignments = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.removeAssignmentToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.numericUpDown2 = new System.Windows.Forms.NumericUpDown();
            this.checkBox2 = new System.Windows.Forms.CheckBox();
            this.label13 = new System.Windows.Forms.Label();
            this.labelRejectedProducts = new System.Windows.Forms.Label();
            this.tabPage12 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel15 = new System.Windows.Forms.TableLayoutPanel();
            this.reportViewerXrayImage = new Microsoft.Reporting.WinForms.ReportViewer();
            this.contextMenuXray = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.showRejectReportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabPage13 = new System.Windows.Forms.TabPage();
            this.xrayIFSreportViewer = new Microsoft.Reporting.WinForms.ReportViewer();
            this.tableLayoutPanel16 = new System.Windows.Forms.TableLayoutPanel();
            this.tabPage14 = new System.Windows.Forms.TabPage();
            this.reportViewerWideXray = new Microsoft.Reporting.WinForms.ReportViewer();
            this.XrayWidePositionsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.textBoxProdName = new System.Windows.Forms.TextBox();
            this.productListViewBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.productListViewTableAdapter = new SharkNet2cs.CWDataSetTableAdapters.ProductListViewTableAdapter();
            this.tableAdapterManager1 = new SharkNet2cs.CWDataSetTableAdapters.TableAdapterManager();
            this.labelAssignedProducts = new System.Windows.Forms.Label();
            this.button13 = new System.Windows.Forms.Button();
            this.buttonParaLoad = new System.Windows.Forms.Button();
            this.buttonParaSave = new System.Windows.Forms.Button();
            this.panel3 = new System.Windows.Forms.Panel();
            this.pictureBox5 = new System.Windows.Forms.PictureBox();
            this.tabPage15 = new System.Windows.Forms.TabPage();
            this.reportViewerCombiTU = new Microsoft.Reporting.WinForms.ReportViewer();
            this.columnHeader20 = new System.Windows.Forms.ColumnHeader();
            this.presetProductNamesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.resetSHARK2ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutPanel10 = new System.Windows.Forms.TableLayoutPanel();
            this.buttonSaveWeights = new System.Windows.Forms.Button();
            this.numericUpDownFilterMetalProduct = new System.Windows.Forms.NumericUpDown();
            this.checkBoxFilterMetalProduct = new System.Windows.Forms.CheckBox();
            this.richTextBox2 = new System.Windows.Forms.RichTextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.toolStripSeparator11 = new System.Windows.Forms.ToolStripSeparator();
            this.sizeInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.timerDBCheck = new System.Windows.Forms.Timer(this.components);
            this.diagnosticsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.createZIPToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.paramSheetTableAdapter1 = new SharkNet2cs.SharkNetIIDataSetTableAdapters.ParamSheetTableAdapter();
            this.paramSheetBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.paramSheetDataSet = new SharkNet2cs.paramSheetDataSet();
            this.paramSheetTableAdapter = new SharkNet2cs.paramSheetDataSetTableAdapters.ParamSheetTableAdapter();
            this.columnHeader21 = new System.Windows.Forms.ColumnHeader();
            this.timerDateTimePicker = new System.Windows.Forms.Timer(this.components);
            this.label15 = new System.Windows.Forms.Label();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.metalEventBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.metalEventTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.MetalEventTableAdapter();
            this.productListViewTableAdapter1 = new SharkNet2cs.CWDataSetTableAdapters.ProductListViewTableAdapter();
            this.tableLayoutPanel17 = new System.Windows.Forms.TableLayoutPanel();
            this.button14 = new System.Windows.Forms.Button();
            this.richTextBoxBatch = new RichTextBoxPrintCtrl.RichTextBoxPrintCtrl();
            this.buttonSaveBatch = new System.Windows.Forms.Button();
            this.buttonPrintBatch = new System.Windows.Forms.Button();
            this.checkBoxBatchReport = new System.Windows.Forms.CheckBox();
            this.buttonExportBatches = new System.Windows.Forms.Button();
            this.checkBoxDisplayHold = new System.Windows.Forms.CheckBox();
            this.listViewBatches = new System.Windows.Forms.ListView();
            this.columnHeaderBatchIndex = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDateTimeStart = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDateTimeEnd = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderProductNr = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderBatchSize = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderUnitNr = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderProductName = new System.Windows.Forms.ColumnHeader();
            this.DataGridViewColumnDateTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnBatchNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnNumberProduct = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightProduct = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnGradeProduct = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightPass = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightAvg = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightTare = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightTU2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightTU1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightTO1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnWeightTO2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnCountTotal = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnCountPass = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnCountUnder = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnCountOver = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnCountMetal = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DataGridViewColumnCountInvalid = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.checkBoxLoggingInFile = new System.Windows.Forms.CheckBox();
            this.timerMemoryLog = new System.Windows.Forms.Timer(this.components);
            this.dataGridViewTextBoxColumn13 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn14 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn15 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn17 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn18 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn16 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.UnitActive = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DiagnosticActiv = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DatabaseName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.MetalCounter = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.TotalCounter = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ExText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.SQLEx = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.productNameTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.ProductNameTableAdapter();
            this.combiParamTableAdapter1 = new SharkNet2cs.CombiParamDataSetTableAdapters.CombiParamTableAdapter();
            this.timerParamSheet = new System.Windows.Forms.Timer(this.components);
            this.tableLayoutPanelOverviewActions = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelParametersButtons = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel18 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel19 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel20 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel21 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel23 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel22 = new System.Windows.Forms.TableLayoutPanel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.timerReportTask = new System.Windows.Forms.Timer(this.components);
            this.reportWizardToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabPage16 = new System.Windows.Forms.TabPage();
            this.reportViewer1 = new Microsoft.Reporting.WinForms.ReportViewer();
            this.metalStatisticsTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.MetalStatisticsTableAdapter();
            this.MetalStatisticsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.metalStatisticsTableAdapter1 = new SharkNet2cs.SharkNetIIDataSetTableAdapters.MetalStatisticsTableAdapter();
            this.MetalStatisticDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalStatistic2DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalStatistics2BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.MetalStatisticAmpDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalStatisticAmp2DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalStatisticAmpBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.MetalStatisticAmp2BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.MetalStatisticAmp3DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalStatisticAmp4DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.MetalStatisticAmp3BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.MetalStatisticAmp4BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.eventsPVSStatisticsTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.EventsPVSStatisticsTableAdapter();
            this.EventsPVSStatisticsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.EventsPVSDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.EventsPVS2DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.EventsPVS2BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.eventStandbyStatisticsTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.EventStandbyStatisticsTableAdapter();
            this.combiParamTableAdapter2 = new SharkNet2cs.CombiParamDataSetTableAdapters.CombiParamTableAdapter();
            this.EventStandbyStatisticsDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.EventStandbyStatisticsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.EventStandbyStatistics2DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.EventStandbyStatistics2BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.EventStandbyStatistics3DataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.EventStandbyStatistics3BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.metalProductStatisticsTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.MetalProductStatisticsTableAdapter();
            this.metalProductStatisticsBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.metalProductStatisticsDataSet = new SharkNet2cs.SharkNetIIDataSet();
            this.sHARKNET2DataSet = new SharkNet2cs.SHARKNET2DataSet();
            this.tableLayoutPanel24 = new System.Windows.Forms.TableLayoutPanel();
            this.label4 = new System.Windows.Forms.Label();
            this.dateTimePickerStatisticsProdFilter = new System.Windows.Forms.DateTimePicker();
            this.numericUpDownStatisticsProdFilter = new System.Windows.Forms.NumericUpDown();
            this.label5 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.tabPage17 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel25 = new System.Windows.Forms.TableLayoutPanel();
            this.label16 = new System.Windows.Forms.Label();
            this.numericUpDown3 = new System.Windows.Forms.NumericUpDown();
            this.checkBox3 = new System.Windows.Forms.CheckBox();
            this.checkBoxIFSProdFilter = new System.Windows.Forms.CheckBox();
            this.numericUpDownIFSProdFilter = new System.Windows.Forms.NumericUpDown();
            this.label14 = new System.Windows.Forms.Label();
            this.productInfoTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.ProductInfoTableAdapter();
            this.groupBoxFilterMetal = new System.Windows.Forms.GroupBox();
            this.groupBoxEventsFilter = new System.Windows.Forms.GroupBox();
            this.groupBoxIFSFilter = new System.Windows.Forms.GroupBox();
            this.groupBoxStatisticsFilter = new System.Windows.Forms.GroupBox();
            this.timerDBCountOpSys = new System.Windows.Forms.Timer(this.components);
            this.timerDBOpSys = new System.Windows.Forms.Timer(this.components);
            this.unitStateTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.UnitStateTableAdapter();
            this.UnitStateDataSet1 = new SharkNet2cs.SharkNetIIDataSet();
            this.UnitStateDataSet2 = new SharkNet2cs.SharkNetIIDataSet();
            this.UnitStateDataSet3 = new SharkNet2cs.SharkNetIIDataSet();
            this.UnitState1BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.UnitState2BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.UnitState3BindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader22 = new System.Windows.Forms.ColumnHeader();
            this.listView5 = new System.Windows.Forms.ListView();
            this.columnHeader23 = new System.Windows.Forms.ColumnHeader();
            this.listView10 = new System.Windows.Forms.ListView();
            this.columnHeader34 = new System.Windows.Forms.ColumnHeader();
            this.openDatabaseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.timerViewer = new System.Windows.Forms.Timer(this.components);
            this.buttonReprintMetalLabels = new System.Windows.Forms.Button();
            this.labelBoardIDMetal = new System.Windows.Forms.Label();
            this.numericUpDownBoardIDMetal = new System.Windows.Forms.NumericUpDown();
            this.groupBoxPrintLabel = new System.Windows.Forms.GroupBox();
            this.chart1 = new System.Windows.Forms.DataVisualization.Charting.Chart();
            this.columnHeader39 = new System.Windows.Forms.ColumnHeader();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.switchToExternalDatabaseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.unitOpStateTableAdapter = new SharkNet2cs.SharkNetIIDataSetTableAdapters.UnitOpStateTableAdapter();
            this.tableLayoutPanel26 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxStatisticsProdFilter = new System.Windows.Forms.CheckBox();
            this.dateTimePickerStatisticsProdFilterTime = new System.Windows.Forms.DateTimePicker();
            this.timerMonitorScrolling = new System.Windows.Forms.Timer(this.components);
            this.tableLayoutPanel27 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel28 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel30 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel29 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel31 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel32 = new System.Windows.Forms.TableLayoutPanel();
            this.EventsBindingSource2 = new System.Windows.Forms.BindingSource(this.components);
            this.MetalDataSet2 = new SharkNet2cs.SharkNetIIDataSet();
            this.devicesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.loadToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.saveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripContainer1.BottomToolStripPanel.SuspendLayout();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.toolStrip1Menu.SuspendLayout();
            this.toolStrip2Buttons.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerMain)).BeginInit();
            this.splitContainerMain.Panel1.SuspendLayout();
            this.splitContainerMain.Panel2.SuspendLayout();
            this.splitContainerMain.SuspendLayout();
            this.tableLayoutPanel14.SuspendLayout();
            this.panel4.SuspendLayout();
            this.tableLayoutPanelOverviewActions.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownTime)).BeginInit();
            this.tableLayoutPanel7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox4)).BeginInit();
            this.groupBox4.SuspendLayout();
            this.groupBox6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSchedule)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAllMetal)).BeginInit();
            this.tableLayoutPanel5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.tabPage2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.tableLayoutPanel28.SuspendLayout();
            this.groupBoxFilterMetal.SuspendLayout();
            this.tableLayoutPanel29.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpFilterAmpMV)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownFilterMetalProduct)).BeginInit();
            this.groupBoxPrintLabel.SuspendLayout();
            this.tableLayoutPanel32.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownBoardIDMetal)).BeginInit();
            this.tableLayoutPanel18.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.panel2.SuspendLayout();
            this.tableLayoutPanel30.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.tableLayoutPanel31.SuspendLayout();
            this.groupBoxEventsFilter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown3)).BeginInit();
            this.tableLayoutPanel19.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.tableLayoutPanelParametersButtons.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.tabPage5.SuspendLayout();
            this.tableLayoutPanel6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).BeginInit();
            this.tabPage6.SuspendLayout();
            this.groupBoxIFSFilter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownIFSProdFilter)).BeginInit();
            this.tabPage7.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxS2Screen)).BeginInit();
            this.tabPage8.SuspendLayout();
            this.tabControlCW.SuspendLayout();
            this.tabPageOverview.SuspendLayout();
            this.tableLayoutPanel9.SuspendLayout();
            this.groupBox8.SuspendLayout();
            this.tableLayoutPanel10.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).BeginInit();
            this.tabPageBatches.SuspendLayout();
            this.tableLayoutPanel17.SuspendLayout();
            this.tableLayoutPanel20.SuspendLayout();
            this.tableLayoutPanel21.SuspendLayout();
            this.tabPageWeights.SuspendLayout();
            this.tableLayoutPanel8.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewCW)).BeginInit();
            this.tabPage9.SuspendLayout();
            this.tableLayoutPanel11.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox5)).BeginInit();
            this.tabPage10.SuspendLayout();
            this.tableLayoutPanel12.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxXray)).BeginInit();
            this.tabPage11.SuspendLayout();
            this.tableLayoutPanel13.SuspendLayout();
            this.groupBoxPN.SuspendLayout();
            this.tableLayoutPanel22.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPNr)).BeginInit();
            this.tableLayoutPanel23.SuspendLayout();
            this.tabPage12.SuspendLayout();
            this.tableLayoutPanel15.SuspendLayout();
            this.tabPage13.SuspendLayout();
            this.tableLayoutPanel16.SuspendLayout();
            this.tabPage14.SuspendLayout();
            this.tabPage15.SuspendLayout();
            this.tabPage16.SuspendLayout();
            this.tableLayoutPanel24.SuspendLayout();
            this.groupBoxStatisticsFilter.SuspendLayout();
            this.tableLayoutPanel26.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownStatisticsProdFilter)).BeginInit();
            this.tabPage17.SuspendLayout();
            this.tableLayoutPanel25.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).BeginInit();
            this.tableLayoutPanel27.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.contextMenuStrip2.SuspendLayout();
            this.contextMenuStrip3.SuspendLayout();
            this.contextMenuListView.SuspendLayout();
            this.contextMenuStripGroups.SuspendLayout();
            this.contextMenuStripProducts.SuspendLayout();
            this.contextMenuStripRoot.SuspendLayout();
            this.contextMenuStripProductAssignments.SuspendLayout();
            this.contextMenuXray.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.MetalBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.unitsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParameterDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParameterBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.paraUpdateBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productCountBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.combiDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.combiBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SharkNetIIDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalBindingSource1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cWDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productWeightsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.batchesBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productGroupsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productNamesBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productMapBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productViewBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.XrayWidePositionsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.productListViewBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.paramSheetBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.paramSheetDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalEventBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatistic2DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatistics2BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmpDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp2DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmpBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp2BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp3DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp4DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp3BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp4BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVSStatisticsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVSDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVS2DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVS2BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatisticsDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatisticsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics2DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics2BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics3DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics3BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalProductStatisticsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalProductStatisticsDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.sHARKNET2DataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitStateDataSet1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitStateDataSet2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitStateDataSet3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitState1BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitState2BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitState3BindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsBindingSource2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalDataSet2)).BeginInit();
            this.SuspendLayout();
            // 
            // toolStripContainer1
            // 
            // 
            // toolStripContainer1.BottomToolStripPanel
            // 
            this.toolStripContainer1.BottomToolStripPanel.Controls.Add(this.statusStrip1);
            // 
            // toolStripContainer1.ContentPanel
            // 
            this.toolStripContainer1.ContentPanel.Controls.Add(this.splitContainerMain);
            this.toolStripContainer1.ContentPanel.Size = new System.Drawing.Size(1024, 617);
            this.toolStripContainer1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStripContainer1.Location = new System.Drawing.Point(0, 58);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.Size = new System.Drawing.Size(1024, 642);
            this.toolStripContainer1.TabIndex = 0;
            this.toolStripContainer1.Text = "toolStripContainer1";
            // 
            // toolStrip1Menu
            // 
            this.toolStrip1Menu.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStrip1Menu.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip1Menu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.fileToolStripMenuItem,
            this.optionsToolStripMenuItem,
            this.aboutToolStripMenuItem,
            this.testToolStripMenuItem});
            this.toolStrip1Menu.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1Menu.Name = "toolStrip1Menu";
            this.toolStrip1Menu.Size = new System.Drawing.Size(1024, 24);
            this.toolStrip1Menu.TabIndex = 0;
            this.toolStrip1Menu.Text = "menuStrip1";
            // 
            // toolStrip2Buttons
            // 
            this.toolStrip2Buttons.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStrip2Buttons.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip2Buttons.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButton1,
            this.toolStripButton8,
            this.toolStripButton2,
            this.toolStripSeparator3,
            this.toolStripButton3,
            this.toolStripButton4,
            this.toolStripSeparator4,
            this.toolStripButton6,
            this.toolStripButton7,
            this.toolStripButton5,
            this.toolStripSeparator5,
            this.toolStripLabel1});
            this.toolStrip2Buttons.Location = new System.Drawing.Point(0, 24);
            this.toolStrip2Buttons.Name = "toolStrip2Buttons";
            this.toolStrip2Buttons.Size = new System.Drawing.Size(1024, 25);
            this.toolStrip2Buttons.TabIndex = 1;
            this.toolStrip2Buttons.SizeChanged += new System.EventHandler(this.toolStrip2Buttons_SizeChanged);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel1,
            this.toolStripStatusLabel2,
            this.toolStripStatusLabel3,
            this.toolStripStatusLabel4,
            this.toolStripStatusLabel5,
            this.toolStripStatusLabel6});
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.TabIndex = 0;
            // 
            // splitContainerMain
            // 
            this.splitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainerMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerMain.Location = new System.Drawing.Point(0, 0);
            this.splitContainerMain.Name = "splitContainerMain";
            // 
            // splitContainerMain.Panel1
            // 
            this.splitContainerMain.Panel1.Controls.Add(this.tableLayoutPanel14);
            // 
            // splitContainerMain.Panel2
            // 
            this.splitContainerMain.Panel2.Controls.Add(this.tabControl1);
            this.splitContainerMain.Panel2.Controls.Add(this.panel4);
            this.splitContainerMain.Size = new System.Drawing.Size(1024, 627);
            this.splitContainerMain.SplitterDistance = 230;
            this.splitContainerMain.TabIndex = 0;
            // 
            // tableLayoutPanel14
            // 
            this.tableLayoutPanel14.ColumnCount = 1;
            this.tableLayoutPanel14.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel14.Controls.Add(this.treeView1, 0, 0);
            this.tableLayoutPanel14.Controls.Add(this.treeView2, 0, 1);
            this.tableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel14.Name = "tableLayoutPanel14";
            this.tableLayoutPanel14.RowCount = 2;
            this.tableLayoutPanel14.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel14.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel14.SetRowSpan(this.treeView1, 2);
            this.tableLayoutPanel14.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel14.TabIndex = 0;
            // 
            // treeView1
            // 
            this.treeView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeView1.HideSelection = false;
            this.treeView1.ContextMenuStrip = this.contextMenuStrip2;
            this.treeView1.ImageIndex = 0;
            this.treeView1.ImageList = this.imageListTreeView;
            this.treeView1.SelectedImageIndex = 0;
            this.treeView1.Name = "treeView1";
            this.treeView1.Size = new System.Drawing.Size(400, 300);
            this.treeView1.TabIndex = 0;
            this.treeView1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterSelect);
            this.treeView1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseDown);
            // 
            // treeView2
            // 
            this.treeView2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeView2.HideSelection = false;
            this.treeView2.ContextMenuStrip = this.contextMenuStripRoot;
            this.treeView2.LabelEdit = true;
            this.treeView2.Name = "treeView2";
            this.treeView2.Size = new System.Drawing.Size(400, 300);
            this.treeView2.TabIndex = 1;
            this.treeView2.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView2_AfterLabelEdit);
            this.treeView2.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView2_BeforeLabelEdit);
            this.treeView2.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeView2_MouseDown);
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.tableLayoutPanelOverviewActions);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(800, 100);
            this.panel4.TabIndex = 0;
            this.panel4.Paint += new System.Windows.Forms.PaintEventHandler(this.panel4_Paint);
            // 
            // tableLayoutPanelOverviewActions
            // 
            this.tableLayoutPanelOverviewActions.ColumnCount = 5;
            this.tableLayoutPanelOverviewActions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelOverviewActions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelOverviewActions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelOverviewActions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelOverviewActions.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelOverviewActions.Controls.Add(this.groupBox1, 0, 0);
            this.tableLayoutPanelOverviewActions.Controls.Add(this.groupBox2, 1, 0);
            this.tableLayoutPanelOverviewActions.Controls.Add(this.groupBox7, 2, 0);
            this.tableLayoutPanelOverviewActions.Controls.Add(this.tableLayoutPanel7, 3, 0);
            this.tableLayoutPanelOverviewActions.Controls.Add(this.pictureBox2, 4, 0);
            this.tableLayoutPanelOverviewActions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelOverviewActions.Name = "tableLayoutPanelOverviewActions";
            this.tableLayoutPanelOverviewActions.RowCount = 1;
            this.tableLayoutPanelOverviewActions.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelOverviewActions.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanelOverviewActions.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.timePickerStart);
            this.groupBox1.Controls.Add(this.datePickerStart);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(130, 70);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.Text = "Start";
            // 
            // datePickerStart
            // 
            this.datePickerStart.Dock = System.Windows.Forms.DockStyle.Top;
            this.datePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.datePickerStart.Name = "datePickerStart";
            this.datePickerStart.Size = new System.Drawing.Size(120, 20);
            this.datePickerStart.TabIndex = 0;
            this.datePickerStart.Enter += new System.EventHandler(this.datePickerStart_Enter);
            this.datePickerStart.Leave += new System.EventHandler(this.datePickerStart_Leave);
            this.datePickerStart.ValueChanged += new System.EventHandler(this.datePickerStart_ValueChanged);
            // 
            // timePickerStart
            // 
            this.timePickerStart.Dock = System.Windows.Forms.DockStyle.Top;
            this.timePickerStart.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.timePickerStart.Name = "timePickerStart";
            this.timePickerStart.Size = new System.Drawing.Size(120, 20);
            this.timePickerStart.TabIndex = 1;
            this.timePickerStart.ValueChanged += new System.EventHandler(this.timePickerStart_ValueChanged);
            this.timePickerStart.Enter += new System.EventHandler(this.datePickerStart_Enter);
            this.timePickerStart.Leave += new System.EventHandler(this.datePickerStart_Leave);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.timePickerEnd);
            this.groupBox2.Controls.Add(this.datePickerEnd);
            this.groupBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(130, 70);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.Text = "End";
            // 
            // datePickerEnd
            // 
            this.datePickerEnd.Dock = System.Windows.Forms.DockStyle.Top;
            this.datePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.datePickerEnd.Name = "datePickerEnd";
            this.datePickerEnd.Size = new System.Drawing.Size(120, 20);
            this.datePickerEnd.TabIndex = 0;
            this.datePickerEnd.ValueChanged += new System.EventHandler(this.datePickerEnd_ValueChanged);
            this.datePickerEnd.Enter += new System.EventHandler(this.datePickerStart_Enter);
            this.datePickerEnd.Leave += new System.EventHandler(this.datePickerStart_Leave);
            // 
            // timePickerEnd
            // 
            this.timePickerEnd.Dock = System.Windows.Forms.DockStyle.Top;
            this.timePickerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.timePickerEnd.Name = "timePickerEnd";
            this.timePickerEnd.Size = new System.Drawing.Size(120, 20);
            this.timePickerEnd.TabIndex = 1;
            this.timePickerEnd.ValueChanged += new System.EventHandler(this.timePickerEnd_ValueChanged);
            this.timePickerEnd.Enter += new System.EventHandler(this.datePickerStart_Enter);
            this.timePickerEnd.Leave += new System.EventHandler(this.datePickerStart_Leave);
            // 
            // groupBox7
            // 
            this.groupBox7.Controls.Add(this.comboBoxTime);
            this.groupBox7.Controls.Add(this.numericUpDownTime);
            this.groupBox7.Controls.Add(this.checkBoxTime);
            this.groupBox7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox7.Name = "groupBox7";
            this.groupBox7.Size = new System.Drawing.Size(130, 90);
            this.groupBox7.TabIndex = 2;
            this.groupBox7.Text = "Time range";
            // 
            // checkBoxTime
            // 
            this.checkBoxTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.checkBoxTime.AutoSize = true;
            this.checkBoxTime.Name = "checkBoxTime";
            this.checkBoxTime.Size = new System.Drawing.Size(80, 17);
            this.checkBoxTime.TabIndex = 0;
            this.checkBoxTime.Text = "Automatic";
            this.checkBoxTime.UseVisualStyleBackColor = true;
            this.checkBoxTime.CheckedChanged += new System.EventHandler(this.checkBoxTime_CheckedChanged);
            // 
            // numericUpDownTime
            // 
            this.numericUpDownTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.numericUpDownTime.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.numericUpDownTime.Name = "numericUpDownTime";
            this.numericUpDownTime.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownTime.TabIndex = 1;
            this.numericUpDownTime.ValueChanged += new System.EventHandler(this.numericUpDownTime_ValueChanged);
            // 
            // comboBoxTime
            // 
            this.comboBoxTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboBoxTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTime.FormattingEnabled = true;
            this.comboBoxTime.Items.AddRange(new object[] {
            "Minutes",
            "Hours",
            "Days",
            "Weeks"});
            this.comboBoxTime.Name = "comboBoxTime";
            this.comboBoxTime.Size = new System.Drawing.Size(100, 21);
            this.comboBoxTime.TabIndex = 2;
            this.comboBoxTime.SelectedIndexChanged += new System.EventHandler(this.comboBoxTime_SelectedIndexChanged);
            // 
            // tableLayoutPanel7
            // 
            this.tableLayoutPanel7.ColumnCount = 3;
            this.tableLayoutPanel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel7.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel7.Controls.Add(this.button6, 0, 0);
            this.tableLayoutPanel7.Controls.Add(this.button4, 1, 0);
            this.tableLayoutPanel7.Controls.Add(this.button5, 2, 0);
            this.tableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel7.AutoSize = true;
            this.tableLayoutPanel7.Name = "tableLayoutPanel7";
            this.tableLayoutPanel7.RowCount = 1;
            this.tableLayoutPanel7.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel7.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel7.TabIndex = 3;
            // 
            // button6
            // 
            this.button6.AutoSize = true;
            this.button6.Location = new System.Drawing.Point(3, 3);
            this.button6.Name = "button6";
            this.button6.Size = new System.Drawing.Size(100, 25);
            this.button6.TabIndex = 0;
            this.button6.Text = "Parameters";
            this.button6.UseVisualStyleBackColor = true;
            this.button6.Click += new System.EventHandler(this.button6_Click);
            // 
            // button4
            // 
            this.button4.AutoSize = true;
            this.button4.Location = new System.Drawing.Point(3, 3);
            this.button4.Name = "button4";
            this.button4.Size = new System.Drawing.Size(100, 25);
            this.button4.TabIndex = 1;
            this.button4.Text = "IFS";
            this.button4.UseVisualStyleBackColor = true;
            this.button4.Click += new System.EventHandler(this.button4_Click);
            // 
            // button5
            // 
            this.button5.AutoSize = true;
            this.button5.Location = new System.Drawing.Point(3, 3);
            this.button5.Name = "button5";
            this.button5.Size = new System.Drawing.Size(100, 25);
            this.button5.TabIndex = 2;
            this.button5.Text = "Lock";
            this.button5.UseVisualStyleBackColor = true;
            this.button5.Click += new System.EventHandler(this.button5_Click);
            // 
            // pictureBox2
            // 
            this.pictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox2.Location = new System.Drawing.Point(3, 3);
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.Size = new System.Drawing.Size(32, 32);
            this.pictureBox2.Click += new System.EventHandler(this.pictureBox2_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPage3);
            this.tabControl1.Controls.Add(this.tabPage4);
            this.tabControl1.Controls.Add(this.tabPage5);
            this.tabControl1.Controls.Add(this.tabPage6);
            this.tabControl1.Controls.Add(this.tabPage7);
            this.tabControl1.Controls.Add(this.tabPage8);
            this.tabControl1.Controls.Add(this.tabPage9);
            this.tabControl1.Controls.Add(this.tabPage10);
            this.tabControl1.Controls.Add(this.tabPage11);
            this.tabControl1.Controls.Add(this.tabPage12);
            this.tabControl1.Controls.Add(this.tabPage13);
            this.tabControl1.Controls.Add(this.tabPage14);
            this.tabControl1.Controls.Add(this.tabPage15);
            this.tabControl1.Controls.Add(this.tabPage16);
            this.tabControl1.Controls.Add(this.tabPage17);
            this.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(400, 300);
            this.tabControl1.TabIndex = 1;
            this.tabControl1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.tabControl1_KeyDown);
            this.tabControl1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tabControl1_KeyPress);
            this.tabControl1.Selected += new System.Windows.Forms.TabControlEventHandler(this.tabControl1_Selected);
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.tableLayoutPanel1);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Overview";
            this.tabPage1.UseVisualStyleBackColor = true;
            this.tabPage1.Click += new System.EventHandler(this.tabPage1_Click);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.pictureBoxSchedule, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.pictureBoxAllMetal, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel5, 0, 3);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 4;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 13;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.Controls.Add(this.labelConnections, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.label3, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.labelGreen, 2, 0);
            this.tableLayoutPanel2.Controls.Add(this.labelGray, 3, 0);
            this.tableLayoutPanel2.Controls.Add(this.labelRed, 4, 0);
            this.tableLayoutPanel2.Controls.Add(this.labelOrange, 5, 0);
            this.tableLayoutPanel2.Controls.Add(this.labelBlue, 6, 0);
            this.tableLayoutPanel2.Controls.Add(this.labelPurple, 7, 0);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox1, 8, 0);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox3, 9, 0);
            this.tableLayoutPanel2.Controls.Add(this.pictureBox4, 10, 0);
            this.tableLayoutPanel2.Controls.Add(this.groupBox4, 11, 0);
            this.tableLayoutPanel2.Controls.Add(this.groupBox6, 12, 0);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.AutoSize = true;
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel2.TabIndex = 0;
            // 
            // labelConnections
            // 
            this.labelConnections.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelConnections.AutoSize = true;
            this.labelConnections.Location = new System.Drawing.Point(3, 3);
            this.labelConnections.Name = "labelConnections";
            this.labelConnections.Size = new System.Drawing.Size(60, 13);
            this.labelConnections.Text = "";
            // 
            // label3
            // 
            this.label3.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(3, 3);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(60, 13);
            this.label3.Text = "Units:";
            // 
            // labelGreen
            // 
            this.labelGreen.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelGreen.AutoSize = true;
            this.labelGreen.BackColor = System.Drawing.Color.Green;
            this.labelGreen.Location = new System.Drawing.Point(3, 3);
            this.labelGreen.Name = "labelGreen";
            this.labelGreen.Size = new System.Drawing.Size(60, 13);
            this.labelGreen.Text = "Running";
            // 
            // labelGray
            // 
            this.labelGray.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelGray.AutoSize = true;
            this.labelGray.BackColor = System.Drawing.Color.Gray;
            this.labelGray.Location = new System.Drawing.Point(3, 3);
            this.labelGray.Name = "labelGray";
            this.labelGray.Size = new System.Drawing.Size(60, 13);
            this.labelGray.Text = "Off";
            // 
            // labelRed
            // 
            this.labelRed.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelRed.AutoSize = true;
            this.labelRed.BackColor = System.Drawing.Color.Red;
            this.labelRed.Location = new System.Drawing.Point(3, 3);
            this.labelRed.Name = "labelRed";
            this.labelRed.Size = new System.Drawing.Size(60, 13);
            this.labelRed.Text = "Error";
            // 
            // labelOrange
            // 
            this.labelOrange.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelOrange.AutoSize = true;
            this.labelOrange.BackColor = System.Drawing.Color.Orange;
            this.labelOrange.Location = new System.Drawing.Point(3, 3);
            this.labelOrange.Name = "labelOrange";
            this.labelOrange.Size = new System.Drawing.Size(60, 13);
            this.labelOrange.Text = "Stopped";
            // 
            // labelBlue
            // 
            this.labelBlue.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelBlue.AutoSize = true;
            this.labelBlue.BackColor = System.Drawing.Color.Blue;
            this.labelBlue.Location = new System.Drawing.Point(3, 3);
            this.labelBlue.Name = "labelBlue";
            this.labelBlue.Size = new System.Drawing.Size(60, 13);
            this.labelBlue.Text = "Teach";
            // 
            // labelPurple
            // 
            this.labelPurple.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelPurple.AutoSize = true;
            this.labelPurple.BackColor = System.Drawing.Color.Purple;
            this.labelPurple.Location = new System.Drawing.Point(3, 3);
            this.labelPurple.Name = "labelPurple";
            this.labelPurple.Size = new System.Drawing.Size(60, 13);
            this.labelPurple.Text = "Unknown";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Location = new System.Drawing.Point(3, 3);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(32, 32);
            this.pictureBox1.Click += new System.EventHandler(this.pictureBox1_Click);
            this.pictureBox1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.pictureBox1_MouseClick);
            // 
            // pictureBox3
            // 
            this.pictureBox3.Location = new System.Drawing.Point(3, 3);
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.Size = new System.Drawing.Size(32, 32);
            // 
            // pictureBox4
            // 
            this.pictureBox4.Location = new System.Drawing.Point(3, 3);
            this.pictureBox4.Name = "pictureBox4";
            this.pictureBox4.Size = new System.Drawing.Size(32, 32);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.buttonIFS);
            this.groupBox4.Controls.Add(this.buttonPassword);
            this.groupBox4.Controls.Add(this.buttonParameters);
            this.groupBox4.Location = new System.Drawing.Point(3, 3);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(320, 50);
            this.groupBox4.TabIndex = 0;
            this.groupBox4.Text = "Reports";
            // 
            // buttonParameters
            // 
            this.buttonParameters.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonParameters.AutoSize = true;
            this.buttonParameters.Name = "buttonParameters";
            this.buttonParameters.Size = new System.Drawing.Size(100, 25);
            this.buttonParameters.TabIndex = 0;
            this.buttonParameters.Text = "Parameters";
            this.buttonParameters.UseVisualStyleBackColor = true;
            // 
            // buttonPassword
            // 
            this.buttonPassword.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonPassword.AutoSize = true;
            this.buttonPassword.Name = "buttonPassword";
            this.buttonPassword.Size = new System.Drawing.Size(100, 25);
            this.buttonPassword.TabIndex = 1;
            this.buttonPassword.Text = "Password";
            this.buttonPassword.UseVisualStyleBackColor = true;
            // 
            // buttonIFS
            // 
            this.buttonIFS.Dock = System.Windows.Forms.DockStyle.Left;
            this.buttonIFS.AutoSize = true;
            this.buttonIFS.Name = "buttonIFS";
            this.buttonIFS.Size = new System.Drawing.Size(100, 25);
            this.buttonIFS.TabIndex = 2;
            this.buttonIFS.Text = "IFS";
            this.buttonIFS.UseVisualStyleBackColor = true;
            // 
            // groupBox6
            // 
            this.groupBox6.Controls.Add(this.button8);
            this.groupBox6.Controls.Add(this.button7);
            this.groupBox6.Controls.Add(this.button3);
            this.groupBox6.Location = new System.Drawing.Point(3, 3);
            this.groupBox6.Name = "groupBox6";
            this.groupBox6.Size = new System.Drawing.Size(320, 50);
            this.groupBox6.TabIndex = 1;
            this.groupBox6.Text = "Actions";
            // 
            // button3
            // 
            this.button3.Dock = System.Windows.Forms.DockStyle.Left;
            this.button3.AutoSize = true;
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(100, 25);
            this.button3.TabIndex = 0;
            this.button3.Text = "Start";
            this.button3.UseVisualStyleBackColor = true;
            // 
            // button7
            // 
            this.button7.Dock = System.Windows.Forms.DockStyle.Left;
            this.button7.AutoSize = true;
            this.button7.Name = "button7";
            this.button7.Size = new System.Drawing.Size(100, 25);
            this.button7.TabIndex = 1;
            this.button7.Text = "Stop";
            this.button7.UseVisualStyleBackColor = true;
            // 
            // button8
            // 
            this.button8.Dock = System.Windows.Forms.DockStyle.Left;
            this.button8.AutoSize = true;
            this.button8.Name = "button8";
            this.button8.Size = new System.Drawing.Size(100, 25);
            this.button8.TabIndex = 2;
            this.button8.Text = "Reset";
            this.button8.UseVisualStyleBackColor = true;
            // 
            // pictureBoxSchedule
            // 
            this.pictureBoxSchedule.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pictureBoxSchedule.BackColor = System.Drawing.Color.White;
            this.pictureBoxSchedule.Name = "pictureBoxSchedule";
            this.pictureBoxSchedule.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxSchedule.MouseEnter += new System.EventHandler(this.pictureBoxSchedule_MouseEnter);
            this.pictureBoxSchedule.MouseLeave += new System.EventHandler(this.pictureBoxSchedule_MouseLeave);
            this.pictureBoxSchedule.MouseMove += new System.Windows.Forms.MouseEventHandler(this.pictureBoxSchedule_MouseMove);
            this.pictureBoxSchedule.Paint += new System.Windows.Forms.PaintEventHandler(this.pictureBoxSchedule_Paint_1);
            // 
            // pictureBoxAllMetal
            // 
            this.pictureBoxAllMetal.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pictureBoxAllMetal.BackColor = System.Drawing.Color.White;
            this.pictureBoxAllMetal.Name = "pictureBoxAllMetal";
            this.pictureBoxAllMetal.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxAllMetal.Paint += new System.Windows.Forms.PaintEventHandler(this.pictureBoxAllMetal_Paint_1);
            // 
            // tableLayoutPanel5
            // 
            this.tableLayoutPanel5.ColumnCount = 1;
            this.tableLayoutPanel5.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel5.Controls.Add(this.dataGridView1, 0, 0);
            this.tableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            this.tableLayoutPanel5.RowCount = 1;
            this.tableLayoutPanel5.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel5.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel5.TabIndex = 1;
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn8,
            this.dataGridViewTextBoxColumn9,
            this.dataGridViewTextBoxColumn10,
            this.dataGridViewTextBoxColumn11,
            this.dataGridViewTextBoxColumn12});
            this.dataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.Size = new System.Drawing.Size(400, 300);
            this.dataGridView1.TabIndex = 0;
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.metalReportViewer);
            this.tabPage2.Controls.Add(this.tableLayoutPanel18);
            this.tabPage2.Controls.Add(this.panel1);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Metal";
            this.tabPage2.UseVisualStyleBackColor = true;
            this.tabPage2.Click += new System.EventHandler(this.tabPage2_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.tableLayoutPanel28);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(800, 80);
            this.panel1.TabIndex = 0;
            // 
            // tableLayoutPanel28
            // 
            this.tableLayoutPanel28.ColumnCount = 6;
            this.tableLayoutPanel28.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel28.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel28.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel28.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel28.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel28.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel28.Controls.Add(this.button1, 0, 0);
            this.tableLayoutPanel28.Controls.Add(this.button2, 1, 0);
            this.tableLayoutPanel28.Controls.Add(this.labelMetal, 2, 0);
            this.tableLayoutPanel28.Controls.Add(this.groupBoxFilterMetal, 3, 0);
            this.tableLayoutPanel28.Controls.Add(this.groupBoxPrintLabel, 4, 0);
            this.tableLayoutPanel28.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel28.Name = "tableLayoutPanel28";
            this.tableLayoutPanel28.RowCount = 1;
            this.tableLayoutPanel28.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel28.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel28.TabIndex = 0;
            // 
            // button1
            // 
            this.button1.AutoSize = true;
            this.button1.Location = new System.Drawing.Point(3, 3);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(100, 25);
            this.button1.TabIndex = 0;
            this.button1.Text = "Print";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // button2
            // 
            this.button2.AutoSize = true;
            this.button2.Location = new System.Drawing.Point(3, 3);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(100, 25);
            this.button2.TabIndex = 1;
            this.button2.Text = "Save";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button2_Click_1);
            // 
            // labelMetal
            // 
            this.labelMetal.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelMetal.AutoSize = true;
            this.labelMetal.Location = new System.Drawing.Point(3, 3);
            this.labelMetal.Name = "labelMetal";
            this.labelMetal.Size = new System.Drawing.Size(60, 13);
            this.labelMetal.Text = "Metal events";
            this.labelMetal.Click += new System.EventHandler(this.labelMetal_Click);
            // 
            // groupBoxFilterMetal
            // 
            this.groupBoxFilterMetal.Controls.Add(this.tableLayoutPanel29);
            this.groupBoxFilterMetal.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxFilterMetal.Name = "groupBoxFilterMetal";
            this.groupBoxFilterMetal.Size = new System.Drawing.Size(330, 55);
            this.groupBoxFilterMetal.TabIndex = 2;
            this.groupBoxFilterMetal.Text = "Filter";
            // 
            // tableLayoutPanel29
            // 
            this.tableLayoutPanel29.ColumnCount = 4;
            this.tableLayoutPanel29.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel29.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel29.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel29.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel29.Controls.Add(this.numericUpFilterAmpMV, 0, 0);
            this.tableLayoutPanel29.Controls.Add(this.label2, 1, 0);
            this.tableLayoutPanel29.Controls.Add(this.checkBoxFilterMetalProduct, 2, 0);
            this.tableLayoutPanel29.Controls.Add(this.numericUpDownFilterMetalProduct, 3, 0);
            this.tableLayoutPanel29.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel29.Name = "tableLayoutPanel29";
            this.tableLayoutPanel29.RowCount = 1;
            this.tableLayoutPanel29.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel29.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel29.TabIndex = 0;
            // 
            // numericUpFilterAmpMV
            // 
            this.numericUpFilterAmpMV.Location = new System.Drawing.Point(3, 3);
            this.numericUpFilterAmpMV.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpFilterAmpMV.Name = "numericUpFilterAmpMV";
            this.numericUpFilterAmpMV.Size = new System.Drawing.Size(80, 20);
            this.numericUpFilterAmpMV.TabIndex = 0;
            this.numericUpFilterAmpMV.ValueChanged += new System.EventHandler(this.numericUpFilterAmpMV_ValueChanged);
            // 
            // label2
            // 
            this.label2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(3, 3);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(60, 13);
            this.label2.Text = "mV";
            // 
            // checkBoxFilterMetalProduct
            // 
            this.checkBoxFilterMetalProduct.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxFilterMetalProduct.AutoSize = true;
            this.checkBoxFilterMetalProduct.Location = new System.Drawing.Point(3, 3);
            this.checkBoxFilterMetalProduct.Name = "checkBoxFilterMetalProduct";
            this.checkBoxFilterMetalProduct.Size = new System.Drawing.Size(80, 17);
            this.checkBoxFilterMetalProduct.TabIndex = 1;
            this.checkBoxFilterMetalProduct.Text = "Product";
            this.checkBoxFilterMetalProduct.UseVisualStyleBackColor = true;
            this.checkBoxFilterMetalProduct.CheckedChanged += new System.EventHandler(this.checkBoxFilterMetalProduct_CheckedChanged);
            // 
            // numericUpDownFilterMetalProduct
            // 
            this.numericUpDownFilterMetalProduct.Location = new System.Drawing.Point(3, 3);
            this.numericUpDownFilterMetalProduct.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numericUpDownFilterMetalProduct.Name = "numericUpDownFilterMetalProduct";
            this.numericUpDownFilterMetalProduct.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownFilterMetalProduct.TabIndex = 2;
            this.numericUpDownFilterMetalProduct.ValueChanged += new System.EventHandler(this.numericUpDownFilterMetalProduct_ValueChanged);
            // 
            // groupBoxPrintLabel
            // 
            this.groupBoxPrintLabel.Controls.Add(this.tableLayoutPanel32);
            this.groupBoxPrintLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxPrintLabel.Name = "groupBoxPrintLabel";
            this.groupBoxPrintLabel.Size = new System.Drawing.Size(300, 55);
            this.groupBoxPrintLabel.TabIndex = 3;
            this.groupBoxPrintLabel.Text = "Label print";
            // 
            // tableLayoutPanel32
            // 
            this.tableLayoutPanel32.ColumnCount = 3;
            this.tableLayoutPanel32.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel32.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel32.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel32.Controls.Add(this.labelBoardIDMetal, 0, 0);
            this.tableLayoutPanel32.Controls.Add(this.numericUpDownBoardIDMetal, 1, 0);
            this.tableLayoutPanel32.Controls.Add(this.buttonReprintMetalLabels, 2, 0);
            this.tableLayoutPanel32.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel32.Name = "tableLayoutPanel32";
            this.tableLayoutPanel32.RowCount = 1;
            this.tableLayoutPanel32.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel32.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel32.TabIndex = 0;
            // 
            // labelBoardIDMetal
            // 
            this.labelBoardIDMetal.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelBoardIDMetal.AutoSize = true;
            this.labelBoardIDMetal.Location = new System.Drawing.Point(3, 3);
            this.labelBoardIDMetal.Name = "labelBoardIDMetal";
            this.labelBoardIDMetal.Size = new System.Drawing.Size(60, 13);
            this.labelBoardIDMetal.Text = "Board ID";
            // 
            // numericUpDownBoardIDMetal
            // 
            this.numericUpDownBoardIDMetal.Location = new System.Drawing.Point(3, 3);
            this.numericUpDownBoardIDMetal.Maximum = new decimal(new int[] {
            2147483647,
            0,
            0,
            0});
            this.numericUpDownBoardIDMetal.Name = "numericUpDownBoardIDMetal";
            this.numericUpDownBoardIDMetal.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownBoardIDMetal.TabIndex = 0;
            // 
            // buttonReprintMetalLabels
            // 
            this.buttonReprintMetalLabels.AutoSize = true;
            this.buttonReprintMetalLabels.Location = new System.Drawing.Point(3, 3);
            this.buttonReprintMetalLabels.Name = "buttonReprintMetalLabels";
            this.buttonReprintMetalLabels.Size = new System.Drawing.Size(100, 25);
            this.buttonReprintMetalLabels.TabIndex = 1;
            this.buttonReprintMetalLabels.Text = "Reprint labels";
            this.buttonReprintMetalLabels.UseVisualStyleBackColor = true;
            this.buttonReprintMetalLabels.Click += new System.EventHandler(this.buttonReprintMetalLabels_Click);
            // 
            // tableLayoutPanel18
            // 
            this.tableLayoutPanel18.ColumnCount = 1;
            this.tableLayoutPanel18.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel18.Controls.Add(this.zedGraphControl1, 0, 0);
            this.tableLayoutPanel18.Controls.Add(this.listView2, 0, 1);
            this.tableLayoutPanel18.Controls.Add(this.listViewMetalReport, 0, 2);
            this.tableLayoutPanel18.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel18.Name = "tableLayoutPanel18";
            this.tableLayoutPanel18.RowCount = 3;
            this.tableLayoutPanel18.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35F));
            this.tableLayoutPanel18.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45F));
            this.tableLayoutPanel18.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel18.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel18.TabIndex = 1;
            // 
            // zedGraphControl1
            // 
            this.zedGraphControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.zedGraphControl1.Name = "zedGraphControl1";
            this.zedGraphControl1.Size = new System.Drawing.Size(400, 300);
            this.zedGraphControl1.TabIndex = 0;
            // 
            // listView2
            // 
            this.listView2.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader11,
            this.columnHeader13,
            this.columnHeader20,
            this.columnHeader21,
            this.columnHeader1});
            this.listView2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView2.FullRowSelect = true;
            this.listView2.HideSelection = false;
            this.listView2.Name = "listView2";
            this.listView2.Size = new System.Drawing.Size(400, 300);
            this.listView2.TabIndex = 1;
            this.listView2.UseCompatibleStateImageBehavior = false;
            this.listView2.View = System.Windows.Forms.View.Details;
            this.listView2.ColumnWidthChanging += new System.Windows.Forms.ColumnWidthChangingEventHandler(this.listView2_ColumnWidthChanging);
            this.listView2.MouseClick += new System.Windows.Forms.MouseEventHandler(this.listView2_MouseClick);
            this.listView2.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listView2_MouseDoubleClick);
            this.listView2.MouseEnter += new System.EventHandler(this.listView2_MouseEnter);
            this.listView2.MouseLeave += new System.EventHandler(this.listView2_MouseLeave);
            this.listView2.Resize += new System.EventHandler(this.listView2_Resize);
            this.listView2.SelectedIndexChanged += new System.EventHandler(this.listView2_SelectedIndexChanged);
            // 
            // listViewMetalReport
            // 
            this.listViewMetalReport.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewMetalReport.FullRowSelect = true;
            this.listViewMetalReport.HideSelection = false;
            this.listViewMetalReport.Name = "listViewMetalReport";
            this.listViewMetalReport.Size = new System.Drawing.Size(400, 300);
            this.listViewMetalReport.TabIndex = 2;
            this.listViewMetalReport.UseCompatibleStateImageBehavior = false;
            this.listViewMetalReport.View = System.Windows.Forms.View.Details;
            // 
            // metalReportViewer
            // 
            this.metalReportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.metalReportViewer.Name = "metalReportViewer";
            this.metalReportViewer.Size = new System.Drawing.Size(400, 300);
            this.metalReportViewer.TabIndex = 2;
            this.metalReportViewer.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.metalReportViewer_RenderingBegin);
            this.metalReportViewer.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.metalReportViewer_RenderingComplete);
            this.metalReportViewer.ReportRefresh += new System.ComponentModel.CancelEventHandler(this.metalReportViewer_ReportRefresh);
            this.metalReportViewer.StatusChanged += new System.EventHandler(this.metalReportViewer_StatusChanged);
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.eventReportViewer);
            this.tabPage3.Controls.Add(this.tableLayoutPanel19);
            this.tabPage3.Controls.Add(this.panel2);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage3.TabIndex = 2;
            this.tabPage3.Text = "Unit events";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.tableLayoutPanel30);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(800, 80);
            this.panel2.TabIndex = 0;
            // 
            // tableLayoutPanel30
            // 
            this.tableLayoutPanel30.ColumnCount = 6;
            this.tableLayoutPanel30.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel30.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel30.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel30.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel30.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel30.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel30.Controls.Add(this.button10, 0, 0);
            this.tableLayoutPanel30.Controls.Add(this.button9, 1, 0);
            this.tableLayoutPanel30.Controls.Add(this.label8, 2, 0);
            this.tableLayoutPanel30.Controls.Add(this.groupBox3, 3, 0);
            this.tableLayoutPanel30.Controls.Add(this.groupBoxEventsFilter, 4, 0);
            this.tableLayoutPanel30.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel30.Name = "tableLayoutPanel30";
            this.tableLayoutPanel30.RowCount = 1;
            this.tableLayoutPanel30.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel30.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel30.TabIndex = 0;
            // 
            // button10
            // 
            this.button10.AutoSize = true;
            this.button10.Location = new System.Drawing.Point(3, 3);
            this.button10.Name = "button10";
            this.button10.Size = new System.Drawing.Size(100, 25);
            this.button10.TabIndex = 0;
            this.button10.Text = "Print";
            this.button10.UseVisualStyleBackColor = true;
            this.button10.Click += new System.EventHandler(this.button10_Click);
            // 
            // button9
            // 
            this.button9.AutoSize = true;
            this.button9.Location = new System.Drawing.Point(3, 3);
            this.button9.Name = "button9";
            this.button9.Size = new System.Drawing.Size(100, 25);
            this.button9.TabIndex = 1;
            this.button9.Text = "Save";
            this.button9.UseVisualStyleBackColor = true;
            this.button9.Click += new System.EventHandler(this.button9_Click);
            // 
            // label8
            // 
            this.label8.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(3, 3);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(60, 13);
            this.label8.Text = "Unit events";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.tableLayoutPanel31);
            this.groupBox3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(330, 70);
            this.groupBox3.TabIndex = 2;
            this.groupBox3.Text = "Event filter";
            // 
            // tableLayoutPanel31
            // 
            this.tableLayoutPanel31.ColumnCount = 4;
            this.tableLayoutPanel31.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel31.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel31.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel31.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel31.Controls.Add(this.checkBoxMetal, 0, 0);
            this.tableLayoutPanel31.Controls.Add(this.checkBoxProduct, 1, 0);
            this.tableLayoutPanel31.Controls.Add(this.checkBoxParameter, 2, 0);
            this.tableLayoutPanel31.Controls.Add(this.checkBoxError, 3, 0);
            this.tableLayoutPanel31.Controls.Add(this.checkBoxPVS, 0, 1);
            this.tableLayoutPanel31.Controls.Add(this.checkBoxActions, 1, 1);
            this.tableLayoutPanel31.Controls.Add(this.checkBoxOther, 2, 1);
            this.tableLayoutPanel31.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel31.Name = "tableLayoutPanel31";
            this.tableLayoutPanel31.RowCount = 2;
            this.tableLayoutPanel31.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel31.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel31.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel31.TabIndex = 0;
            // 
            // checkBoxMetal
            // 
            this.checkBoxMetal.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxMetal.AutoSize = true;
            this.checkBoxMetal.Location = new System.Drawing.Point(3, 3);
            this.checkBoxMetal.Name = "checkBoxMetal";
            this.checkBoxMetal.Size = new System.Drawing.Size(80, 17);
            this.checkBoxMetal.TabIndex = 0;
            this.checkBoxMetal.Text = "Metal";
            this.checkBoxMetal.UseVisualStyleBackColor = true;
            this.checkBoxMetal.CheckedChanged += new System.EventHandler(this.checkBoxMetal_CheckedChanged);
            // 
            // checkBoxProduct
            // 
            this.checkBoxProduct.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxProduct.AutoSize = true;
            this.checkBoxProduct.Location = new System.Drawing.Point(3, 3);
            this.checkBoxProduct.Name = "checkBoxProduct";
            this.checkBoxProduct.Size = new System.Drawing.Size(80, 17);
            this.checkBoxProduct.TabIndex = 1;
            this.checkBoxProduct.Text = "Products";
            this.checkBoxProduct.UseVisualStyleBackColor = true;
            this.checkBoxProduct.CheckedChanged += new System.EventHandler(this.checkBoxProduct_CheckedChanged);
            // 
            // checkBoxParameter
            // 
            this.checkBoxParameter.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxParameter.AutoSize = true;
            this.checkBoxParameter.Location = new System.Drawing.Point(3, 3);
            this.checkBoxParameter.Name = "checkBoxParameter";
            this.checkBoxParameter.Size = new System.Drawing.Size(80, 17);
            this.checkBoxParameter.TabIndex = 2;
            this.checkBoxParameter.Text = "Parameters";
            this.checkBoxParameter.UseVisualStyleBackColor = true;
            this.checkBoxParameter.CheckedChanged += new System.EventHandler(this.checkBoxParameter_CheckedChanged);
            // 
            // checkBoxError
            // 
            this.checkBoxError.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxError.AutoSize = true;
            this.checkBoxError.Location = new System.Drawing.Point(3, 3);
            this.checkBoxError.Name = "checkBoxError";
            this.checkBoxError.Size = new System.Drawing.Size(80, 17);
            this.checkBoxError.TabIndex = 3;
            this.checkBoxError.Text = "Errors";
            this.checkBoxError.UseVisualStyleBackColor = true;
            this.checkBoxError.CheckedChanged += new System.EventHandler(this.checkBoxError_CheckedChanged);
            // 
            // checkBoxPVS
            // 
            this.checkBoxPVS.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxPVS.AutoSize = true;
            this.checkBoxPVS.Location = new System.Drawing.Point(3, 3);
            this.checkBoxPVS.Name = "checkBoxPVS";
            this.checkBoxPVS.Size = new System.Drawing.Size(80, 17);
            this.checkBoxPVS.TabIndex = 4;
            this.checkBoxPVS.Text = "PVS";
            this.checkBoxPVS.UseVisualStyleBackColor = true;
            this.checkBoxPVS.CheckedChanged += new System.EventHandler(this.checkBoxPVS_CheckedChanged);
            // 
            // checkBoxActions
            // 
            this.checkBoxActions.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxActions.AutoSize = true;
            this.checkBoxActions.Location = new System.Drawing.Point(3, 3);
            this.checkBoxActions.Name = "checkBoxActions";
            this.checkBoxActions.Size = new System.Drawing.Size(80, 17);
            this.checkBoxActions.TabIndex = 5;
            this.checkBoxActions.Text = "Actions";
            this.checkBoxActions.UseVisualStyleBackColor = true;
            this.checkBoxActions.CheckedChanged += new System.EventHandler(this.checkBoxActions_CheckedChanged);
            // 
            // checkBoxOther
            // 
            this.checkBoxOther.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxOther.AutoSize = true;
            this.checkBoxOther.Location = new System.Drawing.Point(3, 3);
            this.checkBoxOther.Name = "checkBoxOther";
            this.checkBoxOther.Size = new System.Drawing.Size(80, 17);
            this.checkBoxOther.TabIndex = 6;
            this.checkBoxOther.Text = "Other";
            this.checkBoxOther.UseVisualStyleBackColor = true;
            this.checkBoxOther.CheckedChanged += new System.EventHandler(this.checkBoxOther_CheckedChanged);
            // 
            // groupBoxEventsFilter
            // 
            this.groupBoxEventsFilter.Controls.Add(this.numericUpDown3);
            this.groupBoxEventsFilter.Controls.Add(this.checkBox3);
            this.groupBoxEventsFilter.Controls.Add(this.label16);
            this.groupBoxEventsFilter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxEventsFilter.Name = "groupBoxEventsFilter";
            this.groupBoxEventsFilter.Size = new System.Drawing.Size(250, 55);
            this.groupBoxEventsFilter.TabIndex = 3;
            this.groupBoxEventsFilter.Text = "Filter";
            // 
            // label16
            // 
            this.label16.Dock = System.Windows.Forms.DockStyle.Left;
            this.label16.AutoSize = true;
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(60, 13);
            this.label16.Text = "Product Nr.";
            this.label16.Click += new System.EventHandler(this.label16_Click);
            // 
            // checkBox3
            // 
            this.checkBox3.Dock = System.Windows.Forms.DockStyle.Left;
            this.checkBox3.AutoSize = true;
            this.checkBox3.Name = "checkBox3";
            this.checkBox3.Size = new System.Drawing.Size(80, 17);
            this.checkBox3.TabIndex = 0;
            this.checkBox3.Text = "Product";
            this.checkBox3.UseVisualStyleBackColor = true;
            this.checkBox3.CheckedChanged += new System.EventHandler(this.checkBox3_CheckedChanged);
            // 
            // numericUpDown3
            // 
            this.numericUpDown3.Dock = System.Windows.Forms.DockStyle.Left;
            this.numericUpDown3.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numericUpDown3.Name = "numericUpDown3";
            this.numericUpDown3.Size = new System.Drawing.Size(80, 20);
            this.numericUpDown3.TabIndex = 1;
            this.numericUpDown3.ValueChanged += new System.EventHandler(this.numericUpDown3_ValueChanged_1);
            // 
            // tableLayoutPanel19
            // 
            this.tableLayoutPanel19.ColumnCount = 1;
            this.tableLayoutPanel19.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel19.Controls.Add(this.listView3, 0, 0);
            this.tableLayoutPanel19.Controls.Add(this.listView4, 0, 1);
            this.tableLayoutPanel19.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel19.Name = "tableLayoutPanel19";
            this.tableLayoutPanel19.RowCount = 2;
            this.tableLayoutPanel19.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75F));
            this.tableLayoutPanel19.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25F));
            this.tableLayoutPanel19.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel19.TabIndex = 1;
            // 
            // listView3
            // 
            this.listView3.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9});
            this.listView3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView3.FullRowSelect = true;
            this.listView3.HideSelection = false;
            this.listView3.Name = "listView3";
            this.listView3.Size = new System.Drawing.Size(400, 300);
            this.listView3.TabIndex = 0;
            this.listView3.UseCompatibleStateImageBehavior = false;
            this.listView3.View = System.Windows.Forms.View.Details;
            this.listView3.MouseClick += new System.Windows.Forms.MouseEventHandler(this.listView3_MouseClick);
            this.listView3.MouseEnter += new System.EventHandler(this.listView3_MouseEnter);
            this.listView3.MouseLeave += new System.EventHandler(this.listView3_MouseLeave);
            this.listView3.Resize += new System.EventHandler(this.listView3_Resize);
            this.listView3.SelectedIndexChanged += new System.EventHandler(this.listView3_SelectedIndexChanged);
            // 
            // listView4
            // 
            this.listView4.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader12,
            this.columnHeader39});
            this.listView4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView4.FullRowSelect = true;
            this.listView4.HideSelection = false;
            this.listView4.Name = "listView4";
            this.listView4.Size = new System.Drawing.Size(400, 300);
            this.listView4.TabIndex = 1;
            this.listView4.UseCompatibleStateImageBehavior = false;
            this.listView4.View = System.Windows.Forms.View.Details;
            // 
            // eventReportViewer
            // 
            this.eventReportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.eventReportViewer.Name = "eventReportViewer";
            this.eventReportViewer.Size = new System.Drawing.Size(400, 300);
            this.eventReportViewer.TabIndex = 2;
            this.eventReportViewer.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.eventReportViewer_RenderingBegin);
            this.eventReportViewer.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.eventReportViewer_RenderingComplete);
            this.eventReportViewer.ReportRefresh += new System.ComponentModel.CancelEventHandler(this.eventReportViewer_ReportRefresh);
            this.eventReportViewer.StatusChanged += new System.EventHandler(this.eventReportViewer_StatusChanged);
            // 
            // tabPage4
            // 
            this.tabPage4.Controls.Add(this.tableLayoutPanel3);
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage4.TabIndex = 3;
            this.tabPage4.Text = "Parameters";
            this.tabPage4.UseVisualStyleBackColor = true;
            this.tabPage4.MouseClick += new System.Windows.Forms.MouseEventHandler(this.tabPage4_MouseClick);
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 2;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel3.Controls.Add(this.paraReportViewer, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.zedGraphControlTA, 0, 1);
            this.tableLayoutPanel3.Controls.Add(this.tableLayoutPanelParametersButtons, 1, 0);
            this.tableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 2;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 65F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35F));
            this.tableLayoutPanel3.SetRowSpan(this.tableLayoutPanelParametersButtons, 2);
            this.tableLayoutPanel3.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel3.TabIndex = 0;
            this.tableLayoutPanel3.Paint += new System.Windows.Forms.PaintEventHandler(this.tableLayoutPanel3_Paint);
            // 
            // paraReportViewer
            // 
            this.paraReportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.paraReportViewer.Name = "paraReportViewer";
            this.paraReportViewer.Size = new System.Drawing.Size(400, 300);
            this.paraReportViewer.TabIndex = 0;
            this.paraReportViewer.LocalReport.ReportEmbeddedResource = "SharkNet2cs.ParSheetReport-en.rdlc";
            this.paraReportViewer.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.paraReportViewer_RenderingBegin);
            this.paraReportViewer.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.paraReportViewer_RenderingComplete);
            this.paraReportViewer.ReportRefresh += new System.ComponentModel.CancelEventHandler(this.paraReportViewer_ReportRefresh);
            // 
            // zedGraphControlTA
            // 
            this.zedGraphControlTA.Dock = System.Windows.Forms.DockStyle.Fill;
            this.zedGraphControlTA.Name = "zedGraphControlTA";
            this.zedGraphControlTA.Size = new System.Drawing.Size(400, 300);
            this.zedGraphControlTA.TabIndex = 1;
            // 
            // tableLayoutPanelParametersButtons
            // 
            this.tableLayoutPanelParametersButtons.ColumnCount = 1;
            this.tableLayoutPanelParametersButtons.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelParametersButtons.Controls.Add(this.groupBox5, 0, 0);
            this.tableLayoutPanelParametersButtons.Controls.Add(this.buttonParaLoad, 0, 1);
            this.tableLayoutPanelParametersButtons.Controls.Add(this.buttonParaSave, 0, 2);
            this.tableLayoutPanelParametersButtons.Controls.Add(this.label15, 0, 3);
            this.tableLayoutPanelParametersButtons.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelParametersButtons.AutoSize = true;
            this.tableLayoutPanelParametersButtons.Name = "tableLayoutPanelParametersButtons";
            this.tableLayoutPanelParametersButtons.RowCount = 5;
            this.tableLayoutPanelParametersButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelParametersButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelParametersButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelParametersButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanelParametersButtons.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelParametersButtons.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanelParametersButtons.TabIndex = 2;
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.button13);
            this.groupBox5.Controls.Add(this.buttonParaTransfer);
            this.groupBox5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(160, 80);
            this.groupBox5.TabIndex = 0;
            this.groupBox5.Text = "Configuration backup";
            // 
            // buttonParaTransfer
            // 
            this.buttonParaTransfer.Dock = System.Windows.Forms.DockStyle.Top;
            this.buttonParaTransfer.AutoSize = true;
            this.buttonParaTransfer.Name = "buttonParaTransfer";
            this.buttonParaTransfer.Size = new System.Drawing.Size(100, 25);
            this.buttonParaTransfer.TabIndex = 0;
            this.buttonParaTransfer.Text = "Parameter transfer";
            this.buttonParaTransfer.UseVisualStyleBackColor = true;
            this.buttonParaTransfer.Click += new System.EventHandler(this.buttonParaTransfer_Click);
            // 
            // button13
            // 
            this.button13.Dock = System.Windows.Forms.DockStyle.Top;
            this.button13.AutoSize = true;
            this.button13.Name = "button13";
            this.button13.Size = new System.Drawing.Size(100, 25);
            this.button13.TabIndex = 1;
            this.button13.Text = "Restore";
            this.button13.UseVisualStyleBackColor = true;
            this.button13.Click += new System.EventHandler(this.button13_Click);
            // 
            // buttonParaLoad
            // 
            this.buttonParaLoad.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonParaLoad.AutoSize = true;
            this.buttonParaLoad.Name = "buttonParaLoad";
            this.buttonParaLoad.Size = new System.Drawing.Size(100, 25);
            this.buttonParaLoad.TabIndex = 1;
            this.buttonParaLoad.Text = "Load";
            this.buttonParaLoad.UseVisualStyleBackColor = true;
            this.buttonParaLoad.Click += new System.EventHandler(this.buttonParaLoad_Click);
            // 
            // buttonParaSave
            // 
            this.buttonParaSave.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonParaSave.AutoSize = true;
            this.buttonParaSave.Name = "buttonParaSave";
            this.buttonParaSave.Size = new System.Drawing.Size(100, 25);
            this.buttonParaSave.TabIndex = 2;
            this.buttonParaSave.Text = "Save";
            this.buttonParaSave.UseVisualStyleBackColor = true;
            this.buttonParaSave.Click += new System.EventHandler(this.buttonParaSave_Click);
            // 
            // label15
            // 
            this.label15.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(3, 3);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(60, 13);
            this.label15.Text = "";
            // 
            // tabPage5
            // 
            this.tabPage5.Controls.Add(this.tableLayoutPanel6);
            this.tabPage5.Name = "tabPage5";
            this.tabPage5.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage5.TabIndex = 4;
            this.tabPage5.Text = "Service";
            this.tabPage5.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel6
            // 
            this.tableLayoutPanel6.ColumnCount = 1;
            this.tableLayoutPanel6.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel6.Controls.Add(this.label9, 0, 0);
            this.tableLayoutPanel6.Controls.Add(this.dataGridView2, 0, 1);
            this.tableLayoutPanel6.Controls.Add(this.label1, 0, 2);
            this.tableLayoutPanel6.Controls.Add(this.richTextBox1, 0, 3);
            this.tableLayoutPanel6.Controls.Add(this.label6, 0, 4);
            this.tableLayoutPanel6.Controls.Add(this.richTextBox2, 0, 5);
            this.tableLayoutPanel6.Controls.Add(this.checkBoxLoggingInFile, 0, 6);
            this.tableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel6.Name = "tableLayoutPanel6";
            this.tableLayoutPanel6.RowCount = 7;
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanel6.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel6.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel6.TabIndex = 0;
            // 
            // label9
            // 
            this.label9.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(3, 3);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(60, 13);
            this.label9.Text = "Devices";
            // 
            // dataGridView2
            // 
            this.dataGridView2.AllowUserToAddRows = false;
            this.dataGridView2.AllowUserToDeleteRows = false;
            this.dataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView2.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn13,
            this.dataGridViewTextBoxColumn14,
            this.dataGridViewTextBoxColumn15,
            this.dataGridViewTextBoxColumn16,
            this.dataGridViewTextBoxColumn17,
            this.dataGridViewTextBoxColumn18,
            this.UnitActive,
            this.DiagnosticActiv,
            this.DatabaseName,
            this.MetalCounter,
            this.TotalCounter,
            this.SQLEx,
            this.ExText});
            this.dataGridView2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView2.Name = "dataGridView2";
            this.dataGridView2.ReadOnly = true;
            this.dataGridView2.RowHeadersVisible = false;
            this.dataGridView2.Size = new System.Drawing.Size(400, 300);
            this.dataGridView2.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(3, 3);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(60, 13);
            this.label1.Text = "Communication log";
            // 
            // richTextBox1
            // 
            this.richTextBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.ReadOnly = true;
            this.richTextBox1.Size = new System.Drawing.Size(400, 300);
            this.richTextBox1.TabIndex = 1;
            // 
            // label6
            // 
            this.label6.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(3, 3);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(60, 13);
            this.label6.Text = "Error log";
            // 
            // richTextBox2
            // 
            this.richTextBox2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.richTextBox2.Name = "richTextBox2";
            this.richTextBox2.ReadOnly = true;
            this.richTextBox2.Size = new System.Drawing.Size(400, 300);
            this.richTextBox2.TabIndex = 2;
            // 
            // checkBoxLoggingInFile
            // 
            this.checkBoxLoggingInFile.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxLoggingInFile.AutoSize = true;
            this.checkBoxLoggingInFile.Location = new System.Drawing.Point(3, 3);
            this.checkBoxLoggingInFile.Name = "checkBoxLoggingInFile";
            this.checkBoxLoggingInFile.Size = new System.Drawing.Size(80, 17);
            this.checkBoxLoggingInFile.TabIndex = 3;
            this.checkBoxLoggingInFile.Text = "Log in file";
            this.checkBoxLoggingInFile.UseVisualStyleBackColor = true;
            this.checkBoxLoggingInFile.CheckedChanged += new System.EventHandler(this.checkBoxLoggingInFile_CheckedChanged);
            // 
            // tabPage6
            // 
            this.tabPage6.Controls.Add(this.IFSreportViewer);
            this.tabPage6.Controls.Add(this.groupBoxIFSFilter);
            this.tabPage6.Name = "tabPage6";
            this.tabPage6.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage6.TabIndex = 5;
            this.tabPage6.Text = "IFS";
            this.tabPage6.UseVisualStyleBackColor = true;
            // 
            // groupBoxIFSFilter
            // 
            this.groupBoxIFSFilter.Controls.Add(this.numericUpDownIFSProdFilter);
            this.groupBoxIFSFilter.Controls.Add(this.checkBoxIFSProdFilter);
            this.groupBoxIFSFilter.Controls.Add(this.label14);
            this.groupBoxIFSFilter.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBoxIFSFilter.Name = "groupBoxIFSFilter";
            this.groupBoxIFSFilter.Size = new System.Drawing.Size(800, 50);
            this.groupBoxIFSFilter.TabIndex = 0;
            this.groupBoxIFSFilter.Text = "Filter";
            // 
            // label14
            // 
            this.label14.Dock = System.Windows.Forms.DockStyle.Left;
            this.label14.AutoSize = true;
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(60, 13);
            this.label14.Text = "Product Nr.";
            // 
            // checkBoxIFSProdFilter
            // 
            this.checkBoxIFSProdFilter.Dock = System.Windows.Forms.DockStyle.Left;
            this.checkBoxIFSProdFilter.AutoSize = true;
            this.checkBoxIFSProdFilter.Name = "checkBoxIFSProdFilter";
            this.checkBoxIFSProdFilter.Size = new System.Drawing.Size(80, 17);
            this.checkBoxIFSProdFilter.TabIndex = 0;
            this.checkBoxIFSProdFilter.Text = "Product";
            this.checkBoxIFSProdFilter.UseVisualStyleBackColor = true;
            this.checkBoxIFSProdFilter.CheckedChanged += new System.EventHandler(this.checkBoxIFSProdFilter_CheckedChanged);
            // 
            // numericUpDownIFSProdFilter
            // 
            this.numericUpDownIFSProdFilter.Dock = System.Windows.Forms.DockStyle.Left;
            this.numericUpDownIFSProdFilter.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numericUpDownIFSProdFilter.Name = "numericUpDownIFSProdFilter";
            this.numericUpDownIFSProdFilter.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownIFSProdFilter.TabIndex = 1;
            this.numericUpDownIFSProdFilter.ValueChanged += new System.EventHandler(this.numericUpDownIFSProdFilter_ValueChanged);
            // 
            // IFSreportViewer
            // 
            this.IFSreportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.IFSreportViewer.Name = "IFSreportViewer";
            this.IFSreportViewer.Size = new System.Drawing.Size(400, 300);
            this.IFSreportViewer.TabIndex = 1;
            this.IFSreportViewer.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.IFSreportViewer_RenderingBegin);
            this.IFSreportViewer.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.IFSreportViewer_RenderingComplete);
            this.IFSreportViewer.ReportRefresh += new System.ComponentModel.CancelEventHandler(this.IFSreportViewer_ReportRefresh);
            this.IFSreportViewer.Scroll += new System.Windows.Forms.ScrollEventHandler(this.IFSreportViewer_Scroll);
            // 
            // tabPage7
            // 
            this.tabPage7.Controls.Add(this.tableLayoutPanel4);
            this.tabPage7.Name = "tabPage7";
            this.tabPage7.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage7.TabIndex = 6;
            this.tabPage7.Text = "Remote";
            this.tabPage7.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel4
            // 
            this.tableLayoutPanel4.ColumnCount = 1;
            this.tableLayoutPanel4.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel4.Controls.Add(this.checkBoxAllUnits, 0, 0);
            this.tableLayoutPanel4.Controls.Add(this.labelNoRemote, 0, 1);
            this.tableLayoutPanel4.Controls.Add(this.pictureBoxS2Screen, 0, 2);
            this.tableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            this.tableLayoutPanel4.RowCount = 3;
            this.tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel4.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel4.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel4.TabIndex = 0;
            // 
            // checkBoxAllUnits
            // 
            this.checkBoxAllUnits.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxAllUnits.AutoSize = true;
            this.checkBoxAllUnits.Location = new System.Drawing.Point(3, 3);
            this.checkBoxAllUnits.Name = "checkBoxAllUnits";
            this.checkBoxAllUnits.Size = new System.Drawing.Size(80, 17);
            this.checkBoxAllUnits.TabIndex = 0;
            this.checkBoxAllUnits.Text = "Control all units";
            this.checkBoxAllUnits.UseVisualStyleBackColor = true;
            this.checkBoxAllUnits.CheckedChanged += new System.EventHandler(this.checkBoxAllUnits_CheckedChanged);
            // 
            // labelNoRemote
            // 
            this.labelNoRemote.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelNoRemote.AutoSize = true;
            this.labelNoRemote.Location = new System.Drawing.Point(3, 3);
            this.labelNoRemote.Name = "labelNoRemote";
            this.labelNoRemote.Size = new System.Drawing.Size(60, 13);
            this.labelNoRemote.Text = "No remote screen for this selection";
            // 
            // pictureBoxS2Screen
            // 
            this.pictureBoxS2Screen.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pictureBoxS2Screen.Name = "pictureBoxS2Screen";
            this.pictureBoxS2Screen.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxS2Screen.Click += new System.EventHandler(this.pictureBoxS2Screen_Click);
            this.pictureBoxS2Screen.DoubleClick += new System.EventHandler(this.pictureBoxS2Screen_DoubleClick);
            // 
            // tabPage8
            // 
            this.tabPage8.Controls.Add(this.tabControlCW);
            this.tabPage8.Name = "tabPage8";
            this.tabPage8.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage8.TabIndex = 7;
            this.tabPage8.Text = "Checkweigher";
            this.tabPage8.UseVisualStyleBackColor = true;
            // 
            // tabControlCW
            // 
            this.tabControlCW.Controls.Add(this.tabPageOverview);
            this.tabControlCW.Controls.Add(this.tabPageBatches);
            this.tabControlCW.Controls.Add(this.tabPageWeights);
            this.tabControlCW.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlCW.Name = "tabControlCW";
            this.tabControlCW.SelectedIndex = 0;
            this.tabControlCW.Size = new System.Drawing.Size(400, 300);
            this.tabControlCW.TabIndex = 0;
            this.tabControlCW.SelectedIndexChanged += new System.EventHandler(this.tabControlCW_SelectedIndexChanged);
            // 
            // tabPageOverview
            // 
            this.tabPageOverview.Controls.Add(this.tableLayoutPanel9);
            this.tabPageOverview.Name = "tabPageOverview";
            this.tabPageOverview.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageOverview.TabIndex = 0;
            this.tabPageOverview.Text = "Overview";
            this.tabPageOverview.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel9
            // 
            this.tableLayoutPanel9.ColumnCount = 2;
            this.tableLayoutPanel9.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.tableLayoutPanel9.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanel9.Controls.Add(this.groupBox8, 0, 0);
            this.tableLayoutPanel9.Controls.Add(this.tableLayoutPanel10, 1, 0);
            this.tableLayoutPanel9.Controls.Add(this.zedGraphControlCW1, 0, 1);
            this.tableLayoutPanel9.Controls.Add(this.zedGraphControlCW2, 1, 1);
            this.tableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel9.Name = "tableLayoutPanel9";
            this.tableLayoutPanel9.RowCount = 2;
            this.tableLayoutPanel9.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel9.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel9.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel9.TabIndex = 0;
            // 
            // groupBox8
            // 
            this.groupBox8.Controls.Add(this.listViewCW);
            this.groupBox8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox8.Name = "groupBox8";
            this.groupBox8.Size = new System.Drawing.Size(400, 200);
            this.groupBox8.TabIndex = 0;
            this.groupBox8.Text = "Checkweigher";
            // 
            // listViewCW
            // 
            this.listViewCW.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader10,
            this.columnHeader14,
            this.columnHeader15});
            this.listViewCW.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewCW.FullRowSelect = true;
            this.listViewCW.HideSelection = false;
            this.listViewCW.Name = "listViewCW";
            this.listViewCW.Size = new System.Drawing.Size(400, 300);
            this.listViewCW.TabIndex = 0;
            this.listViewCW.UseCompatibleStateImageBehavior = false;
            this.listViewCW.View = System.Windows.Forms.View.Details;
            // 
            // tableLayoutPanel10
            // 
            this.tableLayoutPanel10.ColumnCount = 2;
            this.tableLayoutPanel10.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel10.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel10.Controls.Add(this.buttonStartNewBatch, 0, 0);
            this.tableLayoutPanel10.Controls.Add(this.button11, 1, 0);
            this.tableLayoutPanel10.Controls.Add(this.checkBox1, 0, 1);
            this.tableLayoutPanel10.Controls.Add(this.numericUpDown1, 1, 1);
            this.tableLayoutPanel10.Controls.Add(this.checkBox2, 0, 2);
            this.tableLayoutPanel10.Controls.Add(this.numericUpDown2, 1, 2);
            this.tableLayoutPanel10.Controls.Add(this.label10, 0, 3);
            this.tableLayoutPanel10.Controls.Add(this.label13, 1, 3);
            this.tableLayoutPanel10.Controls.Add(this.labelRejectedProducts, 0, 4);
            this.tableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel10.Name = "tableLayoutPanel10";
            this.tableLayoutPanel10.RowCount = 5;
            this.tableLayoutPanel10.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel10.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel10.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel10.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel10.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel10.SetColumnSpan(this.labelRejectedProducts, 2);
            this.tableLayoutPanel10.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel10.TabIndex = 1;
            // 
            // buttonStartNewBatch
            // 
            this.buttonStartNewBatch.AutoSize = true;
            this.buttonStartNewBatch.Location = new System.Drawing.Point(3, 3);
            this.buttonStartNewBatch.Name = "buttonStartNewBatch";
            this.buttonStartNewBatch.Size = new System.Drawing.Size(100, 25);
            this.buttonStartNewBatch.TabIndex = 0;
            this.buttonStartNewBatch.Text = "Start new batch";
            this.buttonStartNewBatch.UseVisualStyleBackColor = true;
            this.buttonStartNewBatch.Click += new System.EventHandler(this.buttonStartNewBatch_Click);
            // 
            // button11
            // 
            this.button11.AutoSize = true;
            this.button11.Location = new System.Drawing.Point(3, 3);
            this.button11.Name = "button11";
            this.button11.Size = new System.Drawing.Size(100, 25);
            this.button11.TabIndex = 1;
            this.button11.Text = "Full screen";
            this.button11.UseVisualStyleBackColor = true;
            this.button11.Click += new System.EventHandler(this.button11_Click);
            // 
            // checkBox1
            // 
            this.checkBox1.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new System.Drawing.Point(3, 3);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Size = new System.Drawing.Size(80, 17);
            this.checkBox1.TabIndex = 2;
            this.checkBox1.Text = "Batch by count";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // numericUpDown1
            // 
            this.numericUpDown1.Location = new System.Drawing.Point(3, 3);
            this.numericUpDown1.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpDown1.Name = "numericUpDown1";
            this.numericUpDown1.Size = new System.Drawing.Size(80, 20);
            this.numericUpDown1.TabIndex = 3;
            this.numericUpDown1.ValueChanged += new System.EventHandler(this.numericUpDown1_ValueChanged);
            // 
            // checkBox2
            // 
            this.checkBox2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBox2.AutoSize = true;
            this.checkBox2.Location = new System.Drawing.Point(3, 3);
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.Size = new System.Drawing.Size(80, 17);
            this.checkBox2.TabIndex = 4;
            this.checkBox2.Text = "Batch by time (min)";
            this.checkBox2.UseVisualStyleBackColor = true;
            this.checkBox2.CheckedChanged += new System.EventHandler(this.checkBox2_CheckedChanged);
            // 
            // numericUpDown2
            // 
            this.numericUpDown2.Location = new System.Drawing.Point(3, 3);
            this.numericUpDown2.Maximum = new decimal(new int[] {
            100000,
            0,
            0,
            0});
            this.numericUpDown2.Name = "numericUpDown2";
            this.numericUpDown2.Size = new System.Drawing.Size(80, 20);
            this.numericUpDown2.TabIndex = 5;
            this.numericUpDown2.ValueChanged += new System.EventHandler(this.numericUpDown2_ValueChanged);
            // 
            // label10
            // 
            this.label10.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(3, 3);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(60, 13);
            this.label10.Text = "Max. batch size";
            // 
            // label13
            // 
            this.label13.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(3, 3);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(60, 13);
            this.label13.Text = "Max. batch time";
            this.label13.Click += new System.EventHandler(this.label13_Click);
            // 
            // labelRejectedProducts
            // 
            this.labelRejectedProducts.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelRejectedProducts.AutoSize = true;
            this.labelRejectedProducts.Location = new System.Drawing.Point(3, 3);
            this.labelRejectedProducts.Name = "labelRejectedProducts";
            this.labelRejectedProducts.Size = new System.Drawing.Size(60, 13);
            this.labelRejectedProducts.Text = "";
            // 
            // zedGraphControlCW1
            // 
            this.zedGraphControlCW1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.zedGraphControlCW1.Name = "zedGraphControlCW1";
            this.zedGraphControlCW1.Size = new System.Drawing.Size(400, 300);
            this.zedGraphControlCW1.TabIndex = 2;
            // 
            // zedGraphControlCW2
            // 
            this.zedGraphControlCW2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.zedGraphControlCW2.Name = "zedGraphControlCW2";
            this.zedGraphControlCW2.Size = new System.Drawing.Size(400, 300);
            this.zedGraphControlCW2.TabIndex = 3;
            this.zedGraphControlCW2.Load += new System.EventHandler(this.zedGraphControlCW2_Load);
            // 
            // tabPageBatches
            // 
            this.tabPageBatches.Controls.Add(this.tableLayoutPanel17);
            this.tabPageBatches.Name = "tabPageBatches";
            this.tabPageBatches.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageBatches.TabIndex = 1;
            this.tabPageBatches.Text = "Batches";
            this.tabPageBatches.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel17
            // 
            this.tableLayoutPanel17.ColumnCount = 2;
            this.tableLayoutPanel17.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45F));
            this.tableLayoutPanel17.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55F));
            this.tableLayoutPanel17.Controls.Add(this.listViewBatches, 0, 0);
            this.tableLayoutPanel17.Controls.Add(this.richTextBoxBatch, 1, 0);
            this.tableLayoutPanel17.Controls.Add(this.tableLayoutPanel20, 0, 1);
            this.tableLayoutPanel17.Controls.Add(this.tableLayoutPanel21, 1, 1);
            this.tableLayoutPanel17.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel17.Name = "tableLayoutPanel17";
            this.tableLayoutPanel17.RowCount = 2;
            this.tableLayoutPanel17.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel17.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel17.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel17.TabIndex = 0;
            this.tableLayoutPanel17.Paint += new System.Windows.Forms.PaintEventHandler(this.tableLayoutPanel17_Paint);
            // 
            // listViewBatches
            // 
            this.listViewBatches.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderBatchIndex,
            this.columnHeaderDateTimeStart,
            this.columnHeaderDateTimeEnd,
            this.columnHeaderProductNr,
            this.columnHeaderBatchSize,
            this.columnHeaderUnitNr,
            this.columnHeaderProductName});
            this.listViewBatches.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewBatches.FullRowSelect = true;
            this.listViewBatches.HideSelection = false;
            this.listViewBatches.MultiSelect = false;
            this.listViewBatches.OwnerDraw = true;
            this.listViewBatches.Name = "listViewBatches";
            this.listViewBatches.Size = new System.Drawing.Size(400, 300);
            this.listViewBatches.TabIndex = 0;
            this.listViewBatches.UseCompatibleStateImageBehavior = false;
            this.listViewBatches.View = System.Windows.Forms.View.Details;
            this.listViewBatches.DoubleClick += new System.EventHandler(this.listViewBatches_DoubleClick);
            this.listViewBatches.DrawColumnHeader += new System.Windows.Forms.DrawListViewColumnHeaderEventHandler(this.listViewBatches_DrawColumnHeader);
            this.listViewBatches.DrawItem += new System.Windows.Forms.DrawListViewItemEventHandler(this.listViewBatches_DrawItem);
            this.listViewBatches.DrawSubItem += new System.Windows.Forms.DrawListViewSubItemEventHandler(this.listViewBatches_DrawSubItem);
            this.listViewBatches.Leave += new System.EventHandler(this.listViewBatches_Leave);
            this.listViewBatches.SelectedIndexChanged += new System.EventHandler(this.listViewBatches_SelectedIndexChanged);
            // 
            // richTextBoxBatch
            // 
            this.richTextBoxBatch.Dock = System.Windows.Forms.DockStyle.Fill;
            this.richTextBoxBatch.Name = "richTextBoxBatch";
            this.richTextBoxBatch.ReadOnly = true;
            this.richTextBoxBatch.Size = new System.Drawing.Size(400, 300);
            this.richTextBoxBatch.TabIndex = 1;
            this.richTextBoxBatch.TextChanged += new System.EventHandler(this.richTextBoxBatch_TextChanged);
            // 
            // tableLayoutPanel20
            // 
            this.tableLayoutPanel20.ColumnCount = 2;
            this.tableLayoutPanel20.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel20.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel20.Controls.Add(this.checkBoxDisplayHold, 0, 0);
            this.tableLayoutPanel20.Controls.Add(this.buttonExportBatches, 1, 0);
            this.tableLayoutPanel20.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel20.AutoSize = true;
            this.tableLayoutPanel20.Name = "tableLayoutPanel20";
            this.tableLayoutPanel20.RowCount = 1;
            this.tableLayoutPanel20.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel20.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel20.TabIndex = 2;
            this.tableLayoutPanel20.Paint += new System.Windows.Forms.PaintEventHandler(this.tableLayoutPanel20_Paint);
            // 
            // checkBoxDisplayHold
            // 
            this.checkBoxDisplayHold.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxDisplayHold.AutoSize = true;
            this.checkBoxDisplayHold.Location = new System.Drawing.Point(3, 3);
            this.checkBoxDisplayHold.Name = "checkBoxDisplayHold";
            this.checkBoxDisplayHold.Size = new System.Drawing.Size(80, 17);
            this.checkBoxDisplayHold.TabIndex = 0;
            this.checkBoxDisplayHold.Text = "Hold display";
            this.checkBoxDisplayHold.UseVisualStyleBackColor = true;
            this.checkBoxDisplayHold.CheckedChanged += new System.EventHandler(this.checkBoxDisplayHold_CheckedChanged);
            // 
            // buttonExportBatches
            // 
            this.buttonExportBatches.AutoSize = true;
            this.buttonExportBatches.Location = new System.Drawing.Point(3, 3);
            this.buttonExportBatches.Name = "buttonExportBatches";
            this.buttonExportBatches.Size = new System.Drawing.Size(100, 25);
            this.buttonExportBatches.TabIndex = 1;
            this.buttonExportBatches.Text = "Export";
            this.buttonExportBatches.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel21
            // 
            this.tableLayoutPanel21.ColumnCount = 5;
            this.tableLayoutPanel21.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel21.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel21.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel21.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel21.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel21.Controls.Add(this.button14, 0, 0);
            this.tableLayoutPanel21.Controls.Add(this.checkBoxBatchReport, 1, 0);
            this.tableLayoutPanel21.Controls.Add(this.buttonSaveBatch, 2, 0);
            this.tableLayoutPanel21.Controls.Add(this.buttonPrintBatch, 3, 0);
            this.tableLayoutPanel21.Controls.Add(this.button12, 4, 0);
            this.tableLayoutPanel21.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel21.AutoSize = true;
            this.tableLayoutPanel21.Name = "tableLayoutPanel21";
            this.tableLayoutPanel21.RowCount = 1;
            this.tableLayoutPanel21.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel21.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel21.TabIndex = 3;
            // 
            // button14
            // 
            this.button14.AutoSize = true;
            this.button14.Location = new System.Drawing.Point(3, 3);
            this.button14.Name = "button14";
            this.button14.Size = new System.Drawing.Size(100, 25);
            this.button14.TabIndex = 0;
            this.button14.Text = "Refresh";
            this.button14.UseVisualStyleBackColor = true;
            this.button14.Click += new System.EventHandler(this.button14_Click_1);
            // 
            // checkBoxBatchReport
            // 
            this.checkBoxBatchReport.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxBatchReport.AutoSize = true;
            this.checkBoxBatchReport.Location = new System.Drawing.Point(3, 3);
            this.checkBoxBatchReport.Name = "checkBoxBatchReport";
            this.checkBoxBatchReport.Size = new System.Drawing.Size(80, 17);
            this.checkBoxBatchReport.TabIndex = 1;
            this.checkBoxBatchReport.Text = "Selected batch only";
            this.checkBoxBatchReport.UseVisualStyleBackColor = true;
            this.checkBoxBatchReport.CheckedChanged += new System.EventHandler(this.checkBoxBatchReport_CheckedChanged);
            // 
            // buttonSaveBatch
            // 
            this.buttonSaveBatch.AutoSize = true;
            this.buttonSaveBatch.Location = new System.Drawing.Point(3, 3);
            this.buttonSaveBatch.Name = "buttonSaveBatch";
            this.buttonSaveBatch.Size = new System.Drawing.Size(100, 25);
            this.buttonSaveBatch.TabIndex = 2;
            this.buttonSaveBatch.Text = "Save";
            this.buttonSaveBatch.UseVisualStyleBackColor = true;
            this.buttonSaveBatch.Click += new System.EventHandler(this.buttonSaveBatch_Click);
            // 
            // buttonPrintBatch
            // 
            this.buttonPrintBatch.AutoSize = true;
            this.buttonPrintBatch.Location = new System.Drawing.Point(3, 3);
            this.buttonPrintBatch.Name = "buttonPrintBatch";
            this.buttonPrintBatch.Size = new System.Drawing.Size(100, 25);
            this.buttonPrintBatch.TabIndex = 3;
            this.buttonPrintBatch.Text = "Print";
            this.buttonPrintBatch.UseVisualStyleBackColor = true;
            this.buttonPrintBatch.Click += new System.EventHandler(this.buttonPrintBatch_Click);
            // 
            // button12
            // 
            this.button12.AutoSize = true;
            this.button12.Location = new System.Drawing.Point(3, 3);
            this.button12.Name = "button12";
            this.button12.Size = new System.Drawing.Size(100, 25);
            this.button12.TabIndex = 4;
            this.button12.Text = "Print report";
            this.button12.UseVisualStyleBackColor = true;
            this.button12.Click += new System.EventHandler(this.button12_Click);
            // 
            // tabPageWeights
            // 
            this.tabPageWeights.Controls.Add(this.tableLayoutPanel8);
            this.tabPageWeights.Name = "tabPageWeights";
            this.tabPageWeights.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageWeights.TabIndex = 2;
            this.tabPageWeights.Text = "Weights";
            this.tabPageWeights.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel8
            // 
            this.tableLayoutPanel8.ColumnCount = 1;
            this.tableLayoutPanel8.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel8.Controls.Add(this.dataGridViewCW, 0, 0);
            this.tableLayoutPanel8.Controls.Add(this.buttonSaveWeights, 0, 1);
            this.tableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel8.Name = "tableLayoutPanel8";
            this.tableLayoutPanel8.RowCount = 2;
            this.tableLayoutPanel8.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel8.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel8.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel8.TabIndex = 0;
            // 
            // dataGridViewCW
            // 
            this.dataGridViewCW.AllowUserToAddRows = false;
            this.dataGridViewCW.AllowUserToDeleteRows = false;
            this.dataGridViewCW.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewCW.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.DataGridViewColumnDateTime,
            this.DataGridViewColumnBatchNumber,
            this.DataGridViewColumnNumberProduct,
            this.DataGridViewColumnWeightProduct,
            this.DataGridViewColumnGradeProduct,
            this.DataGridViewColumnWeightPass,
            this.DataGridViewColumnWeightAvg,
            this.DataGridViewColumnWeightTare,
            this.DataGridViewColumnWeightTU2,
            this.DataGridViewColumnWeightTU1,
            this.DataGridViewColumnWeightTO1,
            this.DataGridViewColumnWeightTO2,
            this.DataGridViewColumnCountTotal,
            this.DataGridViewColumnCountPass,
            this.DataGridViewColumnCountUnder,
            this.DataGridViewColumnCountOver,
            this.DataGridViewColumnCountMetal,
            this.DataGridViewColumnCountInvalid});
            this.dataGridViewCW.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridViewCW.Name = "dataGridViewCW";
            this.dataGridViewCW.ReadOnly = true;
            this.dataGridViewCW.RowHeadersVisible = false;
            this.dataGridViewCW.Size = new System.Drawing.Size(400, 300);
            this.dataGridViewCW.TabIndex = 0;
            this.dataGridViewCW.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewCW_CellContentClick);
            this.dataGridViewCW.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.dataGridViewCW_CellPainting);
            this.dataGridViewCW.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.dataGridViewCW_CellValueNeeded);
            // 
            // buttonSaveWeights
            // 
            this.buttonSaveWeights.AutoSize = true;
            this.buttonSaveWeights.Location = new System.Drawing.Point(3, 3);
            this.buttonSaveWeights.Name = "buttonSaveWeights";
            this.buttonSaveWeights.Size = new System.Drawing.Size(100, 25);
            this.buttonSaveWeights.TabIndex = 1;
            this.buttonSaveWeights.Text = "Save weights";
            this.buttonSaveWeights.UseVisualStyleBackColor = true;
            this.buttonSaveWeights.Click += new System.EventHandler(this.buttonSaveWeights_Click);
            // 
            // tabPage9
            // 
            this.tabPage9.Controls.Add(this.tableLayoutPanel11);
            this.tabPage9.Controls.Add(this.labelXrayOnOff);
            this.tabPage9.Name = "tabPage9";
            this.tabPage9.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage9.TabIndex = 8;
            this.tabPage9.Text = "X-ray";
            this.tabPage9.UseVisualStyleBackColor = true;
            // 
            // labelXrayOnOff
            // 
            this.labelXrayOnOff.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelXrayOnOff.AutoSize = true;
            this.labelXrayOnOff.Name = "labelXrayOnOff";
            this.labelXrayOnOff.Size = new System.Drawing.Size(60, 13);
            this.labelXrayOnOff.Text = "";
            // 
            // tableLayoutPanel11
            // 
            this.tableLayoutPanel11.ColumnCount = 2;
            this.tableLayoutPanel11.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel11.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel11.Controls.Add(this.labelXrayEvents, 0, 0);
            this.tableLayoutPanel11.Controls.Add(this.labelContaminations, 1, 0);
            this.tableLayoutPanel11.Controls.Add(this.pictureBox5, 0, 1);
            this.tableLayoutPanel11.Controls.Add(this.listViewXrayEvents, 0, 2);
            this.tableLayoutPanel11.Controls.Add(this.listView6, 1, 1);
            this.tableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel11.Name = "tableLayoutPanel11";
            this.tableLayoutPanel11.RowCount = 3;
            this.tableLayoutPanel11.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel11.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel11.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel11.SetRowSpan(this.listView6, 2);
            this.tableLayoutPanel11.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel11.TabIndex = 0;
            // 
            // labelXrayEvents
            // 
            this.labelXrayEvents.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelXrayEvents.AutoSize = true;
            this.labelXrayEvents.Location = new System.Drawing.Point(3, 3);
            this.labelXrayEvents.Name = "labelXrayEvents";
            this.labelXrayEvents.Size = new System.Drawing.Size(60, 13);
            this.labelXrayEvents.Text = "X-ray events";
            // 
            // labelContaminations
            // 
            this.labelContaminations.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelContaminations.AutoSize = true;
            this.labelContaminations.Location = new System.Drawing.Point(3, 3);
            this.labelContaminations.Name = "labelContaminations";
            this.labelContaminations.Size = new System.Drawing.Size(60, 13);
            this.labelContaminations.Text = "Contaminations";
            // 
            // pictureBox5
            // 
            this.pictureBox5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pictureBox5.BackColor = System.Drawing.Color.White;
            this.pictureBox5.Name = "pictureBox5";
            this.pictureBox5.Size = new System.Drawing.Size(32, 32);
            this.pictureBox5.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.pictureBox5_MouseDoubleClick);
            // 
            // listViewXrayEvents
            // 
            this.listViewXrayEvents.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader16,
            this.columnHeader17,
            this.columnHeader18,
            this.columnHeader19});
            this.listViewXrayEvents.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewXrayEvents.FullRowSelect = true;
            this.listViewXrayEvents.HideSelection = false;
            this.listViewXrayEvents.Name = "listViewXrayEvents";
            this.listViewXrayEvents.Size = new System.Drawing.Size(400, 300);
            this.listViewXrayEvents.TabIndex = 0;
            this.listViewXrayEvents.UseCompatibleStateImageBehavior = false;
            this.listViewXrayEvents.View = System.Windows.Forms.View.Details;
            // 
            // listView6
            // 
            this.listView6.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderID,
            this.columnHeaderDate,
            this.columnHeaderTime,
            this.columnHeaderDesc,
            this.columnHeaderContam});
            this.listView6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView6.FullRowSelect = true;
            this.listView6.HideSelection = false;
            this.listView6.ContextMenuStrip = this.contextMenuXray;
            this.listView6.Name = "listView6";
            this.listView6.Size = new System.Drawing.Size(400, 300);
            this.listView6.TabIndex = 1;
            this.listView6.UseCompatibleStateImageBehavior = false;
            this.listView6.View = System.Windows.Forms.View.Details;
            this.listView6.Click += new System.EventHandler(this.listView6_Click);
            this.listView6.DoubleClick += new System.EventHandler(this.listView6_DoubleClick);
            this.listView6.MouseClick += new System.Windows.Forms.MouseEventHandler(this.listView6_MouseClick);
            this.listView6.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listView6_MouseDoubleClick);
            this.listView6.SelectedIndexChanged += new System.EventHandler(this.listView6_SelectedIndexChanged);
            // 
            // tabPage10
            // 
            this.tabPage10.Controls.Add(this.tableLayoutPanel12);
            this.tabPage10.Name = "tabPage10";
            this.tabPage10.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage10.TabIndex = 9;
            this.tabPage10.Text = "X-ray boards";
            this.tabPage10.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel12
            // 
            this.tableLayoutPanel12.ColumnCount = 2;
            this.tableLayoutPanel12.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanel12.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.tableLayoutPanel12.Controls.Add(this.listView7, 0, 0);
            this.tableLayoutPanel12.Controls.Add(this.listView8, 0, 1);
            this.tableLayoutPanel12.Controls.Add(this.panel3, 1, 0);
            this.tableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel12.Name = "tableLayoutPanel12";
            this.tableLayoutPanel12.RowCount = 2;
            this.tableLayoutPanel12.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel12.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel12.SetRowSpan(this.panel3, 2);
            this.tableLayoutPanel12.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel12.TabIndex = 0;
            // 
            // listView7
            // 
            this.listView7.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader24,
            this.columnHeader25,
            this.columnHeader26,
            this.columnHeader28,
            this.columnHeader27});
            this.listView7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView7.FullRowSelect = true;
            this.listView7.HideSelection = false;
            this.listView7.Name = "listView7";
            this.listView7.Size = new System.Drawing.Size(400, 300);
            this.listView7.TabIndex = 0;
            this.listView7.UseCompatibleStateImageBehavior = false;
            this.listView7.View = System.Windows.Forms.View.Details;
            this.listView7.SelectedIndexChanged += new System.EventHandler(this.listView7_SelectedIndexChanged);
            // 
            // listView8
            // 
            this.listView8.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader29,
            this.columnHeader30,
            this.columnHeader31,
            this.columnHeader32,
            this.columnHeader33});
            this.listView8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView8.FullRowSelect = true;
            this.listView8.HideSelection = false;
            this.listView8.Name = "listView8";
            this.listView8.Size = new System.Drawing.Size(400, 300);
            this.listView8.TabIndex = 1;
            this.listView8.UseCompatibleStateImageBehavior = false;
            this.listView8.View = System.Windows.Forms.View.Details;
            this.listView8.SelectedIndexChanged += new System.EventHandler(this.listView8_SelectedIndexChanged);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.pictureBoxXray);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(200, 80);
            this.panel3.TabIndex = 2;
            this.panel3.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.panel3_MouseDoubleClick);
            // 
            // pictureBoxXray
            // 
            this.pictureBoxXray.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pictureBoxXray.BackColor = System.Drawing.Color.White;
            this.pictureBoxXray.Name = "pictureBoxXray";
            this.pictureBoxXray.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxXray.DoubleClick += new System.EventHandler(this.pictureBoxXray_DoubleClick);
            this.pictureBoxXray.MouseLeave += new System.EventHandler(this.pictureBoxXray_MouseLeave);
            this.pictureBoxXray.MouseMove += new System.Windows.Forms.MouseEventHandler(this.pictureBoxXray_MouseMove);
            this.pictureBoxXray.Resize += new System.EventHandler(this.pictureBoxXray_Resize);
            // 
            // tabPage11
            // 
            this.tabPage11.Controls.Add(this.tableLayoutPanel13);
            this.tabPage11.Name = "tabPage11";
            this.tabPage11.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage11.TabIndex = 10;
            this.tabPage11.Text = "Products";
            this.tabPage11.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel13
            // 
            this.tableLayoutPanel13.ColumnCount = 2;
            this.tableLayoutPanel13.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel13.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel13.Controls.Add(this.groupBoxPN, 0, 0);
            this.tableLayoutPanel13.Controls.Add(this.tableLayoutPanel23, 1, 0);
            this.tableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel13.Name = "tableLayoutPanel13";
            this.tableLayoutPanel13.RowCount = 1;
            this.tableLayoutPanel13.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel13.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel13.TabIndex = 0;
            // 
            // groupBoxPN
            // 
            this.groupBoxPN.Controls.Add(this.tableLayoutPanel22);
            this.groupBoxPN.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxPN.Name = "groupBoxPN";
            this.groupBoxPN.Size = new System.Drawing.Size(260, 400);
            this.groupBoxPN.TabIndex = 0;
            this.groupBoxPN.Text = "Product";
            // 
            // tableLayoutPanel22
            // 
            this.tableLayoutPanel22.ColumnCount = 2;
            this.tableLayoutPanel22.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel22.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel22.Controls.Add(this.label11, 0, 0);
            this.tableLayoutPanel22.Controls.Add(this.numericUpDownPNr, 1, 0);
            this.tableLayoutPanel22.Controls.Add(this.label12, 0, 1);
            this.tableLayoutPanel22.Controls.Add(this.textBoxProdName, 1, 1);
            this.tableLayoutPanel22.Controls.Add(this.comboBoxProducts, 0, 2);
            this.tableLayoutPanel22.Controls.Add(this.buttonAssign, 1, 2);
            this.tableLayoutPanel22.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel22.Name = "tableLayoutPanel22";
            this.tableLayoutPanel22.RowCount = 4;
            this.tableLayoutPanel22.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel22.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel22.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel22.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel22.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel22.TabIndex = 0;
            // 
            // label11
            // 
            this.label11.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label11.AutoSize = true;
            this.label11.Location = new System.Drawing.Point(3, 3);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(60, 13);
            this.label11.Text = "Product Nr.";
            // 
            // numericUpDownPNr
            // 
            this.numericUpDownPNr.Location = new System.Drawing.Point(3, 3);
            this.numericUpDownPNr.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numericUpDownPNr.Name = "numericUpDownPNr";
            this.numericUpDownPNr.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownPNr.TabIndex = 0;
            this.numericUpDownPNr.ValueChanged += new System.EventHandler(this.numericUpDownPNr_ValueChanged);
            // 
            // label12
            // 
            this.label12.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(3, 3);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(60, 13);
            this.label12.Text = "Name";
            // 
            // textBoxProdName
            // 
            this.textBoxProdName.Location = new System.Drawing.Point(3, 3);
            this.textBoxProdName.Name = "textBoxProdName";
            this.textBoxProdName.Size = new System.Drawing.Size(150, 20);
            this.textBoxProdName.TabIndex = 1;
            // 
            // comboBoxProducts
            // 
            this.comboBoxProducts.Location = new System.Drawing.Point(3, 3);
            this.comboBoxProducts.Name = "comboBoxProducts";
            this.comboBoxProducts.Size = new System.Drawing.Size(100, 21);
            this.comboBoxProducts.TabIndex = 2;
            // 
            // buttonAssign
            // 
            this.buttonAssign.AutoSize = true;
            this.buttonAssign.Location = new System.Drawing.Point(3, 3);
            this.buttonAssign.Name = "buttonAssign";
            this.buttonAssign.Size = new System.Drawing.Size(100, 25);
            this.buttonAssign.TabIndex = 3;
            this.buttonAssign.Text = "Assign";
            this.buttonAssign.UseVisualStyleBackColor = true;
            this.buttonAssign.Click += new System.EventHandler(this.buttonAssign_Click);
            // 
            // tableLayoutPanel23
            // 
            this.tableLayoutPanel23.ColumnCount = 1;
            this.tableLayoutPanel23.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel23.Controls.Add(this.labelAssignedProducts, 0, 0);
            this.tableLayoutPanel23.Controls.Add(this.listView9, 0, 1);
            this.tableLayoutPanel23.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel23.Name = "tableLayoutPanel23";
            this.tableLayoutPanel23.RowCount = 2;
            this.tableLayoutPanel23.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel23.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel23.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel23.TabIndex = 1;
            // 
            // labelAssignedProducts
            // 
            this.labelAssignedProducts.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelAssignedProducts.AutoSize = true;
            this.labelAssignedProducts.Location = new System.Drawing.Point(3, 3);
            this.labelAssignedProducts.Name = "labelAssignedProducts";
            this.labelAssignedProducts.Size = new System.Drawing.Size(60, 13);
            this.labelAssignedProducts.Text = "Assigned products";
            // 
            // listView9
            // 
            this.listView9.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader35,
            this.columnHeader36,
            this.columnHeader37,
            this.columnHeader38});
            this.listView9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView9.FullRowSelect = true;
            this.listView9.HideSelection = false;
            this.listView9.Name = "listView9";
            this.listView9.Size = new System.Drawing.Size(400, 300);
            this.listView9.TabIndex = 0;
            this.listView9.UseCompatibleStateImageBehavior = false;
            this.listView9.View = System.Windows.Forms.View.Details;
            this.listView9.KeyDown += new System.Windows.Forms.KeyEventHandler(this.listView9_KeyDown);
            this.listView9.MouseClick += new System.Windows.Forms.MouseEventHandler(this.listView9_MouseClick);
            // 
            // tabPage12
            // 
            this.tabPage12.Controls.Add(this.tableLayoutPanel15);
            this.tabPage12.Name = "tabPage12";
            this.tabPage12.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage12.TabIndex = 11;
            this.tabPage12.Text = "X-ray reject";
            this.tabPage12.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel15
            // 
            this.tableLayoutPanel15.ColumnCount = 1;
            this.tableLayoutPanel15.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel15.Controls.Add(this.reportViewerXrayImage, 0, 0);
            this.tableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel15.Name = "tableLayoutPanel15";
            this.tableLayoutPanel15.RowCount = 1;
            this.tableLayoutPanel15.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel15.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel15.TabIndex = 0;
            // 
            // reportViewerXrayImage
            // 
            this.reportViewerXrayImage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportViewerXrayImage.Name = "reportViewerXrayImage";
            this.reportViewerXrayImage.Size = new System.Drawing.Size(400, 300);
            this.reportViewerXrayImage.TabIndex = 0;
            // 
            // tabPage13
            // 
            this.tabPage13.Controls.Add(this.tableLayoutPanel16);
            this.tabPage13.Name = "tabPage13";
            this.tabPage13.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage13.TabIndex = 12;
            this.tabPage13.Text = "X-ray IFS";
            this.tabPage13.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel16
            // 
            this.tableLayoutPanel16.ColumnCount = 1;
            this.tableLayoutPanel16.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel16.Controls.Add(this.xrayIFSreportViewer, 0, 0);
            this.tableLayoutPanel16.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel16.Name = "tableLayoutPanel16";
            this.tableLayoutPanel16.RowCount = 1;
            this.tableLayoutPanel16.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel16.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel16.TabIndex = 0;
            // 
            // xrayIFSreportViewer
            // 
            this.xrayIFSreportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xrayIFSreportViewer.Name = "xrayIFSreportViewer";
            this.xrayIFSreportViewer.Size = new System.Drawing.Size(400, 300);
            this.xrayIFSreportViewer.TabIndex = 0;
            this.xrayIFSreportViewer.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.xrayIFSreportViewer_RenderingBegin);
            this.xrayIFSreportViewer.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.xrayIFSreportViewer_RenderingComplete);
            // 
            // tabPage14
            // 
            this.tabPage14.Controls.Add(this.reportViewerWideXray);
            this.tabPage14.Name = "tabPage14";
            this.tabPage14.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage14.TabIndex = 13;
            this.tabPage14.Text = "Wide X-ray";
            this.tabPage14.UseVisualStyleBackColor = true;
            // 
            // reportViewerWideXray
            // 
            this.reportViewerWideXray.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportViewerWideXray.Name = "reportViewerWideXray";
            this.reportViewerWideXray.Size = new System.Drawing.Size(400, 300);
            this.reportViewerWideXray.TabIndex = 0;
            this.reportViewerWideXray.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.reportViewerWideXray_RenderingBegin);
            this.reportViewerWideXray.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.reportViewerWideXray_RenderingComplete);
            // 
            // tabPage15
            // 
            this.tabPage15.Controls.Add(this.reportViewerCombiTU);
            this.tabPage15.Name = "tabPage15";
            this.tabPage15.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage15.TabIndex = 14;
            this.tabPage15.Text = "Combi TU";
            this.tabPage15.UseVisualStyleBackColor = true;
            // 
            // reportViewerCombiTU
            // 
            this.reportViewerCombiTU.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportViewerCombiTU.Name = "reportViewerCombiTU";
            this.reportViewerCombiTU.Size = new System.Drawing.Size(400, 300);
            this.reportViewerCombiTU.TabIndex = 0;
            this.reportViewerCombiTU.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.reportViewerCombiTU_RenderingBegin);
            this.reportViewerCombiTU.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.reportViewerCombiTU_RenderingComplete);
            // 
            // tabPage16
            // 
            this.tabPage16.Controls.Add(this.tableLayoutPanel24);
            this.tabPage16.Name = "tabPage16";
            this.tabPage16.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage16.TabIndex = 15;
            this.tabPage16.Text = "Statistics";
            this.tabPage16.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel24
            // 
            this.tableLayoutPanel24.ColumnCount = 1;
            this.tableLayoutPanel24.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel24.Controls.Add(this.groupBoxStatisticsFilter, 0, 0);
            this.tableLayoutPanel24.Controls.Add(this.reportViewer1, 0, 1);
            this.tableLayoutPanel24.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel24.Name = "tableLayoutPanel24";
            this.tableLayoutPanel24.RowCount = 2;
            this.tableLayoutPanel24.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel24.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel24.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel24.TabIndex = 0;
            // 
            // groupBoxStatisticsFilter
            // 
            this.groupBoxStatisticsFilter.Controls.Add(this.tableLayoutPanel26);
            this.groupBoxStatisticsFilter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxStatisticsFilter.Name = "groupBoxStatisticsFilter";
            this.groupBoxStatisticsFilter.Size = new System.Drawing.Size(800, 50);
            this.groupBoxStatisticsFilter.TabIndex = 0;
            this.groupBoxStatisticsFilter.Text = "Filter";
            // 
            // tableLayoutPanel26
            // 
            this.tableLayoutPanel26.ColumnCount = 7;
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.Controls.Add(this.checkBoxStatisticsProdFilter, 0, 0);
            this.tableLayoutPanel26.Controls.Add(this.numericUpDownStatisticsProdFilter, 1, 0);
            this.tableLayoutPanel26.Controls.Add(this.label4, 2, 0);
            this.tableLayoutPanel26.Controls.Add(this.dateTimePickerStatisticsProdFilter, 3, 0);
            this.tableLayoutPanel26.Controls.Add(this.label5, 4, 0);
            this.tableLayoutPanel26.Controls.Add(this.dateTimePickerStatisticsProdFilterTime, 5, 0);
            this.tableLayoutPanel26.Controls.Add(this.label7, 6, 0);
            this.tableLayoutPanel26.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel26.Name = "tableLayoutPanel26";
            this.tableLayoutPanel26.RowCount = 1;
            this.tableLayoutPanel26.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize));
            this.tableLayoutPanel26.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel26.TabIndex = 0;
            // 
            // checkBoxStatisticsProdFilter
            // 
            this.checkBoxStatisticsProdFilter.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxStatisticsProdFilter.AutoSize = true;
            this.checkBoxStatisticsProdFilter.Location = new System.Drawing.Point(3, 3);
            this.checkBoxStatisticsProdFilter.Name = "checkBoxStatisticsProdFilter";
            this.checkBoxStatisticsProdFilter.Size = new System.Drawing.Size(80, 17);
            this.checkBoxStatisticsProdFilter.TabIndex = 0;
            this.checkBoxStatisticsProdFilter.Text = "Product";
            this.checkBoxStatisticsProdFilter.UseVisualStyleBackColor = true;
            this.checkBoxStatisticsProdFilter.CheckedChanged += new System.EventHandler(this.checkBoxStatisticsProdFilter_CheckedChanged);
            // 
            // numericUpDownStatisticsProdFilter
            // 
            this.numericUpDownStatisticsProdFilter.Location = new System.Drawing.Point(3, 3);
            this.numericUpDownStatisticsProdFilter.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
            this.numericUpDownStatisticsProdFilter.Name = "numericUpDownStatisticsProdFilter";
            this.numericUpDownStatisticsProdFilter.Size = new System.Drawing.Size(80, 20);
            this.numericUpDownStatisticsProdFilter.TabIndex = 1;
            this.numericUpDownStatisticsProdFilter.ValueChanged += new System.EventHandler(this.numericUpDownStatisticsProdFilter_ValueChanged);
            // 
            // label4
            // 
            this.label4.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(3, 3);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(60, 13);
            this.label4.Text = "Date";
            // 
            // dateTimePickerStatisticsProdFilter
            // 
            this.dateTimePickerStatisticsProdFilter.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dateTimePickerStatisticsProdFilter.Location = new System.Drawing.Point(3, 3);
            this.dateTimePickerStatisticsProdFilter.Name = "dateTimePickerStatisticsProdFilter";
            this.dateTimePickerStatisticsProdFilter.Size = new System.Drawing.Size(120, 20);
            this.dateTimePickerStatisticsProdFilter.TabIndex = 2;
            this.dateTimePickerStatisticsProdFilter.Validating += new System.ComponentModel.CancelEventHandler(this.dateTimePickerStatisticsProdFilter_Validating);
            this.dateTimePickerStatisticsProdFilter.ValueChanged += new System.EventHandler(this.dateTimePickerStatisticsProdFilter_ValueChanged);
            // 
            // label5
            // 
            this.label5.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(3, 3);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(60, 13);
            this.label5.Text = "Time";
            this.label5.Click += new System.EventHandler(this.label5_Click);
            // 
            // dateTimePickerStatisticsProdFilterTime
            // 
            this.dateTimePickerStatisticsProdFilterTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.dateTimePickerStatisticsProdFilterTime.Location = new System.Drawing.Point(3, 3);
            this.dateTimePickerStatisticsProdFilterTime.Name = "dateTimePickerStatisticsProdFilterTime";
            this.dateTimePickerStatisticsProdFilterTime.Size = new System.Drawing.Size(120, 20);
            this.dateTimePickerStatisticsProdFilterTime.TabIndex = 3;
            this.dateTimePickerStatisticsProdFilterTime.ValueChanged += new System.EventHandler(this.dateTimePickerStatisticsProdFilterTime_ValueChanged);
            // 
            // label7
            // 
            this.label7.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(3, 3);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(60, 13);
            this.label7.Text = "";
            this.label7.Click += new System.EventHandler(this.label7_Click);
            // 
            // reportViewer1
            // 
            this.reportViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportViewer1.Name = "reportViewer1";
            this.reportViewer1.Size = new System.Drawing.Size(400, 300);
            this.reportViewer1.TabIndex = 1;
            this.reportViewer1.Load += new System.EventHandler(this.reportViewer1_Load_1);
            this.reportViewer1.RenderingBegin += new System.ComponentModel.CancelEventHandler(this.reportViewer1_RenderingBegin);
            this.reportViewer1.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.reportViewer1_RenderingComplete);
            this.reportViewer1.ReportRefresh += new System.ComponentModel.CancelEventHandler(this.reportViewer1_ReportRefresh);
            // 
            // tabPage17
            // 
            this.tabPage17.Controls.Add(this.tableLayoutPanel25);
            this.tabPage17.Name = "tabPage17";
            this.tabPage17.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage17.TabIndex = 16;
            this.tabPage17.Text = "Product statistics";
            this.tabPage17.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel25
            // 
            this.tableLayoutPanel25.ColumnCount = 1;
            this.tableLayoutPanel25.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel25.Controls.Add(this.chart1, 0, 0);
            this.tableLayoutPanel25.Controls.Add(this.tableLayoutPanel27, 0, 1);
            this.tableLayoutPanel25.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel25.Name = "tableLayoutPanel25";
            this.tableLayoutPanel25.RowCount = 2;
            this.tableLayoutPanel25.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 70F));
            this.tableLayoutPanel25.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30F));
            this.tableLayoutPanel25.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel25.TabIndex = 0;
            this.tableLayoutPanel25.Paint += new System.Windows.Forms.PaintEventHandler(this.tableLayoutPanel25_Paint);
            // 
            // chart1
            // 
            this.chart1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chart1.Name = "chart1";
            this.chart1.Size = new System.Drawing.Size(400, 300);
            this.chart1.TabIndex = 0;
            chartArea1.Name = "ChartArea1";
            this.chart1.ChartAreas.Add(chartArea1);
            chartArea2.Name = "ChartArea2";
            this.chart1.ChartAreas.Add(chartArea2);
            chartArea3.Name = "ChartArea3";
            this.chart1.ChartAreas.Add(chartArea3);
            legend1.Name = "Legend1";
            this.chart1.Legends.Add(legend1);
            series1.Name = "Series1";
            this.chart1.Series.Add(series1);
            series2.Name = "Series2";
            this.chart1.Series.Add(series2);
            series3.Name = "Series3";
            this.chart1.Series.Add(series3);
            this.chart1.Click += new System.EventHandler(this.chart1_Click);
            this.chart1.DoubleClick += new System.EventHandler(this.chart1_DoubleClick);
            this.chart1.MouseLeave += new System.EventHandler(this.chart1_MouseLeave);
            this.chart1.MouseMove += new System.Windows.Forms.MouseEventHandler(this.chart1_MouseMove);
            this.chart1.SizeChanged += new System.EventHandler(this.chart1_SizeChanged);
            // 
            // tableLayoutPanel27
            // 
            this.tableLayoutPanel27.ColumnCount = 3;
            this.tableLayoutPanel27.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33F));
            this.tableLayoutPanel27.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33F));
            this.tableLayoutPanel27.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.34F));
            this.tableLayoutPanel27.Controls.Add(this.listView1, 0, 0);
            this.tableLayoutPanel27.Controls.Add(this.listView5, 1, 0);
            this.tableLayoutPanel27.Controls.Add(this.listView10, 2, 0);
            this.tableLayoutPanel27.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel27.Name = "tableLayoutPanel27";
            this.tableLayoutPanel27.RowCount = 1;
            this.tableLayoutPanel27.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel27.Size = new System.Drawing.Size(400, 300);
            this.tableLayoutPanel27.TabIndex = 1;
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader22});
            this.listView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView1.FullRowSelect = true;
            this.listView1.HideSelection = false;
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(400, 300);
            this.listView1.TabIndex = 0;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // listView5
            // 
            this.listView5.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader23});
            this.listView5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView5.FullRowSelect = true;
            this.listView5.HideSelection = false;
            this.listView5.Name = "listView5";
            this.listView5.Size = new System.Drawing.Size(400, 300);
            this.listView5.TabIndex = 1;
            this.listView5.UseCompatibleStateImageBehavior = false;
            this.listView5.View = System.Windows.Forms.View.Details;
            this.listView5.SelectedIndexChanged += new System.EventHandler(this.listView5_SelectedIndexChanged);
            // 
            // listView10
            // 
            this.listView10.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader34});
            this.listView10.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView10.FullRowSelect = true;
            this.listView10.HideSelection = false;
            this.listView10.Name = "listView10";
            this.listView10.Size = new System.Drawing.Size(400, 300);
            this.listView10.TabIndex = 2;
            this.listView10.UseCompatibleStateImageBehavior = false;
            this.listView10.View = System.Windows.Forms.View.Details;
            // 
            // fileToolStripMenuItem
            // 
            this.fileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.devicesToolStripMenuItem,
            this.databaseToolStripMenuItem,
            this.diagnosticsToolStripMenuItem,
            this.reportWizardToolStripMenuItem,
            this.toolStripSeparator9,
            this.exitToolStripMenuItem});
            this.fileToolStripMenuItem.Name = "fileToolStripMenuItem";
            this.fileToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.fileToolStripMenuItem.Text = "&File";
            // 
            // devicesToolStripMenuItem
            // 
            this.devicesToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.loadToolStripMenuItem,
            this.saveToolStripMenuItem});
            this.devicesToolStripMenuItem.Name = "devicesToolStripMenuItem";
            this.devicesToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.devicesToolStripMenuItem.Text = "Devices";
            // 
            // loadToolStripMenuItem
            // 
            this.loadToolStripMenuItem.Name = "loadToolStripMenuItem";
            this.loadToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.loadToolStripMenuItem.Text = "Load...";
            this.loadToolStripMenuItem.Click += new System.EventHandler(this.loadToolStripMenuItem_Click);
            // 
            // saveToolStripMenuItem
            // 
            this.saveToolStripMenuItem.Name = "saveToolStripMenuItem";
            this.saveToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.saveToolStripMenuItem.Text = "Save...";
            this.saveToolStripMenuItem.Click += new System.EventHandler(this.saveToolStripMenuItem_Click);
            // 
            // databaseToolStripMenuItem
            // 
            this.databaseToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.backupToolStripMenuItem,
            this.restoreToolStripMenuItem1,
            this.newToolStripMenuItem,
            this.toolStripSeparator10,
            this.openDatabaseToolStripMenuItem,
            this.switchToExternalDatabaseToolStripMenuItem,
            this.toolStripSeparator11,
            this.sizeInfoToolStripMenuItem});
            this.databaseToolStripMenuItem.Name = "databaseToolStripMenuItem";
            this.databaseToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.databaseToolStripMenuItem.Text = "Database";
            this.databaseToolStripMenuItem.Click += new System.EventHandler(this.databaseToolStripMenuItem_Click);
            // 
            // backupToolStripMenuItem
            // 
            this.backupToolStripMenuItem.Name = "backupToolStripMenuItem";
            this.backupToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.backupToolStripMenuItem.Text = "Backup";
            this.backupToolStripMenuItem.Click += new System.EventHandler(this.backupToolStripMenuItem_Click);
            // 
            // restoreToolStripMenuItem1
            // 
            this.restoreToolStripMenuItem1.Name = "restoreToolStripMenuItem1";
            this.restoreToolStripMenuItem1.Size = new System.Drawing.Size(180, 22);
            this.restoreToolStripMenuItem1.Text = "Restore...";
            this.restoreToolStripMenuItem1.Click += new System.EventHandler(this.restoreToolStripMenuItem1_Click);
            // 
            // newToolStripMenuItem
            // 
            this.newToolStripMenuItem.Name = "newToolStripMenuItem";
            this.newToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.newToolStripMenuItem.Text = "New";
            this.newToolStripMenuItem.Click += new System.EventHandler(this.newToolStripMenuItem_Click);
            // 
            // toolStripSeparator10
            // 
            this.toolStripSeparator10.Name = "toolStripSeparator10";
            this.toolStripSeparator10.Size = new System.Drawing.Size(6, 25);
            // 
            // openDatabaseToolStripMenuItem
            // 
            this.openDatabaseToolStripMenuItem.Name = "openDatabaseToolStripMenuItem";
            this.openDatabaseToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.openDatabaseToolStripMenuItem.Text = "Open...";
            this.openDatabaseToolStripMenuItem.Click += new System.EventHandler(this.openDatabaseToolStripMenuItem_Click);
            // 
            // switchToExternalDatabaseToolStripMenuItem
            // 
            this.switchToExternalDatabaseToolStripMenuItem.Name = "switchToExternalDatabaseToolStripMenuItem";
            this.switchToExternalDatabaseToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.switchToExternalDatabaseToolStripMenuItem.Text = "Switch to external database";
            this.switchToExternalDatabaseToolStripMenuItem.Click += new System.EventHandler(this.switchToExternalDatabaseToolStripMenuItem_Click);
            // 
            // toolStripSeparator11
            // 
            this.toolStripSeparator11.Name = "toolStripSeparator11";
            this.toolStripSeparator11.Size = new System.Drawing.Size(6, 25);
            // 
            // sizeInfoToolStripMenuItem
            // 
            this.sizeInfoToolStripMenuItem.Name = "sizeInfoToolStripMenuItem";
            this.sizeInfoToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.sizeInfoToolStripMenuItem.Text = "Size info";
            this.sizeInfoToolStripMenuItem.Click += new System.EventHandler(this.sizeInfoToolStripMenuItem_Click);
            // 
            // diagnosticsToolStripMenuItem
            // 
            this.diagnosticsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.createZIPToolStripMenuItem});
            this.diagnosticsToolStripMenuItem.Name = "diagnosticsToolStripMenuItem";
            this.diagnosticsToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.diagnosticsToolStripMenuItem.Text = "Diagnostics";
            // 
            // createZIPToolStripMenuItem
            // 
            this.createZIPToolStripMenuItem.Name = "createZIPToolStripMenuItem";
            this.createZIPToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.createZIPToolStripMenuItem.Text = "Create ZIP";
            this.createZIPToolStripMenuItem.Click += new System.EventHandler(this.createZIPToolStripMenuItem_Click);
            // 
            // reportWizardToolStripMenuItem
            // 
            this.reportWizardToolStripMenuItem.Name = "reportWizardToolStripMenuItem";
            this.reportWizardToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.reportWizardToolStripMenuItem.Text = "Report wizard";
            this.reportWizardToolStripMenuItem.Click += new System.EventHandler(this.reportWizardToolStripMenuItem_Click);
            // 
            // toolStripSeparator9
            // 
            this.toolStripSeparator9.Name = "toolStripSeparator9";
            this.toolStripSeparator9.Size = new System.Drawing.Size(6, 25);
            // 
            // exitToolStripMenuItem
            // 
            this.exitToolStripMenuItem.Name = "exitToolStripMenuItem";
            this.exitToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.exitToolStripMenuItem.Text = "E&xit";
            this.exitToolStripMenuItem.Click += new System.EventHandler(this.exitToolStripMenuItem_Click);
            // 
            // optionsToolStripMenuItem
            // 
            this.optionsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.optionsNewUnitToolStripMenuItem,
            this.configurationToolStripMenuItem,
            this.toolStripSeparator6,
            this.updateShark2ToolStripMenuItem,
            this.resetSHARK2ToolStripMenuItem,
            this.presetProductNamesToolStripMenuItem});
            this.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem";
            this.optionsToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.optionsToolStripMenuItem.Text = "&Options";
            // 
            // optionsNewUnitToolStripMenuItem
            // 
            this.optionsNewUnitToolStripMenuItem.Name = "optionsNewUnitToolStripMenuItem";
            this.optionsNewUnitToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.optionsNewUnitToolStripMenuItem.Text = "New unit";
            this.optionsNewUnitToolStripMenuItem.Click += new System.EventHandler(this.optionsNewUnitToolStripMenuItem_Click);
            // 
            // configurationToolStripMenuItem
            // 
            this.configurationToolStripMenuItem.Name = "configurationToolStripMenuItem";
            this.configurationToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.configurationToolStripMenuItem.Text = "Configuration";
            this.configurationToolStripMenuItem.Click += new System.EventHandler(this.configurationToolStripMenuItem_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(6, 25);
            // 
            // updateShark2ToolStripMenuItem
            // 
            this.updateShark2ToolStripMenuItem.Name = "updateShark2ToolStripMenuItem";
            this.updateShark2ToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.updateShark2ToolStripMenuItem.Text = "Firmware update";
            this.updateShark2ToolStripMenuItem.Click += new System.EventHandler(this.updateShark2ToolStripMenuItem_Click);
            // 
            // resetSHARK2ToolStripMenuItem
            // 
            this.resetSHARK2ToolStripMenuItem.Name = "resetSHARK2ToolStripMenuItem";
            this.resetSHARK2ToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.resetSHARK2ToolStripMenuItem.Text = "Restart unit";
            this.resetSHARK2ToolStripMenuItem.Click += new System.EventHandler(this.resetSHARK2ToolStripMenuItem_Click);
            // 
            // presetProductNamesToolStripMenuItem
            // 
            this.presetProductNamesToolStripMenuItem.Name = "presetProductNamesToolStripMenuItem";
            this.presetProductNamesToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.presetProductNamesToolStripMenuItem.Text = "Preset product names";
            this.presetProductNamesToolStripMenuItem.Click += new System.EventHandler(this.presetProductNamesToolStripMenuItem_Click);
            // 
            // aboutToolStripMenuItem
            // 
            this.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem";
            this.aboutToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.aboutToolStripMenuItem.Text = "&About";
            this.aboutToolStripMenuItem.Click += new System.EventHandler(this.aboutToolStripMenuItem_Click);
            // 
            // testToolStripMenuItem
            // 
            this.testToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.optionsToolStripMenuItem1,
            this.aboutToolStripMenuItem1,
            this.exitToolStripMenuItem2});
            this.testToolStripMenuItem.Name = "testToolStripMenuItem";
            this.testToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.testToolStripMenuItem.Text = "Test";
            this.testToolStripMenuItem.Visible = false;
            // 
            // optionsToolStripMenuItem1
            // 
            this.optionsToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.configurationToolStripMenuItem1});
            this.optionsToolStripMenuItem1.Name = "optionsToolStripMenuItem1";
            this.optionsToolStripMenuItem1.Size = new System.Drawing.Size(180, 22);
            this.optionsToolStripMenuItem1.Text = "Options";
            // 
            // configurationToolStripMenuItem1
            // 
            this.configurationToolStripMenuItem1.Name = "configurationToolStripMenuItem1";
            this.configurationToolStripMenuItem1.Size = new System.Drawing.Size(180, 22);
            this.configurationToolStripMenuItem1.Text = "Configuration";
            this.configurationToolStripMenuItem1.Click += new System.EventHandler(this.configurationToolStripMenuItem_Click);
            // 
            // aboutToolStripMenuItem1
            // 
            this.aboutToolStripMenuItem1.Name = "aboutToolStripMenuItem1";
            this.aboutToolStripMenuItem1.Size = new System.Drawing.Size(180, 22);
            this.aboutToolStripMenuItem1.Text = "About";
            this.aboutToolStripMenuItem1.Click += new System.EventHandler(this.aboutToolStripMenuItem_Click);
            // 
            // exitToolStripMenuItem2
            // 
            this.exitToolStripMenuItem2.Name = "exitToolStripMenuItem2";
            this.exitToolStripMenuItem2.Size = new System.Drawing.Size(180, 22);
            this.exitToolStripMenuItem2.Text = "Exit";
            this.exitToolStripMenuItem2.Click += new System.EventHandler(this.exitToolStripMenuItem_Click);
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton1.Name = "toolStripButton1";
            this.toolStripButton1.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton1.Text = "New unit";
            this.toolStripButton1.Click += new System.EventHandler(this.toolStripButton1_Click);
            // 
            // toolStripButton8
            // 
            this.toolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton8.Name = "toolStripButton8";
            this.toolStripButton8.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton8.Text = "Configure unit";
            this.toolStripButton8.Click += new System.EventHandler(this.toolStripButton8_Click);
            // 
            // toolStripButton2
            // 
            this.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton2.Name = "toolStripButton2";
            this.toolStripButton2.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton2.Text = "Configuration";
            this.toolStripButton2.Click += new System.EventHandler(this.toolStripButton2_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton3
            // 
            this.toolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton3.Name = "toolStripButton3";
            this.toolStripButton3.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton3.Text = "Start all";
            this.toolStripButton3.Click += new System.EventHandler(this.toolStripButton3_Click);
            // 
            // toolStripButton4
            // 
            this.toolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton4.Name = "toolStripButton4";
            this.toolStripButton4.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton4.Text = "Stop all";
            this.toolStripButton4.Click += new System.EventHandler(this.toolStripButton4_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton6
            // 
            this.toolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton6.Name = "toolStripButton6";
            this.toolStripButton6.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton6.Text = "Parameters";
            this.toolStripButton6.Click += new System.EventHandler(this.toolStripButton6_Click);
            // 
            // toolStripButton7
            // 
            this.toolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton7.Name = "toolStripButton7";
            this.toolStripButton7.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton7.Text = "IFS";
            this.toolStripButton7.Click += new System.EventHandler(this.toolStripButton7_Click);
            // 
            // toolStripButton5
            // 
            this.toolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripButton5.Name = "toolStripButton5";
            this.toolStripButton5.Size = new System.Drawing.Size(180, 22);
            this.toolStripButton5.Text = "Lock";
            this.toolStripButton5.Click += new System.EventHandler(this.toolStripButton5_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            this.toolStripLabel1.Size = new System.Drawing.Size(180, 22);
            this.toolStripLabel1.Text = "";
            this.toolStripLabel1.Click += new System.EventHandler(this.toolStripLabel1_Click);
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new System.Drawing.Size(180, 22);
            this.toolStripStatusLabel1.Text = "";
            // 
            // toolStripStatusLabel2
            // 
            this.toolStripStatusLabel2.Name = "toolStripStatusLabel2";
            this.toolStripStatusLabel2.Size = new System.Drawing.Size(180, 22);
            this.toolStripStatusLabel2.Text = "";
            // 
            // toolStripStatusLabel3
            // 
            this.toolStripStatusLabel3.Name = "toolStripStatusLabel3";
            this.toolStripStatusLabel3.Size = new System.Drawing.Size(180, 22);
            this.toolStripStatusLabel3.Text = "";
            // 
            // toolStripStatusLabel4
            // 
            this.toolStripStatusLabel4.Name = "toolStripStatusLabel4";
            this.toolStripStatusLabel4.Size = new System.Drawing.Size(180, 22);
            this.toolStripStatusLabel4.Text = "";
            // 
            // toolStripStatusLabel5
            // 
            this.toolStripStatusLabel5.Name = "toolStripStatusLabel5";
            this.toolStripStatusLabel5.Size = new System.Drawing.Size(180, 22);
            this.toolStripStatusLabel5.Text = "";
            // 
            // toolStripStatusLabel6
            // 
            this.toolStripStatusLabel6.Name = "toolStripStatusLabel6";
            this.toolStripStatusLabel6.Size = new System.Drawing.Size(180, 22);
            this.toolStripStatusLabel6.Text = "";
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.startToolStripMenuItem,
            this.stopToolStripMenuItem,
            this.toolStripSeparator1,
            this.configureToolStripMenuItem,
            this.deleteToolStripMenuItem,
            this.toolStripSeparator7,
            this.resetMetalCounterToolStripMenuItem,
            this.resetProductCounterToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(200, 212);
            // 
            // startToolStripMenuItem
            // 
            this.startToolStripMenuItem.Name = "startToolStripMenuItem";
            this.startToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.startToolStripMenuItem.Text = "Start";
            this.startToolStripMenuItem.Click += new System.EventHandler(this.configureStartToolStripMenuItem_Click);
            // 
            // stopToolStripMenuItem
            // 
            this.stopToolStripMenuItem.Name = "stopToolStripMenuItem";
            this.stopToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.stopToolStripMenuItem.Text = "Stop";
            this.stopToolStripMenuItem.Click += new System.EventHandler(this.stopToolStripMenuItem_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // configureToolStripMenuItem
            // 
            this.configureToolStripMenuItem.Name = "configureToolStripMenuItem";
            this.configureToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.configureToolStripMenuItem.Text = "Configure";
            this.configureToolStripMenuItem.Click += new System.EventHandler(this.configureToolStripMenuItem_Click_1);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            this.deleteToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.deleteToolStripMenuItem.Text = "Delete";
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
            // 
            // toolStripSeparator7
            // 
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            this.toolStripSeparator7.Size = new System.Drawing.Size(6, 25);
            // 
            // resetMetalCounterToolStripMenuItem
            // 
            this.resetMetalCounterToolStripMenuItem.Name = "resetMetalCounterToolStripMenuItem";
            this.resetMetalCounterToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.resetMetalCounterToolStripMenuItem.Text = "Reset metal counter";
            this.resetMetalCounterToolStripMenuItem.Click += new System.EventHandler(this.resetMetalCounterToolStripMenuItem_Click);
            // 
            // resetProductCounterToolStripMenuItem
            // 
            this.resetProductCounterToolStripMenuItem.Name = "resetProductCounterToolStripMenuItem";
            this.resetProductCounterToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.resetProductCounterToolStripMenuItem.Text = "Reset product counter";
            this.resetProductCounterToolStripMenuItem.Click += new System.EventHandler(this.resetProductCounterToolStripMenuItem_Click);
            // 
            // contextMenuStrip2
            // 
            this.contextMenuStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.startAllToolStripMenuItem,
            this.stopAllToolStripMenuItem,
            this.toolStripSeparator8,
            this.addNewUnitToolStripMenuItem,
            this.resetAllMetalCountersToolStripMenuItem,
            this.resetAllProductCountersToolStripMenuItem});
            this.contextMenuStrip2.Name = "contextMenuStrip2";
            this.contextMenuStrip2.Size = new System.Drawing.Size(200, 160);
            // 
            // startAllToolStripMenuItem
            // 
            this.startAllToolStripMenuItem.Name = "startAllToolStripMenuItem";
            this.startAllToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.startAllToolStripMenuItem.Text = "Start all";
            this.startAllToolStripMenuItem.Click += new System.EventHandler(this.startAllToolStripMenuItem_Click);
            // 
            // stopAllToolStripMenuItem
            // 
            this.stopAllToolStripMenuItem.Name = "stopAllToolStripMenuItem";
            this.stopAllToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.stopAllToolStripMenuItem.Text = "Stop all";
            this.stopAllToolStripMenuItem.Click += new System.EventHandler(this.stopAllToolStripMenuItem_Click);
            // 
            // toolStripSeparator8
            // 
            this.toolStripSeparator8.Name = "toolStripSeparator8";
            this.toolStripSeparator8.Size = new System.Drawing.Size(6, 25);
            // 
            // addNewUnitToolStripMenuItem
            // 
            this.addNewUnitToolStripMenuItem.Name = "addNewUnitToolStripMenuItem";
            this.addNewUnitToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.addNewUnitToolStripMenuItem.Text = "Add new unit";
            this.addNewUnitToolStripMenuItem.Click += new System.EventHandler(this.addNewUnitToolStripMenuItem_Click);
            // 
            // resetAllMetalCountersToolStripMenuItem
            // 
            this.resetAllMetalCountersToolStripMenuItem.Name = "resetAllMetalCountersToolStripMenuItem";
            this.resetAllMetalCountersToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.resetAllMetalCountersToolStripMenuItem.Text = "Reset all metal counters";
            this.resetAllMetalCountersToolStripMenuItem.Click += new System.EventHandler(this.resetAllMetalCountersToolStripMenuItem_Click);
            // 
            // resetAllProductCountersToolStripMenuItem
            // 
            this.resetAllProductCountersToolStripMenuItem.Name = "resetAllProductCountersToolStripMenuItem";
            this.resetAllProductCountersToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.resetAllProductCountersToolStripMenuItem.Text = "Reset all product counters";
            this.resetAllProductCountersToolStripMenuItem.Click += new System.EventHandler(this.resetAllProductCountersToolStripMenuItem_Click);
            // 
            // contextMenuStrip3
            // 
            this.contextMenuStrip3.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.restoreToolStripMenuItem,
            this.toolStripSeparator2,
            this.exitToolStripMenuItem1});
            this.contextMenuStrip3.Name = "contextMenuStrip3";
            this.contextMenuStrip3.Size = new System.Drawing.Size(200, 82);
            // 
            // restoreToolStripMenuItem
            // 
            this.restoreToolStripMenuItem.Name = "restoreToolStripMenuItem";
            this.restoreToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.restoreToolStripMenuItem.Text = "Restore";
            this.restoreToolStripMenuItem.Click += new System.EventHandler(this.restoreToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // exitToolStripMenuItem1
            // 
            this.exitToolStripMenuItem1.Name = "exitToolStripMenuItem1";
            this.exitToolStripMenuItem1.Size = new System.Drawing.Size(180, 22);
            this.exitToolStripMenuItem1.Text = "Exit";
            this.exitToolStripMenuItem1.Click += new System.EventHandler(this.exitToolStripMenuItem1_Click);
            // 
            // contextMenuListView
            // 
            this.contextMenuListView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1,
            this.toolStripMenuItem2});
            this.contextMenuListView.Name = "contextMenuListView";
            this.contextMenuListView.Size = new System.Drawing.Size(200, 56);
            this.contextMenuListView.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuListView_Opening);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem1.Text = "Show in metal report";
            this.toolStripMenuItem1.Click += new System.EventHandler(this.toolStripMenuItem1_Click);
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(180, 22);
            this.toolStripMenuItem2.Text = "Show in unit events";
            this.toolStripMenuItem2.Click += new System.EventHandler(this.toolStripMenuItem2_Click);
            // 
            // contextMenuStripGroups
            // 
            this.contextMenuStripGroups.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addGroupToolStripMenuItem,
            this.deleteGroupToolStripMenuItem});
            this.contextMenuStripGroups.Name = "contextMenuStripGroups";
            this.contextMenuStripGroups.Size = new System.Drawing.Size(200, 56);
            // 
            // addGroupToolStripMenuItem
            // 
            this.addGroupToolStripMenuItem.Name = "addGroupToolStripMenuItem";
            this.addGroupToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.addGroupToolStripMenuItem.Text = "Add product";
            this.addGroupToolStripMenuItem.Click += new System.EventHandler(this.addGroupToolStripMenuItem_Click);
            // 
            // deleteGroupToolStripMenuItem
            // 
            this.deleteGroupToolStripMenuItem.Name = "deleteGroupToolStripMenuItem";
            this.deleteGroupToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.deleteGroupToolStripMenuItem.Text = "Delete group";
            this.deleteGroupToolStripMenuItem.Click += new System.EventHandler(this.deleteGroupToolStripMenuItem_Click);
            // 
            // contextMenuStripProducts
            // 
            this.contextMenuStripProducts.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.deleteProductToolStripMenuItem});
            this.contextMenuStripProducts.Name = "contextMenuStripProducts";
            this.contextMenuStripProducts.Size = new System.Drawing.Size(200, 30);
            this.contextMenuStripProducts.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStripProducts_Opening);
            // 
            // deleteProductToolStripMenuItem
            // 
            this.deleteProductToolStripMenuItem.Name = "deleteProductToolStripMenuItem";
            this.deleteProductToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.deleteProductToolStripMenuItem.Text = "Delete product";
            this.deleteProductToolStripMenuItem.Click += new System.EventHandler(this.deleteProductToolStripMenuItem_Click);
            // 
            // contextMenuStripRoot
            // 
            this.contextMenuStripRoot.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addNewGroupToolStripMenuItem});
            this.contextMenuStripRoot.Name = "contextMenuStripRoot";
            this.contextMenuStripRoot.Size = new System.Drawing.Size(200, 30);
            // 
            // addNewGroupToolStripMenuItem
            // 
            this.addNewGroupToolStripMenuItem.Name = "addNewGroupToolStripMenuItem";
            this.addNewGroupToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.addNewGroupToolStripMenuItem.Text = "Add group";
            this.addNewGroupToolStripMenuItem.Click += new System.EventHandler(this.addNewGroupToolStripMenuItem_Click);
            // 
            // contextMenuStripProductAssignments
            // 
            this.contextMenuStripProductAssignments.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.removeAssignmentToolStripMenuItem});
            this.contextMenuStripProductAssignments.Name = "contextMenuStripProductAssignments";
            this.contextMenuStripProductAssignments.Size = new System.Drawing.Size(200, 30);
            // 
            // removeAssignmentToolStripMenuItem
            // 
            this.removeAssignmentToolStripMenuItem.Name = "removeAssignmentToolStripMenuItem";
            this.removeAssignmentToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.removeAssignmentToolStripMenuItem.Text = "Remove assignment";
            this.removeAssignmentToolStripMenuItem.Click += new System.EventHandler(this.removeAssignmentToolStripMenuItem_Click);
            // 
            // contextMenuXray
            // 
            this.contextMenuXray.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.showRejectReportToolStripMenuItem});
            this.contextMenuXray.Name = "contextMenuXray";
            this.contextMenuXray.Size = new System.Drawing.Size(200, 30);
            // 
            // showRejectReportToolStripMenuItem
            // 
            this.showRejectReportToolStripMenuItem.Name = "showRejectReportToolStripMenuItem";
            this.showRejectReportToolStripMenuItem.Size = new System.Drawing.Size(180, 22);
            this.showRejectReportToolStripMenuItem.Text = "Show reject report";
            this.showRejectReportToolStripMenuItem.Click += new System.EventHandler(this.showRejectReportToolStripMenuItem_Click);
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Date/Time";
            this.columnHeader2.Width = 140;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Amplitude";
            this.columnHeader3.Width = 70;
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "Phase";
            this.columnHeader4.Width = 60;
            // 
            // columnHeader5
            // 
            this.columnHeader5.Text = "Unit";
            this.columnHeader5.Width = 50;
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "Metal counter";
            this.columnHeader6.Width = 90;
            // 
            // columnHeader11
            // 
            this.columnHeader11.Text = "Product counter";
            this.columnHeader11.Width = 100;
            // 
            // columnHeader13
            // 
            this.columnHeader13.Text = "Position";
            this.columnHeader13.Width = 70;
            // 
            // columnHeader20
            // 
            this.columnHeader20.Text = "Board ID";
            this.columnHeader20.Width = 70;
            // 
            // columnHeader21
            // 
            this.columnHeader21.Text = "Batch";
            this.columnHeader21.Width = 60;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "ID";
            this.columnHeader1.Width = 50;
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "Date/Time";
            this.columnHeader7.Width = 140;
            // 
            // columnHeader8
            // 
            this.columnHeader8.Text = "Event";
            this.columnHeader8.Width = 400;
            // 
            // columnHeader9
            // 
            this.columnHeader9.Text = "Unit";
            this.columnHeader9.Width = 50;
            // 
            // columnHeader12
            // 
            this.columnHeader12.Text = "Product";
            this.columnHeader12.Width = 200;
            // 
            // columnHeader39
            // 
            this.columnHeader39.Text = "Count";
            this.columnHeader39.Width = 80;
            // 
            // columnHeader10
            // 
            this.columnHeader10.Text = "Name";
            this.columnHeader10.Width = 150;
            // 
            // columnHeader14
            // 
            this.columnHeader14.Text = "Value";
            this.columnHeader14.Width = 100;
            // 
            // columnHeader15
            // 
            this.columnHeader15.Text = "Unit";
            this.columnHeader15.Width = 60;
            // 
            // columnHeader16
            // 
            this.columnHeader16.Text = "Date";
            this.columnHeader16.Width = 90;
            // 
            // columnHeader17
            // 
            this.columnHeader17.Text = "Time";
            this.columnHeader17.Width = 80;
            // 
            // columnHeader18
            // 
            this.columnHeader18.Text = "Event";
            this.columnHeader18.Width = 250;
            // 
            // columnHeader19
            // 
            this.columnHeader19.Text = "Unit";
            this.columnHeader19.Width = 50;
            // 
            // columnHeaderID
            // 
            this.columnHeaderID.Text = "ID";
            this.columnHeaderID.Width = 60;
            // 
            // columnHeaderDate
            // 
            this.columnHeaderDate.Text = "Date";
            this.columnHeaderDate.Width = 90;
            // 
            // columnHeaderTime
            // 
            this.columnHeaderTime.Text = "Time";
            this.columnHeaderTime.Width = 80;
            // 
            // columnHeaderDesc
            // 
            this.columnHeaderDesc.Text = "Description";
            this.columnHeaderDesc.Width = 200;
            // 
            // columnHeaderContam
            // 
            this.columnHeaderContam.Text = "Image";
            this.columnHeaderContam.Width = 150;
            // 
            // columnHeader24
            // 
            this.columnHeader24.Text = "Board ID";
            this.columnHeader24.Width = 70;
            // 
            // columnHeader25
            // 
            this.columnHeader25.Text = "Date";
            this.columnHeader25.Width = 90;
            // 
            // columnHeader26
            // 
            this.columnHeader26.Text = "Time";
            this.columnHeader26.Width = 80;
            // 
            // columnHeader28
            // 
            this.columnHeader28.Text = "Product";
            this.columnHeader28.Width = 120;
            // 
            // columnHeader27
            // 
            this.columnHeader27.Text = "Contaminations";
            this.columnHeader27.Width = 100;
            // 
            // columnHeader29
            // 
            this.columnHeader29.Text = "No.";
            this.columnHeader29.Width = 50;
            // 
            // columnHeader30
            // 
            this.columnHeader30.Text = "X (mm)";
            this.columnHeader30.Width = 70;
            // 
            // columnHeader31
            // 
            this.columnHeader31.Text = "Y (mm)";
            this.columnHeader31.Width = 70;
            // 
            // columnHeader32
            // 
            this.columnHeader32.Text = "Size";
            this.columnHeader32.Width = 60;
            // 
            // columnHeader33
            // 
            this.columnHeader33.Text = "Lane";
            this.columnHeader33.Width = 60;
            // 
            // columnHeader35
            // 
            this.columnHeader35.Text = "Product Nr.";
            this.columnHeader35.Width = 80;
            // 
            // columnHeader36
            // 
            this.columnHeader36.Text = "Code";
            this.columnHeader36.Width = 80;
            // 
            // columnHeader37
            // 
            this.columnHeader37.Text = "Name";
            this.columnHeader37.Width = 150;
            // 
            // columnHeader38
            // 
            this.columnHeader38.Text = "Group";
            this.columnHeader38.Width = 100;
            // 
            // columnHeaderBatchIndex
            // 
            this.columnHeaderBatchIndex.Text = "Batch";
            this.columnHeaderBatchIndex.Width = 60;
            // 
            // columnHeaderDateTimeStart
            // 
            this.columnHeaderDateTimeStart.Text = "Start";
            this.columnHeaderDateTimeStart.Width = 130;
            // 
            // columnHeaderDateTimeEnd
            // 
            this.columnHeaderDateTimeEnd.Text = "End";
            this.columnHeaderDateTimeEnd.Width = 130;
            // 
            // columnHeaderProductNr
            // 
            this.columnHeaderProductNr.Text = "Product Nr.";
            this.columnHeaderProductNr.Width = 80;
            // 
            // columnHeaderBatchSize
            // 
            this.columnHeaderBatchSize.Text = "Size";
            this.columnHeaderBatchSize.Width = 60;
            // 
            // columnHeaderUnitNr
            // 
            this.columnHeaderUnitNr.Text = "Unit";
            this.columnHeaderUnitNr.Width = 50;
            // 
            // columnHeaderProductName
            // 
            this.columnHeaderProductName.Text = "Product";
            this.columnHeaderProductName.Width = 150;
            // 
            // columnHeader22
            // 
            this.columnHeader22.Text = "Unit state";
            this.columnHeader22.Width = 200;
            // 
            // columnHeader23
            // 
            this.columnHeader23.Text = "Unit state";
            this.columnHeader23.Width = 200;
            // 
            // columnHeader34
            // 
            this.columnHeader34.Text = "Unit state";
            this.columnHeader34.Width = 200;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.HeaderText = "DateTime";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn8
            // 
            this.dataGridViewTextBoxColumn8.HeaderText = "Unit";
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            this.dataGridViewTextBoxColumn8.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn9
            // 
            this.dataGridViewTextBoxColumn9.HeaderText = "Amplitude";
            this.dataGridViewTextBoxColumn9.Name = "dataGridViewTextBoxColumn9";
            this.dataGridViewTextBoxColumn9.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn10
            // 
            this.dataGridViewTextBoxColumn10.HeaderText = "Phase";
            this.dataGridViewTextBoxColumn10.Name = "dataGridViewTextBoxColumn10";
            this.dataGridViewTextBoxColumn10.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn11
            // 
            this.dataGridViewTextBoxColumn11.HeaderText = "Metal counter";
            this.dataGridViewTextBoxColumn11.Name = "dataGridViewTextBoxColumn11";
            this.dataGridViewTextBoxColumn11.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn12
            // 
            this.dataGridViewTextBoxColumn12.HeaderText = "Product counter";
            this.dataGridViewTextBoxColumn12.Name = "dataGridViewTextBoxColumn12";
            this.dataGridViewTextBoxColumn12.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn13
            // 
            this.dataGridViewTextBoxColumn13.HeaderText = "Unit Nr.";
            this.dataGridViewTextBoxColumn13.Name = "dataGridViewTextBoxColumn13";
            this.dataGridViewTextBoxColumn13.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn14
            // 
            this.dataGridViewTextBoxColumn14.HeaderText = "Name";
            this.dataGridViewTextBoxColumn14.Name = "dataGridViewTextBoxColumn14";
            this.dataGridViewTextBoxColumn14.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn15
            // 
            this.dataGridViewTextBoxColumn15.HeaderText = "Description";
            this.dataGridViewTextBoxColumn15.Name = "dataGridViewTextBoxColumn15";
            this.dataGridViewTextBoxColumn15.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn16
            // 
            this.dataGridViewTextBoxColumn16.HeaderText = "Type";
            this.dataGridViewTextBoxColumn16.Name = "dataGridViewTextBoxColumn16";
            this.dataGridViewTextBoxColumn16.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn17
            // 
            this.dataGridViewTextBoxColumn17.HeaderText = "COM port";
            this.dataGridViewTextBoxColumn17.Name = "dataGridViewTextBoxColumn17";
            this.dataGridViewTextBoxColumn17.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn18
            // 
            this.dataGridViewTextBoxColumn18.HeaderText = "Baud rate";
            this.dataGridViewTextBoxColumn18.Name = "dataGridViewTextBoxColumn18";
            this.dataGridViewTextBoxColumn18.ReadOnly = true;
            // 
            // UnitActive
            // 
            this.UnitActive.HeaderText = "Active";
            this.UnitActive.Name = "UnitActive";
            this.UnitActive.ReadOnly = true;
            // 
            // DiagnosticActiv
            // 
            this.DiagnosticActiv.HeaderText = "Analysis data";
            this.DiagnosticActiv.Name = "DiagnosticActiv";
            this.DiagnosticActiv.ReadOnly = true;
            // 
            // DatabaseName
            // 
            this.DatabaseName.HeaderText = "Database";
            this.DatabaseName.Name = "DatabaseName";
            this.DatabaseName.ReadOnly = true;
            // 
            // MetalCounter
            // 
            this.MetalCounter.HeaderText = "Metal counter";
            this.MetalCounter.Name = "MetalCounter";
            this.MetalCounter.ReadOnly = true;
            // 
            // TotalCounter
            // 
            this.TotalCounter.HeaderText = "Total counter";
            this.TotalCounter.Name = "TotalCounter";
            this.TotalCounter.ReadOnly = true;
            // 
            // SQLEx
            // 
            this.SQLEx.HeaderText = "SQL errors";
            this.SQLEx.Name = "SQLEx";
            this.SQLEx.ReadOnly = true;
            // 
            // ExText
            // 
            this.ExText.HeaderText = "Last exception";
            this.ExText.Name = "ExText";
            this.ExText.ReadOnly = true;
            // 
            // DataGridViewColumnDateTime
            // 
            this.DataGridViewColumnDateTime.HeaderText = "Date/Time";
            this.DataGridViewColumnDateTime.Name = "DataGridViewColumnDateTime";
            this.DataGridViewColumnDateTime.ReadOnly = true;
            // 
            // DataGridViewColumnBatchNumber
            // 
            this.DataGridViewColumnBatchNumber.HeaderText = "Batch";
            this.DataGridViewColumnBatchNumber.Name = "DataGridViewColumnBatchNumber";
            this.DataGridViewColumnBatchNumber.ReadOnly = true;
            // 
            // DataGridViewColumnNumberProduct
            // 
            this.DataGridViewColumnNumberProduct.HeaderText = "Product Nr.";
            this.DataGridViewColumnNumberProduct.Name = "DataGridViewColumnNumberProduct";
            this.DataGridViewColumnNumberProduct.ReadOnly = true;
            // 
            // DataGridViewColumnWeightProduct
            // 
            this.DataGridViewColumnWeightProduct.HeaderText = "Weight";
            this.DataGridViewColumnWeightProduct.Name = "DataGridViewColumnWeightProduct";
            this.DataGridViewColumnWeightProduct.ReadOnly = true;
            // 
            // DataGridViewColumnGradeProduct
            // 
            this.DataGridViewColumnGradeProduct.HeaderText = "Grade";
            this.DataGridViewColumnGradeProduct.Name = "DataGridViewColumnGradeProduct";
            this.DataGridViewColumnGradeProduct.ReadOnly = true;
            // 
            // DataGridViewColumnWeightPass
            // 
            this.DataGridViewColumnWeightPass.HeaderText = "Pass weight";
            this.DataGridViewColumnWeightPass.Name = "DataGridViewColumnWeightPass";
            this.DataGridViewColumnWeightPass.ReadOnly = true;
            // 
            // DataGridViewColumnWeightAvg
            // 
            this.DataGridViewColumnWeightAvg.HeaderText = "Average";
            this.DataGridViewColumnWeightAvg.Name = "DataGridViewColumnWeightAvg";
            this.DataGridViewColumnWeightAvg.ReadOnly = true;
            // 
            // DataGridViewColumnWeightTare
            // 
            this.DataGridViewColumnWeightTare.HeaderText = "Tare";
            this.DataGridViewColumnWeightTare.Name = "DataGridViewColumnWeightTare";
            this.DataGridViewColumnWeightTare.ReadOnly = true;
            // 
            // DataGridViewColumnWeightTU2
            // 
            this.DataGridViewColumnWeightTU2.HeaderText = "TU2";
            this.DataGridViewColumnWeightTU2.Name = "DataGridViewColumnWeightTU2";
            this.DataGridViewColumnWeightTU2.ReadOnly = true;
            // 
            // DataGridViewColumnWeightTU1
            // 
            this.DataGridViewColumnWeightTU1.HeaderText = "TU1";
            this.DataGridViewColumnWeightTU1.Name = "DataGridViewColumnWeightTU1";
            this.DataGridViewColumnWeightTU1.ReadOnly = true;
            // 
            // DataGridViewColumnWeightTO1
            // 
            this.DataGridViewColumnWeightTO1.HeaderText = "TO1";
            this.DataGridViewColumnWeightTO1.Name = "DataGridViewColumnWeightTO1";
            this.DataGridViewColumnWeightTO1.ReadOnly = true;
            // 
            // DataGridViewColumnWeightTO2
            // 
            this.DataGridViewColumnWeightTO2.HeaderText = "TO2";
            this.DataGridViewColumnWeightTO2.Name = "DataGridViewColumnWeightTO2";
            this.DataGridViewColumnWeightTO2.ReadOnly = true;
            // 
            // DataGridViewColumnCountTotal
            // 
            this.DataGridViewColumnCountTotal.HeaderText = "Total";
            this.DataGridViewColumnCountTotal.Name = "DataGridViewColumnCountTotal";
            this.DataGridViewColumnCountTotal.ReadOnly = true;
            // 
            // DataGridViewColumnCountPass
            // 
            this.DataGridViewColumnCountPass.HeaderText = "Pass";
            this.DataGridViewColumnCountPass.Name = "DataGridViewColumnCountPass";
            this.DataGridViewColumnCountPass.ReadOnly = true;
            // 
            // DataGridViewColumnCountUnder
            // 
            this.DataGridViewColumnCountUnder.HeaderText = "Under";
            this.DataGridViewColumnCountUnder.Name = "DataGridViewColumnCountUnder";
            this.DataGridViewColumnCountUnder.ReadOnly = true;
            // 
            // DataGridViewColumnCountOver
            // 
            this.DataGridViewColumnCountOver.HeaderText = "Over";
            this.DataGridViewColumnCountOver.Name = "DataGridViewColumnCountOver";
            this.DataGridViewColumnCountOver.ReadOnly = true;
            // 
            // DataGridViewColumnCountMetal
            // 
            this.DataGridViewColumnCountMetal.HeaderText = "Metal";
            this.DataGridViewColumnCountMetal.Name = "DataGridViewColumnCountMetal";
            this.DataGridViewColumnCountMetal.ReadOnly = true;
            // 
            // DataGridViewColumnCountInvalid
            // 
            this.DataGridViewColumnCountInvalid.HeaderText = "Invalid";
            this.DataGridViewColumnCountInvalid.Name = "DataGridViewColumnCountInvalid";
            this.DataGridViewColumnCountInvalid.ReadOnly = true;
            // 
            // imageListTreeView
            // 
            this.imageListTreeView.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageListTreeView.ImageSize = new System.Drawing.Size(16, 16);
            this.imageListTreeView.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Gray));
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Purple));
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Blue));
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Orange));
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Green));
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Red));
            this.imageListTreeView.Images.Add(UnitStateImage(System.Drawing.Color.Transparent));
            // 
            // MetalDataSet
            // 
            this.MetalDataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // MetalTableAdapter
            // 
            // 
            // unitsTableAdapter
            // 
            // 
            // timer1
            // 
            this.timer1.Interval = 1000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // EventsBindingSource
            // 
            this.EventsBindingSource.CurrentChanged += new System.EventHandler(this.EventsBindingSource_CurrentChanged);
            // 
            // EventsDataSet
            // 
            this.EventsDataSet.DataSetName = "SharkNetIIDataSet";
            this.EventsDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // EventsTableAdapter
            // 
            // 
            // ParameterDataSet
            // 
            this.ParameterDataSet.DataSetName = "SharkNetIIDataSet";
            this.ParameterDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ParameterBindingSource
            // 
            this.ParameterBindingSource.DataMember = "Parameter";
            this.ParameterBindingSource.DataSource = this.ParameterDataSet;
            // 
            // ParameterTableAdapter
            // 
            // 
            // paraUpdateTableAdapter
            // 
            // 
            // notifyIcon1
            // 
            this.notifyIcon1.BalloonTipText = "SHARKNET 2";
            this.notifyIcon1.ContextMenuStrip = this.contextMenuStrip3;
            this.notifyIcon1.Icon = global::SharkNet2cs.Properties.Resources.Shark32;
            this.notifyIcon1.Text = "SHARKNET 2";
            this.notifyIcon1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.notifyIcon1_MouseClick);
            this.notifyIcon1.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.notifyIcon1_MouseDoubleClick);
            // 
            // productCountTableAdapter
            // 
            // 
            // combiDataSet
            // 
            this.combiDataSet.DataSetName = "CombiParamDataSet";
            this.combiDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // combiParamTableAdapter
            // 
            // 
            // SharkNetIIDataSet
            // 
            this.SharkNetIIDataSet.DataSetName = "SharkNetIIDataSet";
            this.SharkNetIIDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // timerIFSPrint
            // 
            this.timerIFSPrint.Interval = 1000;
            this.timerIFSPrint.Tick += new System.EventHandler(this.timerIFSPrint_Tick);
            // 
            // timerReportUpdate
            // 
            this.timerReportUpdate.Interval = 1000;
            this.timerReportUpdate.Tick += new System.EventHandler(this.timerReportUpdate_Tick);
            // 
            // cWDataSet
            // 
            this.cWDataSet.DataSetName = "CWDataSet";
            this.cWDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // productWeightsTableAdapter
            // 
            // 
            // batchesTableAdapter
            // 
            // 
            // printDocument1
            // 
            this.printDocument1.BeginPrint += new System.Drawing.Printing.PrintEventHandler(this.printDocument1_BeginPrint);
            this.printDocument1.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(this.printDocument1_PrintPage);
            // 
            // productGroupsTableAdapter
            // 
            // 
            // productNamesTableAdapter
            // 
            // 
            // productMapTableAdapter
            // 
            // 
            // productViewTableAdapter
            // 
            // 
            // productListViewTableAdapter
            // 
            // 
            // timerDBCheck
            // 
            this.timerDBCheck.Interval = 60000;
            this.timerDBCheck.Tick += new System.EventHandler(this.timerDBCheck_Tick);
            // 
            // paramSheetTableAdapter1
            // 
            // 
            // paramSheetBindingSource
            // 
            this.paramSheetBindingSource.DataMember = "ParamSheet";
            this.paramSheetBindingSource.DataSource = this.SharkNetIIDataSet;
            // 
            // paramSheetDataSet
            // 
            this.paramSheetDataSet.DataSetName = "paramSheetDataSet";
            this.paramSheetDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // paramSheetTableAdapter
            // 
            // 
            // timerDateTimePicker
            // 
            this.timerDateTimePicker.Interval = 3000;
            this.timerDateTimePicker.Tick += new System.EventHandler(this.timerDateTimePicker_Tick);
            // 
            // metalEventTableAdapter
            // 
            // 
            // productListViewTableAdapter1
            // 
            // 
            // timerMemoryLog
            // 
            this.timerMemoryLog.Interval = 60000;
            this.timerMemoryLog.Tick += new System.EventHandler(this.timerMemoryLog_Tick);
            // 
            // productNameTableAdapter
            // 
            // 
            // combiParamTableAdapter1
            // 
            // 
            // timerParamSheet
            // 
            this.timerParamSheet.Enabled = true;
            this.timerParamSheet.Interval = 1000;
            this.timerParamSheet.Tick += new System.EventHandler(this.timerParamSheet_Tick);
            // 
            // timerReportTask
            // 
            this.timerReportTask.Interval = 60000;
            this.timerReportTask.Tick += new System.EventHandler(this.timerReportTask_Tick);
            // 
            // metalStatisticsTableAdapter
            // 
            // 
            // metalStatisticsTableAdapter1
            // 
            // 
            // MetalStatisticDataSet
            // 
            this.MetalStatisticDataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalStatisticDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // MetalStatistic2DataSet
            // 
            this.MetalStatistic2DataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalStatistic2DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // MetalStatisticAmpDataSet
            // 
            this.MetalStatisticAmpDataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalStatisticAmpDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // MetalStatisticAmp2DataSet
            // 
            this.MetalStatisticAmp2DataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalStatisticAmp2DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // MetalStatisticAmp3DataSet
            // 
            this.MetalStatisticAmp3DataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalStatisticAmp3DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // MetalStatisticAmp4DataSet
            // 
            this.MetalStatisticAmp4DataSet.DataSetName = "SharkNetIIDataSet";
            this.MetalStatisticAmp4DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // eventsPVSStatisticsTableAdapter
            // 
            // 
            // EventsPVSDataSet
            // 
            this.EventsPVSDataSet.DataSetName = "SharkNetIIDataSet";
            this.EventsPVSDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // EventsPVS2DataSet
            // 
            this.EventsPVS2DataSet.DataSetName = "SharkNetIIDataSet";
            this.EventsPVS2DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // eventStandbyStatisticsTableAdapter
            // 
            // 
            // combiParamTableAdapter2
            // 
            // 
            // EventStandbyStatisticsDataSet
            // 
            this.EventStandbyStatisticsDataSet.DataSetName = "SharkNetIIDataSet";
            this.EventStandbyStatisticsDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // EventStandbyStatistics2DataSet
            // 
            this.EventStandbyStatistics2DataSet.DataSetName = "SharkNetIIDataSet";
            this.EventStandbyStatistics2DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // EventStandbyStatistics3DataSet
            // 
            this.EventStandbyStatistics3DataSet.DataSetName = "SharkNetIIDataSet";
            this.EventStandbyStatistics3DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // metalProductStatisticsTableAdapter
            // 
            // 
            // metalProductStatisticsDataSet
            // 
            this.metalProductStatisticsDataSet.DataSetName = "SharkNetIIDataSet";
            this.metalProductStatisticsDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // sHARKNET2DataSet
            // 
            this.sHARKNET2DataSet.DataSetName = "SHARKNET2DataSet";
            this.sHARKNET2DataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // productInfoTableAdapter
            // 
            // 
            // timerDBCountOpSys
            // 
            this.timerDBCountOpSys.Interval = 60000;
            this.timerDBCountOpSys.Tick += new System.EventHandler(this.timerDBCountOpSys_Tick);
            // 
            // timerDBOpSys
            // 
            this.timerDBOpSys.Interval = 60000;
            this.timerDBOpSys.Tick += new System.EventHandler(this.timerDBOpSys_Tick);
            // 
            // unitStateTableAdapter
            // 
            // 
            // UnitStateDataSet1
            // 
            this.UnitStateDataSet1.DataSetName = "SharkNetIIDataSet";
            this.UnitStateDataSet1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // UnitStateDataSet2
            // 
            this.UnitStateDataSet2.DataSetName = "SharkNetIIDataSet";
            this.UnitStateDataSet2.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // UnitStateDataSet3
            // 
            this.UnitStateDataSet3.DataSetName = "SharkNetIIDataSet";
            this.UnitStateDataSet3.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // timerViewer
            // 
            this.timerViewer.Interval = 1000;
            this.timerViewer.Tick += new System.EventHandler(this.timerViewer_Tick);
            // 
            // unitOpStateTableAdapter
            // 
            // 
            // timerMonitorScrolling
            // 
            this.timerMonitorScrolling.Interval = 1000;
            this.timerMonitorScrolling.Tick += new System.EventHandler(this.timerMonitorScrolling_Tick);
            // 
            // MetalDataSet2
            // 
            this.MetalDataSet2.DataSetName = "SharkNetIIDataSet";
            this.MetalDataSet2.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1024, 700);
            this.Controls.Add(this.toolStripContainer1);
            this.Controls.Add(this.toolStrip2Buttons);
            this.Controls.Add(this.toolStrip1Menu);
            this.Icon = global::SharkNet2cs.Properties.Resources.Shark32;
            this.MainMenuStrip = this.toolStrip1Menu;
            this.Name = "Form1";
            this.Text = "SHARKNET 2";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Form1_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_FormClosing);
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.Form1_Paint);
            this.Resize += new System.EventHandler(this.Form1_Resize);
            ((System.ComponentModel.ISupportInitialize)(this.MetalDataSet2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsBindingSource2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitState3BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitState2BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitState1BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitStateDataSet3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitStateDataSet2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnitStateDataSet1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.sHARKNET2DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalProductStatisticsDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalProductStatisticsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics3BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics3DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics2BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatistics2DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatisticsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventStandbyStatisticsDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVS2BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVS2DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVSDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsPVSStatisticsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp4BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp3BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp4DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp3DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp2BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmpBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmp2DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticAmpDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatistics2BindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatistic2DataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalStatisticsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalEventBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.paramSheetDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.paramSheetBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productListViewBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.XrayWidePositionsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productViewBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productMapBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productNamesBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productGroupsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.batchesBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productWeightsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cWDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.metalBindingSource1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SharkNetIIDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.combiBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.combiDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.productCountBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.paraUpdateBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParameterBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParameterDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EventsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.unitsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetalBindingSource)).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.contextMenuStrip2.ResumeLayout(false);
            this.contextMenuStrip3.ResumeLayout(false);
            this.contextMenuListView.ResumeLayout(false);
            this.contextMenuStripGroups.ResumeLayout(false);
            this.contextMenuStripProducts.ResumeLayout(false);
            this.contextMenuStripRoot.ResumeLayout(false);
            this.contextMenuStripProductAssignments.ResumeLayout(false);
            this.contextMenuXray.ResumeLayout(false);
            this.toolStripContainer1.BottomToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.BottomToolStripPanel.PerformLayout();
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.toolStrip1Menu.ResumeLayout(false);
            this.toolStrip1Menu.PerformLayout();
            this.toolStrip2Buttons.ResumeLayout(false);
            this.toolStrip2Buttons.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.splitContainerMain.Panel1.ResumeLayout(false);
            this.splitContainerMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerMain)).EndInit();
            this.splitContainerMain.ResumeLayout(false);
            this.tableLayoutPanel14.ResumeLayout(false);
            this.tableLayoutPanel14.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.tableLayoutPanelOverviewActions.ResumeLayout(false);
            this.tableLayoutPanelOverviewActions.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox7.ResumeLayout(false);
            this.groupBox7.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownTime)).EndInit();
            this.tableLayoutPanel7.ResumeLayout(false);
            this.tableLayoutPanel7.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox4)).EndInit();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.groupBox6.ResumeLayout(false);
            this.groupBox6.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxSchedule)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAllMetal)).EndInit();
            this.tableLayoutPanel5.ResumeLayout(false);
            this.tableLayoutPanel5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.tableLayoutPanel28.ResumeLayout(false);
            this.tableLayoutPanel28.PerformLayout();
            this.groupBoxFilterMetal.ResumeLayout(false);
            this.groupBoxFilterMetal.PerformLayout();
            this.tableLayoutPanel29.ResumeLayout(false);
            this.tableLayoutPanel29.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpFilterAmpMV)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownFilterMetalProduct)).EndInit();
            this.groupBoxPrintLabel.ResumeLayout(false);
            this.groupBoxPrintLabel.PerformLayout();
            this.tableLayoutPanel32.ResumeLayout(false);
            this.tableLayoutPanel32.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownBoardIDMetal)).EndInit();
            this.tableLayoutPanel18.ResumeLayout(false);
            this.tableLayoutPanel18.PerformLayout();
            this.tabPage3.ResumeLayout(false);
            this.tabPage3.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.tableLayoutPanel30.ResumeLayout(false);
            this.tableLayoutPanel30.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.tableLayoutPanel31.ResumeLayout(false);
            this.tableLayoutPanel31.PerformLayout();
            this.groupBoxEventsFilter.ResumeLayout(false);
            this.groupBoxEventsFilter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown3)).EndInit();
            this.tableLayoutPanel19.ResumeLayout(false);
            this.tableLayoutPanel19.PerformLayout();
            this.tabPage4.ResumeLayout(false);
            this.tabPage4.PerformLayout();
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.tableLayoutPanelParametersButtons.ResumeLayout(false);
            this.tableLayoutPanelParametersButtons.PerformLayout();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.tabPage5.ResumeLayout(false);
            this.tabPage5.PerformLayout();
            this.tableLayoutPanel6.ResumeLayout(false);
            this.tableLayoutPanel6.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).EndInit();
            this.tabPage6.ResumeLayout(false);
            this.tabPage6.PerformLayout();
            this.groupBoxIFSFilter.ResumeLayout(false);
            this.groupBoxIFSFilter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownIFSProdFilter)).EndInit();
            this.tabPage7.ResumeLayout(false);
            this.tabPage7.PerformLayout();
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxS2Screen)).EndInit();
            this.tabPage8.ResumeLayout(false);
            this.tabPage8.PerformLayout();
            this.tabControlCW.ResumeLayout(false);
            this.tabPageOverview.ResumeLayout(false);
            this.tabPageOverview.PerformLayout();
            this.tableLayoutPanel9.ResumeLayout(false);
            this.tableLayoutPanel9.PerformLayout();
            this.groupBox8.ResumeLayout(false);
            this.groupBox8.PerformLayout();
            this.tableLayoutPanel10.ResumeLayout(false);
            this.tableLayoutPanel10.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).EndInit();
            this.tabPageBatches.ResumeLayout(false);
            this.tabPageBatches.PerformLayout();
            this.tableLayoutPanel17.ResumeLayout(false);
            this.tableLayoutPanel17.PerformLayout();
            this.tableLayoutPanel20.ResumeLayout(false);
            this.tableLayoutPanel20.PerformLayout();
            this.tableLayoutPanel21.ResumeLayout(false);
            this.tableLayoutPanel21.PerformLayout();
            this.tabPageWeights.ResumeLayout(false);
            this.tabPageWeights.PerformLayout();
            this.tableLayoutPanel8.ResumeLayout(false);
            this.tableLayoutPanel8.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewCW)).EndInit();
            this.tabPage9.ResumeLayout(false);
            this.tabPage9.PerformLayout();
            this.tableLayoutPanel11.ResumeLayout(false);
            this.tableLayoutPanel11.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox5)).EndInit();
            this.tabPage10.ResumeLayout(false);
            this.tabPage10.PerformLayout();
            this.tableLayoutPanel12.ResumeLayout(false);
            this.tableLayoutPanel12.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxXray)).EndInit();
            this.tabPage11.ResumeLayout(false);
            this.tabPage11.PerformLayout();
            this.tableLayoutPanel13.ResumeLayout(false);
            this.tableLayoutPanel13.PerformLayout();
            this.groupBoxPN.ResumeLayout(false);
            this.groupBoxPN.PerformLayout();
            this.tableLayoutPanel22.ResumeLayout(false);
            this.tableLayoutPanel22.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownPNr)).EndInit();
            this.tableLayoutPanel23.ResumeLayout(false);
            this.tableLayoutPanel23.PerformLayout();
            this.tabPage12.ResumeLayout(false);
            this.tabPage12.PerformLayout();
            this.tableLayoutPanel15.ResumeLayout(false);
            this.tableLayoutPanel15.PerformLayout();
            this.tabPage13.ResumeLayout(false);
            this.tabPage13.PerformLayout();
            this.tableLayoutPanel16.ResumeLayout(false);
            this.tableLayoutPanel16.PerformLayout();
            this.tabPage14.ResumeLayout(false);
            this.tabPage14.PerformLayout();
            this.tabPage15.ResumeLayout(false);
            this.tabPage15.PerformLayout();
            this.tabPage16.ResumeLayout(false);
            this.tabPage16.PerformLayout();
            this.tableLayoutPanel24.ResumeLayout(false);
            this.tableLayoutPanel24.PerformLayout();
            this.groupBoxStatisticsFilter.ResumeLayout(false);
            this.groupBoxStatisticsFilter.PerformLayout();
            this.tableLayoutPanel26.ResumeLayout(false);
            this.tableLayoutPanel26.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownStatisticsProdFilter)).EndInit();
            this.tabPage17.ResumeLayout(false);
            this.tabPage17.PerformLayout();
            this.tableLayoutPanel25.ResumeLayout(false);
            this.tableLayoutPanel25.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).EndInit();
            this.tableLayoutPanel27.ResumeLayout(false);
            this.tableLayoutPanel27.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// A 16x16 image of the tree's image list: a filled circle in the colour of a unit state
        /// (the index is the state the coordinator reports: 0 off, 1 undefined, 2 relearn,
        /// 3 terminate, 4 idle, 5 error; 6 is the blank image of the detail nodes).
        /// </summary>
        private static System.Drawing.Bitmap UnitStateImage(System.Drawing.Color color)
        {
            System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(16, 16);
            using (System.Drawing.Graphics graphics = System.Drawing.Graphics.FromImage(bitmap))
            using (System.Drawing.SolidBrush brush = new System.Drawing.SolidBrush(color))
            {
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                graphics.FillEllipse(brush, 2, 2, 12, 12);
            }
            return bitmap;
        }
    }
}
