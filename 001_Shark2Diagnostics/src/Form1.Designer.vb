Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim StripLine1 As System.Windows.Forms.DataVisualization.Charting.StripLine = New System.Windows.Forms.DataVisualization.Charting.StripLine()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint1 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0R, 234.0R)
        Dim DataPoint2 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(1.0R, 321.0R)
        Dim DataPoint3 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0R, 443.0R)
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint4 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0R, 55.0R)
        Dim DataPoint5 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(1.0R, 77.0R)
        Dim DataPoint6 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(2.0R, 111.0R)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.ButtonPrev = New System.Windows.Forms.Button()
        Me.CheckBoxDetM = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDigitalIn = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDigitalOut = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCoarseAdjY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCoarseAdjX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFineAdjY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFineAdjX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMicAdjY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMicAdjX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSpeed = New System.Windows.Forms.CheckBox()
        Me.CheckBoxBandPassX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxBandPassY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLowPassY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLowPassX = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRawY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRawX = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBoxUnit = New System.Windows.Forms.GroupBox()
        Me.ComboBoxUnits = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.CheckBoxClass9Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass8Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass7Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass6Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass5Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass4Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass3Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass2Edit = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass1Edit = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBoxClass0 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass9 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass8 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass7 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass6 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass5 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass4 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass3 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxClass1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonSaveClass = New System.Windows.Forms.Button()
        Me.CheckBoxClass0Edit = New System.Windows.Forms.CheckBox()
        Me.TextBoxClassComment = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDownCutOff = New System.Windows.Forms.NumericUpDown()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PanelConfig = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxLog = New System.Windows.Forms.TextBox()
        Me.dummyCheckBox = New System.Windows.Forms.CheckBox()
        Me.PanelGraphs = New System.Windows.Forms.Panel()
        Me.PanelMetal = New System.Windows.Forms.Panel()
        Me.ChartMetalAlarms = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.LabelClassification = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelAmpPhase = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelDateTime = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.GroupBoxUnit.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.NumericUpDownCutOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.PanelConfig.SuspendLayout()
        Me.PanelMetal.SuspendLayout()
        CType(Me.ChartMetalAlarms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 654.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControlMain, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelGraphs, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanelMetal, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(996, 718)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TabControlMain
        '
        Me.TabControlMain.Alignment = System.Windows.Forms.TabAlignment.Right
        Me.TabControlMain.Controls.Add(Me.TabPage1)
        Me.TabControlMain.Controls.Add(Me.TabPage2)
        Me.TabControlMain.Controls.Add(Me.TabPage3)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlMain.ItemSize = New System.Drawing.Size(64, 96)
        Me.TabControlMain.Location = New System.Drawing.Point(657, 3)
        Me.TabControlMain.Multiline = True
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(336, 572)
        Me.TabControlMain.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(232, 564)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = " DETAIL "
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.ButtonNext, 2, 22)
        Me.TableLayoutPanel3.Controls.Add(Me.ButtonPrev, 0, 22)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxDetM, 1, 18)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxDigitalIn, 1, 20)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxDigitalOut, 1, 19)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxCoarseAdjY, 1, 15)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxCoarseAdjX, 1, 14)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxFineAdjY, 1, 13)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxFineAdjX, 1, 12)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxMicAdjY, 1, 11)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxMicAdjX, 1, 10)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxSpeed, 1, 17)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxBandPassX, 1, 7)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxBandPassY, 1, 8)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxLowPassY, 1, 6)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxLowPassX, 1, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxRawY, 1, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.CheckBoxRawX, 1, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Button1, 1, 22)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBoxUnit, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 24
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(226, 558)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'ButtonNext
        '
        Me.ButtonNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ButtonNext.ForeColor = System.Drawing.Color.White
        Me.ButtonNext.Location = New System.Drawing.Point(192, 536)
        Me.ButtonNext.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(34, 24)
        Me.ButtonNext.TabIndex = 20
        Me.ButtonNext.Text = ">>"
        Me.ButtonNext.UseVisualStyleBackColor = False
        '
        'ButtonPrev
        '
        Me.ButtonPrev.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ButtonPrev.ForeColor = System.Drawing.Color.White
        Me.ButtonPrev.Location = New System.Drawing.Point(0, 536)
        Me.ButtonPrev.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonPrev.Name = "ButtonPrev"
        Me.ButtonPrev.Size = New System.Drawing.Size(32, 24)
        Me.ButtonPrev.TabIndex = 19
        Me.ButtonPrev.Text = "<<"
        Me.ButtonPrev.UseVisualStyleBackColor = False
        '
        'CheckBoxDetM
        '
        Me.CheckBoxDetM.AutoSize = True
        Me.CheckBoxDetM.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxDetM.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxDetM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxDetM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxDetM.ForeColor = System.Drawing.Color.White
        Me.CheckBoxDetM.Location = New System.Drawing.Point(33, 441)
        Me.CheckBoxDetM.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxDetM.Name = "CheckBoxDetM"
        Me.CheckBoxDetM.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxDetM.TabIndex = 17
        Me.CheckBoxDetM.Text = "Detect M"
        Me.CheckBoxDetM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxDetM.UseVisualStyleBackColor = False
        '
        'CheckBoxDigitalIn
        '
        Me.CheckBoxDigitalIn.AutoSize = True
        Me.CheckBoxDigitalIn.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxDigitalIn.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxDigitalIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxDigitalIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxDigitalIn.ForeColor = System.Drawing.Color.White
        Me.CheckBoxDigitalIn.Location = New System.Drawing.Point(33, 489)
        Me.CheckBoxDigitalIn.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxDigitalIn.Name = "CheckBoxDigitalIn"
        Me.CheckBoxDigitalIn.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxDigitalIn.TabIndex = 14
        Me.CheckBoxDigitalIn.Text = "Digital In"
        Me.CheckBoxDigitalIn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxDigitalIn.UseVisualStyleBackColor = False
        '
        'CheckBoxDigitalOut
        '
        Me.CheckBoxDigitalOut.AutoSize = True
        Me.CheckBoxDigitalOut.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxDigitalOut.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxDigitalOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxDigitalOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxDigitalOut.ForeColor = System.Drawing.Color.White
        Me.CheckBoxDigitalOut.Location = New System.Drawing.Point(33, 465)
        Me.CheckBoxDigitalOut.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxDigitalOut.Name = "CheckBoxDigitalOut"
        Me.CheckBoxDigitalOut.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxDigitalOut.TabIndex = 13
        Me.CheckBoxDigitalOut.Text = "Digital Out"
        Me.CheckBoxDigitalOut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxDigitalOut.UseVisualStyleBackColor = False
        '
        'CheckBoxCoarseAdjY
        '
        Me.CheckBoxCoarseAdjY.AutoSize = True
        Me.CheckBoxCoarseAdjY.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxCoarseAdjY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxCoarseAdjY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxCoarseAdjY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxCoarseAdjY.ForeColor = System.Drawing.Color.White
        Me.CheckBoxCoarseAdjY.Location = New System.Drawing.Point(33, 369)
        Me.CheckBoxCoarseAdjY.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxCoarseAdjY.Name = "CheckBoxCoarseAdjY"
        Me.CheckBoxCoarseAdjY.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxCoarseAdjY.TabIndex = 12
        Me.CheckBoxCoarseAdjY.Text = "Coarse Adjust HV90"
        Me.CheckBoxCoarseAdjY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxCoarseAdjY.UseVisualStyleBackColor = False
        '
        'CheckBoxCoarseAdjX
        '
        Me.CheckBoxCoarseAdjX.AutoSize = True
        Me.CheckBoxCoarseAdjX.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxCoarseAdjX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxCoarseAdjX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxCoarseAdjX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxCoarseAdjX.ForeColor = System.Drawing.Color.White
        Me.CheckBoxCoarseAdjX.Location = New System.Drawing.Point(33, 345)
        Me.CheckBoxCoarseAdjX.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxCoarseAdjX.Name = "CheckBoxCoarseAdjX"
        Me.CheckBoxCoarseAdjX.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxCoarseAdjX.TabIndex = 11
        Me.CheckBoxCoarseAdjX.Text = "Coarse Adjust HV0"
        Me.CheckBoxCoarseAdjX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxCoarseAdjX.UseVisualStyleBackColor = False
        '
        'CheckBoxFineAdjY
        '
        Me.CheckBoxFineAdjY.AutoSize = True
        Me.CheckBoxFineAdjY.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxFineAdjY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxFineAdjY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxFineAdjY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFineAdjY.ForeColor = System.Drawing.Color.White
        Me.CheckBoxFineAdjY.Location = New System.Drawing.Point(33, 321)
        Me.CheckBoxFineAdjY.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxFineAdjY.Name = "CheckBoxFineAdjY"
        Me.CheckBoxFineAdjY.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxFineAdjY.TabIndex = 10
        Me.CheckBoxFineAdjY.Text = "Fine Adjust HV90"
        Me.CheckBoxFineAdjY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxFineAdjY.UseVisualStyleBackColor = False
        '
        'CheckBoxFineAdjX
        '
        Me.CheckBoxFineAdjX.AutoSize = True
        Me.CheckBoxFineAdjX.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxFineAdjX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxFineAdjX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxFineAdjX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFineAdjX.ForeColor = System.Drawing.Color.White
        Me.CheckBoxFineAdjX.Location = New System.Drawing.Point(33, 297)
        Me.CheckBoxFineAdjX.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxFineAdjX.Name = "CheckBoxFineAdjX"
        Me.CheckBoxFineAdjX.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxFineAdjX.TabIndex = 9
        Me.CheckBoxFineAdjX.Text = "Fine Adjust HV0"
        Me.CheckBoxFineAdjX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxFineAdjX.UseVisualStyleBackColor = False
        '
        'CheckBoxMicAdjY
        '
        Me.CheckBoxMicAdjY.AutoSize = True
        Me.CheckBoxMicAdjY.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxMicAdjY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxMicAdjY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxMicAdjY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMicAdjY.ForeColor = System.Drawing.Color.White
        Me.CheckBoxMicAdjY.Location = New System.Drawing.Point(33, 273)
        Me.CheckBoxMicAdjY.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxMicAdjY.Name = "CheckBoxMicAdjY"
        Me.CheckBoxMicAdjY.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxMicAdjY.TabIndex = 8
        Me.CheckBoxMicAdjY.Text = "Micro Adjust HV90"
        Me.CheckBoxMicAdjY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxMicAdjY.UseVisualStyleBackColor = False
        '
        'CheckBoxMicAdjX
        '
        Me.CheckBoxMicAdjX.AutoSize = True
        Me.CheckBoxMicAdjX.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxMicAdjX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxMicAdjX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxMicAdjX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxMicAdjX.ForeColor = System.Drawing.Color.White
        Me.CheckBoxMicAdjX.Location = New System.Drawing.Point(33, 249)
        Me.CheckBoxMicAdjX.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxMicAdjX.Name = "CheckBoxMicAdjX"
        Me.CheckBoxMicAdjX.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxMicAdjX.TabIndex = 7
        Me.CheckBoxMicAdjX.Text = "Micro Adjust HV0"
        Me.CheckBoxMicAdjX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxMicAdjX.UseVisualStyleBackColor = False
        '
        'CheckBoxSpeed
        '
        Me.CheckBoxSpeed.AutoSize = True
        Me.CheckBoxSpeed.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxSpeed.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxSpeed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxSpeed.ForeColor = System.Drawing.Color.White
        Me.CheckBoxSpeed.Location = New System.Drawing.Point(33, 417)
        Me.CheckBoxSpeed.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxSpeed.Name = "CheckBoxSpeed"
        Me.CheckBoxSpeed.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxSpeed.TabIndex = 6
        Me.CheckBoxSpeed.Text = "Speed"
        Me.CheckBoxSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxSpeed.UseVisualStyleBackColor = False
        '
        'CheckBoxBandPassX
        '
        Me.CheckBoxBandPassX.AutoSize = True
        Me.CheckBoxBandPassX.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxBandPassX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxBandPassX.Checked = True
        Me.CheckBoxBandPassX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxBandPassX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxBandPassX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxBandPassX.ForeColor = System.Drawing.Color.White
        Me.CheckBoxBandPassX.Location = New System.Drawing.Point(33, 177)
        Me.CheckBoxBandPassX.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxBandPassX.Name = "CheckBoxBandPassX"
        Me.CheckBoxBandPassX.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxBandPassX.TabIndex = 5
        Me.CheckBoxBandPassX.Text = "BP Filter X"
        Me.CheckBoxBandPassX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxBandPassX.UseVisualStyleBackColor = False
        '
        'CheckBoxBandPassY
        '
        Me.CheckBoxBandPassY.AutoSize = True
        Me.CheckBoxBandPassY.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxBandPassY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxBandPassY.Checked = True
        Me.CheckBoxBandPassY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxBandPassY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxBandPassY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxBandPassY.ForeColor = System.Drawing.Color.White
        Me.CheckBoxBandPassY.Location = New System.Drawing.Point(33, 201)
        Me.CheckBoxBandPassY.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxBandPassY.Name = "CheckBoxBandPassY"
        Me.CheckBoxBandPassY.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxBandPassY.TabIndex = 4
        Me.CheckBoxBandPassY.Text = "BP Filter Y"
        Me.CheckBoxBandPassY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxBandPassY.UseVisualStyleBackColor = False
        '
        'CheckBoxLowPassY
        '
        Me.CheckBoxLowPassY.AutoSize = True
        Me.CheckBoxLowPassY.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxLowPassY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxLowPassY.Checked = True
        Me.CheckBoxLowPassY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLowPassY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxLowPassY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxLowPassY.ForeColor = System.Drawing.Color.White
        Me.CheckBoxLowPassY.Location = New System.Drawing.Point(33, 153)
        Me.CheckBoxLowPassY.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxLowPassY.Name = "CheckBoxLowPassY"
        Me.CheckBoxLowPassY.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxLowPassY.TabIndex = 3
        Me.CheckBoxLowPassY.Text = "LP Filter Y"
        Me.CheckBoxLowPassY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxLowPassY.UseVisualStyleBackColor = False
        '
        'CheckBoxLowPassX
        '
        Me.CheckBoxLowPassX.AutoSize = True
        Me.CheckBoxLowPassX.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxLowPassX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxLowPassX.Checked = True
        Me.CheckBoxLowPassX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxLowPassX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxLowPassX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxLowPassX.ForeColor = System.Drawing.Color.White
        Me.CheckBoxLowPassX.Location = New System.Drawing.Point(33, 129)
        Me.CheckBoxLowPassX.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxLowPassX.Name = "CheckBoxLowPassX"
        Me.CheckBoxLowPassX.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxLowPassX.TabIndex = 2
        Me.CheckBoxLowPassX.Text = "LP Filter X"
        Me.CheckBoxLowPassX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxLowPassX.UseVisualStyleBackColor = False
        '
        'CheckBoxRawY
        '
        Me.CheckBoxRawY.AutoSize = True
        Me.CheckBoxRawY.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxRawY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxRawY.Checked = True
        Me.CheckBoxRawY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRawY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxRawY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxRawY.ForeColor = System.Drawing.Color.White
        Me.CheckBoxRawY.Location = New System.Drawing.Point(33, 105)
        Me.CheckBoxRawY.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxRawY.Name = "CheckBoxRawY"
        Me.CheckBoxRawY.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxRawY.TabIndex = 1
        Me.CheckBoxRawY.Text = "Raw Y"
        Me.CheckBoxRawY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxRawY.UseVisualStyleBackColor = False
        '
        'CheckBoxRawX
        '
        Me.CheckBoxRawX.AutoSize = True
        Me.CheckBoxRawX.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.CheckBoxRawX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxRawX.Checked = True
        Me.CheckBoxRawX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRawX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxRawX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxRawX.ForeColor = System.Drawing.Color.White
        Me.CheckBoxRawX.Location = New System.Drawing.Point(33, 81)
        Me.CheckBoxRawX.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxRawX.Name = "CheckBoxRawX"
        Me.CheckBoxRawX.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxRawX.TabIndex = 0
        Me.CheckBoxRawX.Text = "Raw X"
        Me.CheckBoxRawX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxRawX.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(32, 536)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 24)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "Load CSV"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBoxUnit
        '
        Me.GroupBoxUnit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.SetColumnSpan(Me.GroupBoxUnit, 3)
        Me.GroupBoxUnit.Controls.Add(Me.ComboBoxUnits)
        Me.GroupBoxUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.GroupBoxUnit.Location = New System.Drawing.Point(3, 11)
        Me.GroupBoxUnit.Name = "GroupBoxUnit"
        Me.GroupBoxUnit.Size = New System.Drawing.Size(220, 58)
        Me.GroupBoxUnit.TabIndex = 0
        Me.GroupBoxUnit.TabStop = False
        Me.GroupBoxUnit.Text = "SHARKNET 2 Unit"
        '
        'ComboBoxUnits
        '
        Me.ComboBoxUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUnits.FormattingEnabled = True
        Me.ComboBoxUnits.Location = New System.Drawing.Point(29, 19)
        Me.ComboBoxUnits.Name = "ComboBoxUnits"
        Me.ComboBoxUnits.Size = New System.Drawing.Size(159, 21)
        Me.ComboBoxUnits.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(232, 564)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "ANALYSIS"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass9Edit, 2, 14)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass8Edit, 2, 13)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass7Edit, 2, 12)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass6Edit, 2, 11)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass5Edit, 2, 10)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass4Edit, 2, 9)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass3Edit, 2, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass2Edit, 2, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass1Edit, 2, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox2, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.ComboBox1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass0, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass9, 1, 14)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass8, 1, 13)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass7, 1, 12)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass6, 1, 11)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass5, 1, 10)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass4, 1, 9)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass3, 1, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass2, 1, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass1, 1, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.ButtonSaveClass, 1, 17)
        Me.TableLayoutPanel2.Controls.Add(Me.CheckBoxClass0Edit, 2, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.TextBoxClassComment, 1, 15)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 1, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 19
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(226, 558)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'CheckBoxClass9Edit
        '
        Me.CheckBoxClass9Edit.AutoSize = True
        Me.CheckBoxClass9Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass9Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass9Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass9Edit.Location = New System.Drawing.Point(185, 431)
        Me.CheckBoxClass9Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass9Edit.Name = "CheckBoxClass9Edit"
        Me.CheckBoxClass9Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass9Edit.TabIndex = 35
        Me.CheckBoxClass9Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass8Edit
        '
        Me.CheckBoxClass8Edit.AutoSize = True
        Me.CheckBoxClass8Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass8Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass8Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass8Edit.Location = New System.Drawing.Point(185, 407)
        Me.CheckBoxClass8Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass8Edit.Name = "CheckBoxClass8Edit"
        Me.CheckBoxClass8Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass8Edit.TabIndex = 34
        Me.CheckBoxClass8Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass7Edit
        '
        Me.CheckBoxClass7Edit.AutoSize = True
        Me.CheckBoxClass7Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass7Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass7Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass7Edit.Location = New System.Drawing.Point(185, 383)
        Me.CheckBoxClass7Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass7Edit.Name = "CheckBoxClass7Edit"
        Me.CheckBoxClass7Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass7Edit.TabIndex = 33
        Me.CheckBoxClass7Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass6Edit
        '
        Me.CheckBoxClass6Edit.AutoSize = True
        Me.CheckBoxClass6Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass6Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass6Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass6Edit.Location = New System.Drawing.Point(185, 359)
        Me.CheckBoxClass6Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass6Edit.Name = "CheckBoxClass6Edit"
        Me.CheckBoxClass6Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass6Edit.TabIndex = 32
        Me.CheckBoxClass6Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass5Edit
        '
        Me.CheckBoxClass5Edit.AutoSize = True
        Me.CheckBoxClass5Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass5Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass5Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass5Edit.Location = New System.Drawing.Point(185, 335)
        Me.CheckBoxClass5Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass5Edit.Name = "CheckBoxClass5Edit"
        Me.CheckBoxClass5Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass5Edit.TabIndex = 31
        Me.CheckBoxClass5Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass4Edit
        '
        Me.CheckBoxClass4Edit.AutoSize = True
        Me.CheckBoxClass4Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass4Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass4Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass4Edit.Location = New System.Drawing.Point(185, 311)
        Me.CheckBoxClass4Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass4Edit.Name = "CheckBoxClass4Edit"
        Me.CheckBoxClass4Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass4Edit.TabIndex = 30
        Me.CheckBoxClass4Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass3Edit
        '
        Me.CheckBoxClass3Edit.AutoSize = True
        Me.CheckBoxClass3Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass3Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass3Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass3Edit.Location = New System.Drawing.Point(185, 287)
        Me.CheckBoxClass3Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass3Edit.Name = "CheckBoxClass3Edit"
        Me.CheckBoxClass3Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass3Edit.TabIndex = 29
        Me.CheckBoxClass3Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass2Edit
        '
        Me.CheckBoxClass2Edit.AutoSize = True
        Me.CheckBoxClass2Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass2Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass2Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass2Edit.Location = New System.Drawing.Point(185, 263)
        Me.CheckBoxClass2Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass2Edit.Name = "CheckBoxClass2Edit"
        Me.CheckBoxClass2Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass2Edit.TabIndex = 28
        Me.CheckBoxClass2Edit.UseVisualStyleBackColor = False
        '
        'CheckBoxClass1Edit
        '
        Me.CheckBoxClass1Edit.AutoSize = True
        Me.CheckBoxClass1Edit.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass1Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass1Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass1Edit.Location = New System.Drawing.Point(185, 239)
        Me.CheckBoxClass1Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass1Edit.Name = "CheckBoxClass1Edit"
        Me.CheckBoxClass1Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass1Edit.TabIndex = 27
        Me.CheckBoxClass1Edit.UseVisualStyleBackColor = False
        '
        'PictureBox2
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.PictureBox2, 3)
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(27, 122)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(196, 65)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 23
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.PictureBox1, 3)
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(27, 51)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(196, 65)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 22
        Me.PictureBox1.TabStop = False
        '
        'ComboBox1
        '
        Me.ComboBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"Haar-Wavelet", "Mexican-Hat-Wavelet"})
        Me.ComboBox1.Location = New System.Drawing.Point(27, 3)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(154, 21)
        Me.ComboBox1.TabIndex = 21
        '
        'CheckBoxClass0
        '
        Me.CheckBoxClass0.AutoSize = True
        Me.CheckBoxClass0.BackColor = System.Drawing.Color.ForestGreen
        Me.CheckBoxClass0.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass0.Enabled = False
        Me.CheckBoxClass0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass0.Location = New System.Drawing.Point(25, 215)
        Me.CheckBoxClass0.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass0.Name = "CheckBoxClass0"
        Me.CheckBoxClass0.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass0.TabIndex = 10
        Me.CheckBoxClass0.Text = "Normal Metal"
        Me.CheckBoxClass0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass0.UseVisualStyleBackColor = False
        '
        'CheckBoxClass9
        '
        Me.CheckBoxClass9.AutoSize = True
        Me.CheckBoxClass9.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass9.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass9.Enabled = False
        Me.CheckBoxClass9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass9.Location = New System.Drawing.Point(25, 431)
        Me.CheckBoxClass9.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass9.Name = "CheckBoxClass9"
        Me.CheckBoxClass9.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass9.TabIndex = 9
        Me.CheckBoxClass9.Text = "Drift Sensor"
        Me.CheckBoxClass9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass9.UseVisualStyleBackColor = False
        '
        'CheckBoxClass8
        '
        Me.CheckBoxClass8.AutoSize = True
        Me.CheckBoxClass8.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass8.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass8.Enabled = False
        Me.CheckBoxClass8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass8.Location = New System.Drawing.Point(25, 407)
        Me.CheckBoxClass8.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass8.Name = "CheckBoxClass8"
        Me.CheckBoxClass8.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass8.TabIndex = 8
        Me.CheckBoxClass8.Text = "Drift Product"
        Me.CheckBoxClass8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass8.UseVisualStyleBackColor = False
        '
        'CheckBoxClass7
        '
        Me.CheckBoxClass7.AutoSize = True
        Me.CheckBoxClass7.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass7.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass7.Enabled = False
        Me.CheckBoxClass7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass7.Location = New System.Drawing.Point(25, 383)
        Me.CheckBoxClass7.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass7.Name = "CheckBoxClass7"
        Me.CheckBoxClass7.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass7.TabIndex = 7
        Me.CheckBoxClass7.Text = "Belt Contamination"
        Me.CheckBoxClass7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass7.UseVisualStyleBackColor = False
        '
        'CheckBoxClass6
        '
        Me.CheckBoxClass6.AutoSize = True
        Me.CheckBoxClass6.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass6.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass6.Enabled = False
        Me.CheckBoxClass6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass6.Location = New System.Drawing.Point(25, 359)
        Me.CheckBoxClass6.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass6.Name = "CheckBoxClass6"
        Me.CheckBoxClass6.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass6.TabIndex = 6
        Me.CheckBoxClass6.Text = "Missing Ground"
        Me.CheckBoxClass6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass6.UseVisualStyleBackColor = False
        '
        'CheckBoxClass5
        '
        Me.CheckBoxClass5.AutoSize = True
        Me.CheckBoxClass5.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass5.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass5.Enabled = False
        Me.CheckBoxClass5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass5.Location = New System.Drawing.Point(25, 335)
        Me.CheckBoxClass5.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass5.Name = "CheckBoxClass5"
        Me.CheckBoxClass5.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass5.TabIndex = 5
        Me.CheckBoxClass5.Text = "Vibration/Shock"
        Me.CheckBoxClass5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass5.UseVisualStyleBackColor = False
        '
        'CheckBoxClass4
        '
        Me.CheckBoxClass4.AutoSize = True
        Me.CheckBoxClass4.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass4.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass4.Enabled = False
        Me.CheckBoxClass4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass4.Location = New System.Drawing.Point(25, 311)
        Me.CheckBoxClass4.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass4.Name = "CheckBoxClass4"
        Me.CheckBoxClass4.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass4.TabIndex = 4
        Me.CheckBoxClass4.Text = "Sensor Defect"
        Me.CheckBoxClass4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass4.UseVisualStyleBackColor = False
        '
        'CheckBoxClass3
        '
        Me.CheckBoxClass3.AutoSize = True
        Me.CheckBoxClass3.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass3.Enabled = False
        Me.CheckBoxClass3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass3.Location = New System.Drawing.Point(25, 287)
        Me.CheckBoxClass3.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass3.Name = "CheckBoxClass3"
        Me.CheckBoxClass3.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass3.TabIndex = 3
        Me.CheckBoxClass3.Text = "Contact Loop"
        Me.CheckBoxClass3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass3.UseVisualStyleBackColor = False
        '
        'CheckBoxClass2
        '
        Me.CheckBoxClass2.AutoSize = True
        Me.CheckBoxClass2.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass2.Enabled = False
        Me.CheckBoxClass2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass2.Location = New System.Drawing.Point(25, 263)
        Me.CheckBoxClass2.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass2.Name = "CheckBoxClass2"
        Me.CheckBoxClass2.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass2.TabIndex = 2
        Me.CheckBoxClass2.Text = "EM Interference"
        Me.CheckBoxClass2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass2.UseVisualStyleBackColor = False
        '
        'CheckBoxClass1
        '
        Me.CheckBoxClass1.AutoSize = True
        Me.CheckBoxClass1.BackColor = System.Drawing.Color.Gray
        Me.CheckBoxClass1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxClass1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass1.Enabled = False
        Me.CheckBoxClass1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxClass1.Location = New System.Drawing.Point(25, 239)
        Me.CheckBoxClass1.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass1.Name = "CheckBoxClass1"
        Me.CheckBoxClass1.Size = New System.Drawing.Size(158, 22)
        Me.CheckBoxClass1.TabIndex = 1
        Me.CheckBoxClass1.Text = "Moving Metal"
        Me.CheckBoxClass1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(27, 190)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(154, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Signal Classification"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonSaveClass
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.ButtonSaveClass, 2)
        Me.ButtonSaveClass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonSaveClass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSaveClass.Location = New System.Drawing.Point(25, 511)
        Me.ButtonSaveClass.Margin = New System.Windows.Forms.Padding(1)
        Me.ButtonSaveClass.Name = "ButtonSaveClass"
        Me.ButtonSaveClass.Size = New System.Drawing.Size(190, 22)
        Me.ButtonSaveClass.TabIndex = 11
        Me.ButtonSaveClass.Text = "Apply New Classification"
        Me.ButtonSaveClass.UseVisualStyleBackColor = True
        '
        'CheckBoxClass0Edit
        '
        Me.CheckBoxClass0Edit.AutoSize = True
        Me.CheckBoxClass0Edit.BackColor = System.Drawing.Color.ForestGreen
        Me.CheckBoxClass0Edit.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBoxClass0Edit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxClass0Edit.Location = New System.Drawing.Point(185, 215)
        Me.CheckBoxClass0Edit.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxClass0Edit.Name = "CheckBoxClass0Edit"
        Me.CheckBoxClass0Edit.Size = New System.Drawing.Size(30, 22)
        Me.CheckBoxClass0Edit.TabIndex = 26
        Me.CheckBoxClass0Edit.UseVisualStyleBackColor = False
        '
        'TextBoxClassComment
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.TextBoxClassComment, 2)
        Me.TextBoxClassComment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxClassComment.Location = New System.Drawing.Point(27, 457)
        Me.TextBoxClassComment.Multiline = True
        Me.TextBoxClassComment.Name = "TextBoxClassComment"
        Me.TableLayoutPanel2.SetRowSpan(Me.TextBoxClassComment, 2)
        Me.TextBoxClassComment.Size = New System.Drawing.Size(186, 50)
        Me.TextBoxClassComment.TabIndex = 36
        '
        'Panel1
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.NumericUpDownCutOff)
        Me.Panel1.Location = New System.Drawing.Point(24, 24)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(192, 24)
        Me.Panel1.TabIndex = 37
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Cut Off [dB]"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NumericUpDownCutOff
        '
        Me.NumericUpDownCutOff.Location = New System.Drawing.Point(91, 3)
        Me.NumericUpDownCutOff.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumericUpDownCutOff.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.NumericUpDownCutOff.Name = "NumericUpDownCutOff"
        Me.NumericUpDownCutOff.Size = New System.Drawing.Size(66, 20)
        Me.NumericUpDownCutOff.TabIndex = 25
        Me.NumericUpDownCutOff.Value = New Decimal(New Integer() {25, 0, 0, -2147483648})
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.PanelConfig)
        Me.TabPage3.Location = New System.Drawing.Point(4, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(232, 564)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = " CONFIG "
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'PanelConfig
        '
        Me.PanelConfig.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelConfig.Controls.Add(Me.Label6)
        Me.PanelConfig.Controls.Add(Me.TextBoxLog)
        Me.PanelConfig.Controls.Add(Me.dummyCheckBox)
        Me.PanelConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelConfig.Location = New System.Drawing.Point(3, 3)
        Me.PanelConfig.Name = "PanelConfig"
        Me.PanelConfig.Size = New System.Drawing.Size(226, 558)
        Me.PanelConfig.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Log Window:"
        '
        'TextBoxLog
        '
        Me.TextBoxLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxLog.Location = New System.Drawing.Point(6, 26)
        Me.TextBoxLog.Multiline = True
        Me.TextBoxLog.Name = "TextBoxLog"
        Me.TextBoxLog.ReadOnly = True
        Me.TextBoxLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxLog.Size = New System.Drawing.Size(196, 324)
        Me.TextBoxLog.TabIndex = 2
        '
        'dummyCheckBox
        '
        Me.dummyCheckBox.AutoSize = True
        Me.dummyCheckBox.Location = New System.Drawing.Point(236, 487)
        Me.dummyCheckBox.Name = "dummyCheckBox"
        Me.dummyCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.dummyCheckBox.TabIndex = 1
        Me.dummyCheckBox.UseVisualStyleBackColor = True
        '
        'PanelGraphs
        '
        Me.PanelGraphs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelGraphs.Location = New System.Drawing.Point(3, 3)
        Me.PanelGraphs.Name = "PanelGraphs"
        Me.PanelGraphs.Size = New System.Drawing.Size(648, 572)
        Me.PanelGraphs.TabIndex = 1
        '
        'PanelMetal
        '
        Me.PanelMetal.Controls.Add(Me.ChartMetalAlarms)
        Me.PanelMetal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMetal.Location = New System.Drawing.Point(3, 581)
        Me.PanelMetal.Name = "PanelMetal"
        Me.PanelMetal.Size = New System.Drawing.Size(648, 134)
        Me.PanelMetal.TabIndex = 2
        '
        'ChartMetalAlarms
        '
        ChartArea1.AxisX.LabelStyle.Enabled = False
        StripLine1.ForeColor = System.Drawing.Color.DarkRed
        StripLine1.IntervalOffset = 50.0R
        StripLine1.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine1.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine1.StripWidth = 3.0R
        ChartArea1.AxisX.StripLines.Add(StripLine1)
        ChartArea1.AxisY.IsLogarithmic = True
        ChartArea1.AxisY.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisY.LabelAutoFitMinFontSize = 7
        ChartArea1.AxisY.LabelAutoFitStyle = CType(((System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.IncreaseFont Or System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.DecreaseFont) _
            Or System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.WordWrap), System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles)
        ChartArea1.AxisY.LogarithmBase = 2.0R
        ChartArea1.AxisY.Maximum = 5000.0R
        ChartArea1.AxisY.Minimum = 1.0R
        ChartArea1.AxisY.Title = "mV"
        ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Arial", 7.0!)
        ChartArea1.Name = "ChartAreaAmp"
        ChartArea1.Position.Auto = False
        ChartArea1.Position.Height = 49.0!
        ChartArea1.Position.Width = 99.0!
        ChartArea1.Position.X = 1.0!
        ChartArea1.Position.Y = 1.0!
        ChartArea2.AlignWithChartArea = "ChartAreaAmp"
        ChartArea2.AxisX.LabelStyle.Enabled = False
        ChartArea2.AxisY.Interval = 90.0R
        ChartArea2.AxisY.LabelAutoFitMaxFontSize = 7
        ChartArea2.AxisY.LabelAutoFitMinFontSize = 7
        ChartArea2.AxisY.Maximum = 180.0R
        ChartArea2.AxisY.Minimum = -180.0R
        ChartArea2.AxisY.Title = "Phase"
        ChartArea2.AxisY.TitleFont = New System.Drawing.Font("Arial", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea2.Name = "ChartAreaPhase"
        ChartArea2.Position.Auto = False
        ChartArea2.Position.Height = 49.0!
        ChartArea2.Position.Width = 99.0!
        ChartArea2.Position.X = 1.0!
        ChartArea2.Position.Y = 50.0!
        Me.ChartMetalAlarms.ChartAreas.Add(ChartArea1)
        Me.ChartMetalAlarms.ChartAreas.Add(ChartArea2)
        Me.ChartMetalAlarms.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.ChartMetalAlarms.Legends.Add(Legend1)
        Me.ChartMetalAlarms.Location = New System.Drawing.Point(0, 0)
        Me.ChartMetalAlarms.Name = "ChartMetalAlarms"
        Series1.ChartArea = "ChartAreaAmp"
        Series1.Color = System.Drawing.Color.DarkGreen
        Series1.IsVisibleInLegend = False
        Series1.Legend = "Legend1"
        Series1.Name = "Metal_mV"
        Series1.Points.Add(DataPoint1)
        Series1.Points.Add(DataPoint2)
        Series1.Points.Add(DataPoint3)
        Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Int32
        Series1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Int32
        Series2.ChartArea = "ChartAreaPhase"
        Series2.Color = System.Drawing.Color.DarkGreen
        Series2.IsVisibleInLegend = False
        Series2.Legend = "Legend1"
        Series2.Name = "Metal_Phase"
        Series2.Points.Add(DataPoint4)
        Series2.Points.Add(DataPoint5)
        Series2.Points.Add(DataPoint6)
        Me.ChartMetalAlarms.Series.Add(Series1)
        Me.ChartMetalAlarms.Series.Add(Series2)
        Me.ChartMetalAlarms.Size = New System.Drawing.Size(648, 134)
        Me.ChartMetalAlarms.TabIndex = 0
        Me.ChartMetalAlarms.Text = "Chart1"
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.Controls.Add(Me.LabelClassification)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.LabelAmpPhase)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.LabelDateTime)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(657, 581)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(336, 134)
        Me.Panel3.TabIndex = 3
        '
        'LabelClassification
        '
        Me.LabelClassification.AutoSize = True
        Me.LabelClassification.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelClassification.Location = New System.Drawing.Point(109, 64)
        Me.LabelClassification.Name = "LabelClassification"
        Me.LabelClassification.Size = New System.Drawing.Size(46, 17)
        Me.LabelClassification.TabIndex = 3
        Me.LabelClassification.Text = "None"
        Me.LabelClassification.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 17)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Classification:"
        Me.Label5.Visible = False
        '
        'LabelAmpPhase
        '
        Me.LabelAmpPhase.AutoSize = True
        Me.LabelAmpPhase.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAmpPhase.Location = New System.Drawing.Point(109, 34)
        Me.LabelAmpPhase.Name = "LabelAmpPhase"
        Me.LabelAmpPhase.Size = New System.Drawing.Size(134, 17)
        Me.LabelAmpPhase.TabIndex = 1
        Me.LabelAmpPhase.Text = "1234 mV / 177.1°"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "mV/Phase:"
        '
        'LabelDateTime
        '
        Me.LabelDateTime.AutoSize = True
        Me.LabelDateTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDateTime.Location = New System.Drawing.Point(109, 14)
        Me.LabelDateTime.Name = "LabelDateTime"
        Me.LabelDateTime.Size = New System.Drawing.Size(159, 17)
        Me.LabelDateTime.TabIndex = 1
        Me.LabelDateTime.Text = "11.11.2000 12:00:00"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Date/Time:"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(996, 718)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "Form1"
        Me.Text = "SHARK 2 DIAGNOSTICS"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.GroupBoxUnit.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.NumericUpDownCutOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.PanelConfig.ResumeLayout(False)
        Me.PanelConfig.PerformLayout()
        Me.PanelMetal.ResumeLayout(False)
        CType(Me.ChartMetalAlarms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
