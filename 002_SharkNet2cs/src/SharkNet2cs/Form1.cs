/*
 * Declares the state of the main window: flags and counters for report, selection, print and
 * update work, plus references to the forms and tree nodes it drives. It also declares Win32
 * imports for scroll position, ARP lookup, registry reads, power requests, dynamic library loading
 * and thread execution state, along with the constants those calls take. The rest are
 * designer-style control, typed-dataset, adapter, report viewer, chart and timer fields. There are
 * no method bodies here. The instance fields carry state between event handlers, and the static
 * power-request handle is shared by every instance of the form.
 */
using System;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace SharkNet2cs
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Static, so every instance of the form sees the same handle. It starts as IntPtr.Zero,
        /// which means no request has been created yet. PowerCreateRequest signals failure with
        /// INVALID_HANDLE_VALUE (-1), not zero, so a validity test must reject both values. A
        /// handle held here must be released with CloseHandle, and any request set on it must first
        /// be cleared with PowerClearRequest.
        /// </summary>
        private static IntPtr currentPowerRequest;

        /// <summary>
        /// Value that goes in the Version member of the context structure passed to
        /// PowerCreateRequest. The API expects zero there.
        /// </summary>
        private const int POWER_REQUEST_CONTEXT_VERSION = 0;

        /// <summary>
        /// Context flag saying that the structure carries a plain reason string, which Windows
        /// shows to tools that list active power requests.
        /// </summary>
        private const int POWER_REQUEST_CONTEXT_SIMPLE_STRING = 1;

        /// <summary>
        /// Context flag for the localized form of the reason, where the text is looked up from a
        /// resource module rather than given directly.
        /// </summary>
        private const int POWER_REQUEST_CONTEXT_DETAILED_STRING = 2;

        /// <summary>
        /// SetThreadExecutionState flag that resets the system idle timer so the machine does not
        /// go to sleep. Without ES_CONTINUOUS it lasts for a single reset only.
        /// </summary>
        private const uint ES_SYSTEM_REQUIRED = 1u;

        /// <summary>
        /// Flag that also keeps the display from turning off, on top of keeping the system awake.
        /// </summary>
        private const uint ES_DISPLAY_REQUIRED = 2u;

        private const uint ES_USER_PRESENT = 4u;

        /// <summary>
        /// Away-mode flag (0x40). Windows only honors it together with ES_CONTINUOUS, for example
        /// 2147483648 + 64 = 2147483712.
        /// </summary>
        private const uint ES_AWAYMODE_REQUIRED = 64u;

        /// <summary>
        /// 0x80000000, the high bit. OR-ing it in makes the other flags persist until the next
        /// ES_CONTINUOUS call replaces them. For example, ES_CONTINUOUS | ES_SYSTEM_REQUIRED |
        /// ES_DISPLAY_REQUIRED = 2147483651, and calling with ES_CONTINUOUS alone (2147483648)
        /// clears them again. The u suffix keeps the value within uint, where it would not fit in a
        /// signed int.
        /// </summary>
        private const uint ES_CONTINUOUS = 2147483648u;

        public string[] cmd_args;
        public byte[] ldrImage;
        /// <summary>
        /// Volatile, so a write from one thread is seen by reads on another without caching.
        /// Volatile covers each single read or write, not a test followed by a set of this flag and
        /// reportUpdatePending as one step.
        /// </summary>
        private volatile bool reportUpdateInProgress;
        /// <summary>
        /// Volatile for the same cross-thread visibility as reportUpdateInProgress, with which it
        /// is declared as a pair.
        /// </summary>
        private volatile bool reportUpdatePending;
        public bool forcedAppClose;
        public bool bRestartApplication;
        private bool bDateTimeAdjustOnce;
        private bool restartShark2;
        private ListViewItem ListVItem;
        private bool bCWselected;
        private bool bCWUpdateInProgress;
        private int selectedBatchRow;
        private bool bXRAYselected;
        private int selectedUnitType;
        private int checkPrint;
        /// <summary>
        /// The doubled name is the namespace and the class of the same name. That is why both this
        /// field and richTextBoxBatch spell the type in full.
        /// </summary>
        private RichTextBoxPrintCtrl.RichTextBoxPrintCtrl printDocBox;
        private WeightForm fullScreenForm;
        public int CombiTUSelectedUnitID;
        private TreeNode autoProductCodeNode;
        private bool btvProductAdded;
        private bool btvGroupAdded;
        private bool bNewDatabaseCreated;
        private int order_id;
        private bool Init;
        private bool IsSharkNetViewer;
        public EmailPushService.EmailPushServiceControl emailPushServiceControl;
        private Form splashForm;
        private int lastReportUnitNr;
        private MetalFullScreenForm mfsForm;
        private int lastmV_Metal;
        private bool GridViewReloaded;
        private int last_batch_count;
        private bool bCWGridViewUpdateInProgress;
        private int lastLogUnitNr;

        public int numActiveUnits;
        /// <summary>
        /// Root of the node hierarchy held here. It is null until assigned, as are the arrays
        /// below.
        /// </summary>
        private TreeNode tvRootNode;
        /// <summary>
        /// One entry per base node. The array must be allocated before any element is stored, and
        /// its elements stay null until filled.
        /// </summary>
        private TreeNode[] tvBaseNode;
        /// <summary>
        /// Jagged array: tvSubNode[i] is an independent array that may differ in length from its
        /// neighbors, and it is null until allocated. An indexer must check both the outer and the
        /// inner bounds, since tvSubNode[i][j] throws if either is out of range.
        /// </summary>
        private TreeNode[][] tvSubNode;


        /// <summary>
        /// A double, so adding it through DateTime.AddHours gives a next moment exactly one hour
        /// later. For example, 10:15 plus 1.0 hours is 11:15.
        /// </summary>
        private const double TIME_SYNC_HOURS = 1.0;


        private int LastCountMetal;

        private int LastCountEvents;

        private bool StartReconnect;
        /// <summary>
        /// Defaults to DateTime.MinValue. Any comparison of the current time against it is
        /// therefore already past until a real value is stored.
        /// </summary>
        private DateTime nextTimeSync;
        private int syncBoardIDTicks;
        private int updateDelayTicks;
        private int timerLoops;
        /// <summary>
        /// Fully qualified because System.Drawing is not imported at the top of the file. It
        /// defaults to the point (0, 0).
        /// </summary>
        private System.Drawing.Point lastCursorPos;
        private int afterSelectEventCount;
        private int lastPicMoveX;
        private int lastPicMoveY;
        /// <summary>
        /// Signature (RichTextBox, string). A delegate of this shape can be handed to
        /// Control.Invoke or BeginInvoke, so that text is set on the thread that owns the control.
        /// Windows Forms controls reject cross-thread access when the debugger checks it.
        /// </summary>
        private delegate void SetTextCallback(RichTextBox richTextBox, string text);
        /// <summary>
        /// Same pattern for putting a Bitmap into a PictureBox on the owning thread. Bitmap is also
        /// spelled with its System.Drawing namespace.
        /// </summary>
        private delegate void SetBitmapToPictureBoxCallback(PictureBox _pictureBox, System.Drawing.Bitmap _bmp);

        public int printIFSdirect;
        private int CombiTuBoardIdMetal;

        private int lastXrayLogSize;
        private int lastXrayRejlogSize;
        private int lastXrayBoardSize;
        private bool bSelectBoardUpdateInProgress;
        public  int XrayRejectID;
        public  int XrayProductNumber;
        public  int XrayRejectCounter;
        public  int XrayTotalCounter;

        /// <summary>
        /// The WinForms Orientation enum has Horizontal = 0 and Vertical = 1, which match the Win32
        /// SB_HORZ and SB_VERT bar codes. Passing the enum therefore selects the right bar
        /// directly. The result is the thumb position in scroll units for the given window handle.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern int GetScrollPos(IntPtr hWnd, Orientation nBar);

        /// <summary>
        /// dest and host are IPv4 addresses packed in network byte order, as inet_addr produces
        /// them. On return mac holds the hardware address in its low bytes and len holds how many
        /// bytes were written (6 for Ethernet). len must be set to the buffer size, 8 for a long,
        /// before the call. A return of 0 means success; otherwise the value is a Win32 error code.
        /// </summary>
        [DllImport("iphlpapi.dll")]
        private static extern int SendARP(int dest, int host, ref long mac, ref int len);

        [DllImport("Ws2_32.dll")]
        private static extern int inet_addr(string ip);
        

        /// <summary>
        /// 0x20019, the standard combination of read-control rights with the query, enumerate and
        /// notify key rights. It can be OR-ed with a WOW64 flag; for example, 131097 | 256 = 131353
        /// opens for reading in the 64-bit view.
        /// </summary>
        public const int KEY_READ = 131097;

        /// <summary>
        /// 0x20006: write-control rights plus the KEY_SET_VALUE (2) and create-subkey (4) rights.
        /// </summary>
        public const int KEY_WRITE = 131078;

        /// <summary>
        /// Narrowest right that still lets RegQueryValueEx read a value from the opened key.
        /// </summary>
        public const int KEY_QUERY_VALUE = 1;

        public const int KEY_SET_VALUE = 2;

        /// <summary>
        /// Forces the 64-bit registry view even from a 32-bit process, bypassing the redirection of
        /// 32-bit processes to the Wow6432Node branch.
        /// </summary>
        public const int KEY_WOW64_64KEY = 256;

        /// <summary>
        /// Forces the 32-bit view. It is not meant to be combined with KEY_WOW64_64KEY in the same
        /// samDesired.
        /// </summary>
        public const int KEY_WOW64_32KEY = 512;

        /// <summary>
        /// The REG_ values below are the type codes that RegQueryValueEx writes into lpType. They
        /// tell how to read the returned bytes.
        /// </summary>
        public const int REG_NONE = 0;

        /// <summary>
        /// A NUL-terminated string. Through the W entry point used here the bytes are UTF-16, so a
        /// value of "AB" comes back as 6 bytes including the terminator.
        /// </summary>
        public const int REG_SZ = 1;

        /// <summary>
        /// A string that may hold unexpanded %NAME% environment references. The raw bytes are
        /// returned without expansion.
        /// </summary>
        public const int REG_EXPAND_SZ = 2;

        public const int REG_BINARY = 3;

        /// <summary>
        /// Four bytes in little-endian order. For example, bytes 01 00 00 00 read as the value 1.
        /// </summary>
        public const int REG_DWORD = 4;

        /// <summary>
        /// Four bytes with the most significant byte first, the reverse of REG_DWORD.
        /// </summary>
        public const int REG_DWORD_BIG_ENDIAN = 5;

        public const int REG_LINK = 6;

        /// <summary>
        /// A sequence of NUL-terminated UTF-16 strings, ended by an extra NUL.
        /// </summary>
        public const int REG_MULTI_SZ = 7;

        public const int REG_RESOURCE_LIST = 8;

        public const int REG_FULL_RESOURCE_DESCRIPTOR = 9;

        public const int REG_RESOURCE_REQUIREMENTS_LIST = 10;

        /// <summary>
        /// An eight-byte little-endian integer.
        /// </summary>
        public const int REG_QWORD = 11;

        /// <summary>
        /// Explicit W entry point with Unicode marshaling, so subkey names are passed as UTF-16. A
        /// return of 0 means success and phkResult holds an open key. Any other value is a Win32
        /// error code, and the out handle is then not usable. A successfully opened key must be
        /// closed with RegCloseKey.
        /// </summary>
        [DllImport("Advapi32.dll", EntryPoint = "RegOpenKeyExW", CharSet = CharSet.Unicode)]
        private static extern int RegOpenKeyEx(IntPtr hKey, [In] string lpSubKey, int ulOptions, int samDesired, out IntPtr phkResult);

        /// <summary>
        /// lpcbData is in/out: on entry it is the size of lpData in bytes, and on return it is the
        /// byte count written. If the buffer is too small the call returns ERROR_MORE_DATA (234)
        /// and sets lpcbData to the size needed. Passing a null buffer is a way to learn that size
        /// first. lpReserved must be IntPtr.Zero.
        /// </summary>
        [DllImport("Advapi32.dll", EntryPoint = "RegQueryValueExW", CharSet = CharSet.Unicode)]
        private static extern int RegQueryValueEx(IntPtr hKey, [In] string lpValueName, IntPtr lpReserved, out int lpType, [Out] byte[] lpData, ref int lpcbData);

        /// <summary>
        /// Releases a handle obtained from RegOpenKeyEx. It returns 0 on success.
        /// </summary>
        [DllImport("advapi32.dll")]
        private static extern int RegCloseKey(IntPtr hKey);

        /// <summary>
        /// SetLastError = true lets Marshal.GetLastWin32Error report why a call failed. Failure is
        /// signaled by INVALID_HANDLE_VALUE, not IntPtr.Zero.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern IntPtr PowerCreateRequest(ref POWER_REQUEST_CONTEXT Context);

        /// <summary>
        /// Activates one request type on the handle. The request stays in force until
        /// PowerClearRequest or until the handle is closed. It returns false on failure, with the
        /// reason in the last Win32 error.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern bool PowerSetRequest(IntPtr PowerRequestHandle, PowerRequestType RequestType);

        /// <summary>
        /// Counterpart to PowerSetRequest for the same request type. It should run before the
        /// handle is closed so the request ends cleanly.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern bool PowerClearRequest(IntPtr PowerRequestHandle, PowerRequestType RequestType);

        /// <summary>
        /// Closes a kernel handle such as the one from PowerCreateRequest. After this, the stored
        /// IntPtr must not be used again.
        /// </summary>
        [DllImport("kernel32.dll")]
        internal static extern bool CloseHandle(IntPtr hObject);

        /// <summary>
        /// Export names are ANSI, hence CharSet.Ansi with ExactSpelling so no A/W suffix is tried.
        /// BestFitMapping = false with ThrowOnUnmappableChar = true makes the marshaler throw
        /// rather than silently substitute characters that have no ANSI form. The result is
        /// IntPtr.Zero when the export is not found.
        /// </summary>
        [DllImport("kernel32", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false, ThrowOnUnmappableChar = true)]
        internal static extern IntPtr GetProcAddress(IntPtr hModule, string procName);

        /// <summary>
        /// Loads a DLL by name or path as UTF-16. It returns IntPtr.Zero on failure. A non-zero
        /// module handle is what GetProcAddress expects as hModule.
        /// </summary>
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode)]
        internal static extern IntPtr LoadLibrary(string dllToLoad);

        /// <summary>
        /// Applies the ES_ flags to the calling thread. It returns the previous state, or 0 on
        /// failure. Because it is per thread, the state ends when the thread that set it exits.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern uint SetThreadExecutionState(uint esFlags);

        public const int SOFTWARE_STOP = 0;

        public const int SOFTWARE_START = 1;



        // Position of scrollbar which is specifying how many lines are above the upper edge of main window
        private int LastScrollValue;

        /// <summary>
        /// Designer-style container. Components added to it can all be released together through
        /// its Dispose.
        /// </summary>
        private IContainer components;
        private MenuStrip toolStrip1Menu;
        private StatusStrip statusStrip1;
        private SplitContainer splitContainerMain;
        private TreeView treeView1;
        private ToolStripMenuItem fileToolStripMenuItem;
        private ToolStripMenuItem optionsToolStripMenuItem;
        private ToolStripMenuItem aboutToolStripMenuItem;
        private TabControl tabControl1;
        private TabPage tabPage1;
        private TabPage tabPage2;
        private TabPage tabPage3;
        private TabPage tabPage4;
        private ImageList imageListTreeView;
        private ToolStripStatusLabel toolStripStatusLabel1;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem startToolStripMenuItem;
        private ToolStripMenuItem stopToolStripMenuItem;
        /// <summary>
        /// Typed-dataset pattern: a TableAdapter fills a table of a DataSet, and a BindingSource
        /// exposes that table to bound controls. The Metal, Events and Parameter triples below
        /// follow that shape.
        /// </summary>
        private BindingSource MetalBindingSource;
        private SharkNetIIDataSet MetalDataSet;
        private SharkNetIIDataSetTableAdapters.MetalTableAdapter MetalTableAdapter;
        private BindingSource unitsBindingSource;
        private SharkNetIIDataSetTableAdapters.UnitsTableAdapter unitsTableAdapter;
        private SharkNetIIDataSetTableAdapters.TableAdapterManager tableAdapterManager;
        /// <summary>
        /// System.Windows.Forms.Timer is spelled out because System.Threading, which is imported,
        /// also defines a Timer, and the short name would be ambiguous. Its Tick event runs on the
        /// UI thread. A handler can therefore touch controls directly, but a slow handler blocks
        /// the window.
        /// </summary>
        private System.Windows.Forms.Timer timer1;
        private ContextMenuStrip contextMenuStrip2;
        private ToolStripMenuItem startAllToolStripMenuItem;
        private ToolStripMenuItem addNewUnitToolStripMenuItem;
        private ToolStripMenuItem stopAllToolStripMenuItem;
        private ToolStripMenuItem deleteToolStripMenuItem;
        private ToolStripMenuItem exitToolStripMenuItem;
        private ToolStripMenuItem configurationToolStripMenuItem;
        private PictureBox pictureBox1;
        private NumericUpDown numericUpDownTime;
        private CheckBox checkBoxTime;
        private GroupBox groupBox2;
        private DateTimePicker timePickerEnd;
        private DateTimePicker datePickerEnd;
        private GroupBox groupBox1;
        private DateTimePicker timePickerStart;
        private DateTimePicker datePickerStart;
        private BindingSource EventsBindingSource;
        private SharkNetIIDataSet EventsDataSet;
        private SharkNetIIDataSetTableAdapters.EventsTableAdapter EventsTableAdapter;
        /// <summary>
        /// A separate SharkNetIIDataSet instance with its own tables, so filling it does not
        /// disturb rows loaded into MetalDataSet or EventsDataSet.
        /// </summary>
        private SharkNetIIDataSet ParameterDataSet;
        private ToolStripStatusLabel toolStripStatusLabel2;
        /// <summary>
        /// ReportViewer from Microsoft.Reporting.WinForms. Each viewer field holds its own report
        /// and data sources, and renders independently of the others.
        /// </summary>
        private Microsoft.Reporting.WinForms.ReportViewer paraReportViewer;
        private BindingSource ParameterBindingSource;
        private SharkNetIIDataSetTableAdapters.ParameterTableAdapter ParameterTableAdapter;
        private TabPage tabPage6;
        private Microsoft.Reporting.WinForms.ReportViewer IFSreportViewer;
        private TabPage tabPage5;
        private BindingSource paraUpdateBindingSource;
        private SharkNetIIDataSetTableAdapters.ParaUpdateTableAdapter paraUpdateTableAdapter;
        private GroupBox groupBox3;
        private CheckBox checkBoxOther;
        private CheckBox checkBoxError;
        private CheckBox checkBoxParameter;
        private CheckBox checkBoxPVS;
        private CheckBox checkBoxProduct;
        private TableLayoutPanel tableLayoutPanel1;
        private TableLayoutPanel tableLayoutPanel2;
        private GroupBox groupBox4;
        private Button buttonParameters;
        private Button buttonPassword;
        private Button buttonIFS;
        private TableLayoutPanel tableLayoutPanel3;
        private GroupBox groupBox5;
        private Button buttonParaTransfer;
        private PictureBox pictureBox2;
        private ComboBox comboBoxTime;
        /// <summary>
        /// Tray icon. It only appears while its Visible property is true, and it stays in the
        /// notification area until hidden or disposed.
        /// </summary>
        private NotifyIcon notifyIcon1;
        private TableLayoutPanel tableLayoutPanel5;
        private Label label2;
        private DataGridView dataGridView1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn11;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn12;
        private GroupBox groupBox6;
        private Button button3;
        private Button button7;
        private Button button8;
        private PictureBox pictureBox3;
        private PictureBox pictureBox4;
        private PictureBox pictureBoxSchedule;
        private Label labelConnections;
        private Label label3;
        private PictureBox pictureBoxAllMetal;
        private CheckBox checkBoxActions;
        private TabPage tabPage7;
        private TableLayoutPanel tableLayoutPanel4;
        private PictureBox pictureBoxS2Screen;
        private ToolStripStatusLabel toolStripStatusLabel3;
        private BindingSource productCountBindingSource;
        private SharkNetIIDataSetTableAdapters.ProductCountTableAdapter productCountTableAdapter;
        private Label labelGreen;
        private Label labelGray;
        private Label labelRed;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem configureToolStripMenuItem;
        private ContextMenuStrip contextMenuStrip3;
        private ToolStripMenuItem exitToolStripMenuItem1;
        private ToolStripMenuItem restoreToolStripMenuItem;
        private TableLayoutPanel tableLayoutPanel6;
        private RichTextBox richTextBox1;
        private DataGridView dataGridView2;
        private Label label1;
        private Label label9;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem testToolStripMenuItem;
        private ToolStripMenuItem exitToolStripMenuItem2;
        private ToolStripMenuItem optionsToolStripMenuItem1;
        private ToolStripMenuItem configurationToolStripMenuItem1;
        private ToolStripMenuItem aboutToolStripMenuItem1;
        private ToolStripStatusLabel toolStripStatusLabel4;
        private ToolStripStatusLabel toolStripStatusLabel5;
        private ToolStripStatusLabel toolStripStatusLabel6;
        private ToolStripContainer toolStripContainer1;
        private ToolStrip toolStrip2Buttons;
        private ToolStripButton toolStripButton1;
        private ToolStripButton toolStripButton2;
        private ToolStripButton toolStripButton3;
        private ToolStripButton toolStripButton4;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripLabel toolStripLabel1;
        private CheckBox checkBoxAllUnits;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripButton toolStripButton5;
        private ToolStripButton toolStripButton6;
        private ToolStripSeparator toolStripSeparator5;
        private ToolStripButton toolStripButton7;
        private ToolStripButton toolStripButton8;
        private CombiParamDataSet combiDataSet;
        private BindingSource combiBindingSource;
        private CombiParamDataSetTableAdapters.CombiParamTableAdapter combiParamTableAdapter;
        private SharkNetIIDataSet SharkNetIIDataSet;
        private Label labelNoRemote;
        private ToolStripMenuItem optionsNewUnitToolStripMenuItem;
        private ListView listViewMetalReport;
        private Panel panel1;
        private Button button1;
        private Label labelMetal;
        private ListView listView2;
        private ColumnHeader columnHeader2;
        private ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        private ColumnHeader columnHeader5;
        private ColumnHeader columnHeader6;
        /// <summary>
        /// Graph control from the ZedGraph library. Curves added to its GraphPane only show after
        /// the axes are recalculated and the control is redrawn.
        /// </summary>
        private ZedGraph.ZedGraphControl zedGraphControl1;
        private Button button2;
        private Panel panel2;
        private Button button9;
        private ListView listView3;
        private ColumnHeader columnHeader7;
        private ColumnHeader columnHeader8;
        private ColumnHeader columnHeader9;
        private Button button10;
        private Label label8;
        private ListView listView4;
        private ColumnHeader columnHeader12;
        private ContextMenuStrip contextMenuListView;
        private ToolStripMenuItem toolStripMenuItem1;
        private ToolStripMenuItem toolStripMenuItem2;
        private Label labelOrange;
        private Label labelBlue;
        private Label labelPurple;
        private Microsoft.Reporting.WinForms.ReportViewer eventReportViewer;
        private Microsoft.Reporting.WinForms.ReportViewer metalReportViewer;
        private ColumnHeader columnHeader11;
        private ToolTip toolTipProduct;
        private CheckBox checkBoxMetal;
        private ToolStripMenuItem updateShark2ToolStripMenuItem;
        private ColumnHeader columnHeader13;
        private BindingSource metalBindingSource1;
        private Button button4;
        private Button button5;
        private ToolTip toolTipButtons;
        private ToolStripSeparator toolStripSeparator6;
        private TableLayoutPanel tableLayoutPanel7;
        private GroupBox groupBox7;
        private Button button6;
        /// <summary>
        /// Another UI-thread timer. Like the other System.Windows.Forms.Timer fields, it fires only
        /// while Enabled is true and only when the message loop is free.
        /// </summary>
        private System.Windows.Forms.Timer timerIFSPrint;
        private ToolStripSeparator toolStripSeparator8;
        private ToolStripMenuItem resetAllMetalCountersToolStripMenuItem;
        private ToolStripMenuItem resetAllProductCountersToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator7;
        private ToolStripMenuItem resetMetalCounterToolStripMenuItem;
        private ToolStripMenuItem resetProductCounterToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator9;
        private ToolStripMenuItem databaseToolStripMenuItem;
        private ToolStripMenuItem backupToolStripMenuItem;
        private ToolStripMenuItem newToolStripMenuItem;
        private NumericUpDown numericUpFilterAmpMV;
        /// <summary>
        /// Its ticks cannot overlap one another, since each runs on the UI thread.
        /// </summary>
        private System.Windows.Forms.Timer timerReportUpdate;
        private ToolStripMenuItem restoreToolStripMenuItem1;
        private ToolStripSeparator toolStripSeparator10;
        private TabPage tabPage8;
        private DataGridView dataGridViewCW;
        private CWDataSet cWDataSet;
        private BindingSource productWeightsBindingSource;
        private CWDataSetTableAdapters.ProductWeightsTableAdapter productWeightsTableAdapter;
        private TableLayoutPanel tableLayoutPanel8;
        private ZedGraph.ZedGraphControl zedGraphControlCW1;
        private ZedGraph.ZedGraphControl zedGraphControlCW2;
        private TabControl tabControlCW;
        private TabPage tabPageBatches;
        private TabPage tabPageWeights;
        private BindingSource batchesBindingSource;
        private CWDataSetTableAdapters.BatchesTableAdapter batchesTableAdapter;
        private TabPage tabPageOverview;
        private TableLayoutPanel tableLayoutPanel9;
        private GroupBox groupBox8;
        private ListView listViewCW;
        private ColumnHeader columnHeader10;
        private ColumnHeader columnHeader14;
        private ColumnHeader columnHeader15;
        private Button buttonStartNewBatch;
        /// <summary>
        /// PrintDocument raises PrintPage once per page. The handler sets HasMorePages to ask for
        /// the next one.
        /// </summary>
        private System.Drawing.Printing.PrintDocument printDocument1;
        private Button button11;
        private Button button12;
        private TabPage tabPage9;
        private ListView listViewXrayEvents;
        private ColumnHeader columnHeader16;
        private ColumnHeader columnHeader17;
        private ColumnHeader columnHeader18;
        private ColumnHeader columnHeader19;
        private TableLayoutPanel tableLayoutPanel11;
        private Label labelXrayEvents;
        private ListView listView6;
        private ColumnHeader columnHeaderID;
        private ColumnHeader columnHeaderDate;
        private ColumnHeader columnHeaderTime;
        private ColumnHeader columnHeaderDesc;
        private Label labelContaminations;
        private Label labelXrayOnOff;
        private TabPage tabPage10;
        private TableLayoutPanel tableLayoutPanel12;
        private ListView listView7;
        private ColumnHeader columnHeader24;
        private ColumnHeader columnHeader25;
        private ColumnHeader columnHeader26;
        private ColumnHeader columnHeader28;
        private ColumnHeader columnHeader27;
        private ListView listView8;
        private ColumnHeader columnHeader29;
        private ColumnHeader columnHeader30;
        private ColumnHeader columnHeader31;
        private ColumnHeader columnHeader32;
        private ColumnHeader columnHeader33;
        private PictureBox pictureBoxXray;
        private ColumnHeader columnHeaderContam;
        private NumericUpDown numericUpDown1;
        private CheckBox checkBox1;
        private Label label10;
        private ZedGraph.ZedGraphControl zedGraphControlTA;
        private TabPage tabPage11;
        private TableLayoutPanel tableLayoutPanel13;
        private BindingSource productGroupsBindingSource;
        private CWDataSetTableAdapters.ProductGroupsTableAdapter productGroupsTableAdapter;
        private BindingSource productNamesBindingSource;
        private CWDataSetTableAdapters.ProductNamesTableAdapter productNamesTableAdapter;
        private BindingSource productMapBindingSource;
        private CWDataSetTableAdapters.ProductMapTableAdapter productMapTableAdapter;
        private GroupBox groupBoxPN;
        private ListView listView9;
        private ColumnHeader columnHeader35;
        private ColumnHeader columnHeader36;
        private ColumnHeader columnHeader37;
        private ColumnHeader columnHeader38;
        private Label label12;
        private Label label11;
        private ComboBox comboBoxProducts;
        private Button buttonAssign;
        private NumericUpDown numericUpDownPNr;
        private BindingSource productViewBindingSource;
        private CWDataSetTableAdapters.ProductViewTableAdapter productViewTableAdapter;
        private TableLayoutPanel tableLayoutPanel14;
        private TreeView treeView2;
        private ContextMenuStrip contextMenuStripGroups;
        private ToolStripMenuItem addGroupToolStripMenuItem;
        private ContextMenuStrip contextMenuStripProducts;
        private ToolStripMenuItem deleteGroupToolStripMenuItem;
        private ContextMenuStrip contextMenuStripRoot;
        private ToolStripMenuItem addNewGroupToolStripMenuItem;
        private ToolStripMenuItem deleteProductToolStripMenuItem;
        private ContextMenuStrip contextMenuStripProductAssignments;
        private ToolStripMenuItem removeAssignmentToolStripMenuItem;
        private NumericUpDown numericUpDown2;
        private CheckBox checkBox2;
        private Label label13;
        private Label labelRejectedProducts;
        private TabPage tabPage12;
        private TableLayoutPanel tableLayoutPanel15;
        private Microsoft.Reporting.WinForms.ReportViewer reportViewerXrayImage;
        private ContextMenuStrip contextMenuXray;
        private ToolStripMenuItem showRejectReportToolStripMenuItem;
        private TabPage tabPage13;
        private Microsoft.Reporting.WinForms.ReportViewer xrayIFSreportViewer;
        private TableLayoutPanel tableLayoutPanel16;
        private TabPage tabPage14;
        private Microsoft.Reporting.WinForms.ReportViewer reportViewerWideXray;
        private BindingSource XrayWidePositionsBindingSource;
        private TextBox textBoxProdName;
        private BindingSource productListViewBindingSource;
        private CWDataSetTableAdapters.ProductListViewTableAdapter productListViewTableAdapter;
        private CWDataSetTableAdapters.TableAdapterManager tableAdapterManager1;
        private Label labelAssignedProducts;
        private Button button13;
        private Button buttonParaLoad;
        private Button buttonParaSave;
        private Panel panel3;
        private PictureBox pictureBox5;
        private TabPage tabPage15;
        private Microsoft.Reporting.WinForms.ReportViewer reportViewerCombiTU;
        private ColumnHeader columnHeader20;
        private ToolStripMenuItem presetProductNamesToolStripMenuItem;
        private ToolStripMenuItem resetSHARK2ToolStripMenuItem;
        private TableLayoutPanel tableLayoutPanel10;
        private Button buttonSaveWeights;
        private NumericUpDown numericUpDownFilterMetalProduct;
        private CheckBox checkBoxFilterMetalProduct;
        private RichTextBox richTextBox2;
        private Label label6;
        private ToolStripSeparator toolStripSeparator11;
        private ToolStripMenuItem sizeInfoToolStripMenuItem;
        private System.Windows.Forms.Timer timerDBCheck;
        private ToolStripMenuItem diagnosticsToolStripMenuItem;
        private ToolStripMenuItem createZIPToolStripMenuItem;
        private SharkNetIIDataSetTableAdapters.ParamSheetTableAdapter paramSheetTableAdapter1;
        private BindingSource paramSheetBindingSource;
        private paramSheetDataSet paramSheetDataSet;
        private paramSheetDataSetTableAdapters.ParamSheetTableAdapter paramSheetTableAdapter;
        private ColumnHeader columnHeader21;
        private System.Windows.Forms.Timer timerDateTimePicker;
        private Label label15;
        private ColumnHeader columnHeader1;
        /// <summary>
        /// Together with the insert, update and delete commands below, these serve sqlDataAdapter1.
        /// Fill runs the select command, and Update runs the other three according to each row's
        /// state (Added, Modified, Deleted).
        /// </summary>
        private SqlCommand sqlSelectCommand1;
        private SqlCommand sqlInsertCommand1;
        private SqlCommand sqlUpdateCommand1;
        private SqlCommand sqlDeleteCommand1;
        /// <summary>
        /// The adapter needs a valid Connection on each command it uses. Update throws if a row
        /// change has no matching command.
        /// </summary>
        private SqlDataAdapter sqlDataAdapter1;
        private BindingSource metalEventBindingSource;
        private SharkNetIIDataSetTableAdapters.MetalEventTableAdapter metalEventTableAdapter;
        private CWDataSetTableAdapters.ProductListViewTableAdapter productListViewTableAdapter1;
        private TableLayoutPanel tableLayoutPanel17;
        private Button button14;
        /// <summary>
        /// Same print-capable rich text control type as printDocBox, fully qualified for the same
        /// reason.
        /// </summary>
        private RichTextBoxPrintCtrl.RichTextBoxPrintCtrl richTextBoxBatch;
        private Button buttonSaveBatch;
        private Button buttonPrintBatch;
        private CheckBox checkBoxBatchReport;
        private Button buttonExportBatches;
        private CheckBox checkBoxDisplayHold;
        private ListView listViewBatches;
        private ColumnHeader columnHeaderBatchIndex;
        private ColumnHeader columnHeaderDateTimeStart;
        private ColumnHeader columnHeaderDateTimeEnd;
        private ColumnHeader columnHeaderProductNr;
        private ColumnHeader columnHeaderBatchSize;
        private ColumnHeader columnHeaderUnitNr;
        private ColumnHeader columnHeaderProductName;
        private DataGridViewTextBoxColumn DataGridViewColumnDateTime;
        private DataGridViewTextBoxColumn DataGridViewColumnBatchNumber;
        private DataGridViewTextBoxColumn DataGridViewColumnNumberProduct;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightProduct;
        private DataGridViewTextBoxColumn DataGridViewColumnGradeProduct;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightPass;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightAvg;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightTare;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightTU2;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightTU1;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightTO1;
        private DataGridViewTextBoxColumn DataGridViewColumnWeightTO2;
        private DataGridViewTextBoxColumn DataGridViewColumnCountTotal;
        private DataGridViewTextBoxColumn DataGridViewColumnCountPass;
        private DataGridViewTextBoxColumn DataGridViewColumnCountUnder;
        private DataGridViewTextBoxColumn DataGridViewColumnCountOver;
        private DataGridViewTextBoxColumn DataGridViewColumnCountMetal;
        private DataGridViewTextBoxColumn DataGridViewColumnCountInvalid;
        private CheckBox checkBoxLoggingInFile;
        /// <summary>
        /// A UI-thread timer whose Tick runs between other window messages, like the rest of the
        /// Timer fields.
        /// </summary>
        private System.Windows.Forms.Timer timerMemoryLog;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn13;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn14;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn15;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn17;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn18;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn16;
        private DataGridViewTextBoxColumn UnitActive;
        private DataGridViewTextBoxColumn DiagnosticActiv;
        private DataGridViewTextBoxColumn DatabaseName;
        private DataGridViewTextBoxColumn MetalCounter;
        private DataGridViewTextBoxColumn TotalCounter;
        private DataGridViewTextBoxColumn ExText;
        private DataGridViewTextBoxColumn SQLEx;
        private SharkNetIIDataSetTableAdapters.ProductNameTableAdapter productNameTableAdapter;
        private CombiParamDataSetTableAdapters.CombiParamTableAdapter combiParamTableAdapter1;
        private System.Windows.Forms.Timer timerParamSheet;
        private TableLayoutPanel tableLayoutPanelOverviewActions;
        private TableLayoutPanel tableLayoutPanelParametersButtons;
        private TableLayoutPanel tableLayoutPanel18;
        private TableLayoutPanel tableLayoutPanel19;
        private TableLayoutPanel tableLayoutPanel20;
        private TableLayoutPanel tableLayoutPanel21;
        private TableLayoutPanel tableLayoutPanel23;
        private TableLayoutPanel tableLayoutPanel22;
        private Panel panel4;
        private System.Windows.Forms.Timer timerReportTask;
        private ToolStripMenuItem reportWizardToolStripMenuItem;
        private TabPage tabPage16;
        private Microsoft.Reporting.WinForms.ReportViewer reportViewer1;
        private SharkNetIIDataSetTableAdapters.MetalStatisticsTableAdapter metalStatisticsTableAdapter;
        private BindingSource MetalStatisticsBindingSource;
        /// <summary>
        /// A second adapter of the same MetalStatistics type. Two instances keep their own
        /// connection and command settings.
        /// </summary>
        private SharkNetIIDataSetTableAdapters.MetalStatisticsTableAdapter metalStatisticsTableAdapter1;
        /// <summary>
        /// The statistics data sets below are distinct instances of one schema. The same table type
        /// can hold different fills, one per BindingSource, side by side.
        /// </summary>
        private SharkNetIIDataSet MetalStatisticDataSet;
        private SharkNetIIDataSet MetalStatistic2DataSet;
        private BindingSource MetalStatistics2BindingSource;
        private SharkNetIIDataSet MetalStatisticAmpDataSet;
        private SharkNetIIDataSet MetalStatisticAmp2DataSet;
        private BindingSource MetalStatisticAmpBindingSource;
        private BindingSource MetalStatisticAmp2BindingSource;
        private SharkNetIIDataSet MetalStatisticAmp3DataSet;
        private SharkNetIIDataSet MetalStatisticAmp4DataSet;
        private BindingSource MetalStatisticAmp3BindingSource;
        private BindingSource MetalStatisticAmp4BindingSource;
        private SharkNetIIDataSetTableAdapters.EventsPVSStatisticsTableAdapter eventsPVSStatisticsTableAdapter;
        private BindingSource EventsPVSStatisticsBindingSource;
        private SharkNetIIDataSet EventsPVSDataSet;
        private SharkNetIIDataSet EventsPVS2DataSet;
        private BindingSource EventsPVS2BindingSource;
        private SharkNetIIDataSetTableAdapters.EventStandbyStatisticsTableAdapter eventStandbyStatisticsTableAdapter;
        private CombiParamDataSetTableAdapters.CombiParamTableAdapter combiParamTableAdapter2;
        private SharkNetIIDataSet EventStandbyStatisticsDataSet;
        private BindingSource EventStandbyStatisticsBindingSource;
        private SharkNetIIDataSet EventStandbyStatistics2DataSet;
        private BindingSource EventStandbyStatistics2BindingSource;
        private SharkNetIIDataSet EventStandbyStatistics3DataSet;
        private BindingSource EventStandbyStatistics3BindingSource;
        private SharkNetIIDataSetTableAdapters.MetalProductStatisticsTableAdapter metalProductStatisticsTableAdapter;
        private BindingSource metalProductStatisticsBindingSource;
        private SharkNetIIDataSet metalProductStatisticsDataSet;
        private SHARKNET2DataSet sHARKNET2DataSet;
        private TableLayoutPanel tableLayoutPanel24;
        private Label label4;
        private DateTimePicker dateTimePickerStatisticsProdFilter;
        private NumericUpDown numericUpDownStatisticsProdFilter;
        private Label label5;
        private Label label7;
        private TabPage tabPage17;
        private TableLayoutPanel tableLayoutPanel25;
        private Label label16;
        private NumericUpDown numericUpDown3;
        private CheckBox checkBox3;
        private CheckBox checkBoxIFSProdFilter;
        private NumericUpDown numericUpDownIFSProdFilter;
        private Label label14;
        private SharkNetIIDataSetTableAdapters.ProductInfoTableAdapter productInfoTableAdapter;
        private GroupBox groupBoxFilterMetal;
        private GroupBox groupBoxEventsFilter;
        private GroupBox groupBoxIFSFilter;
        private GroupBox groupBoxStatisticsFilter;
        private System.Windows.Forms.Timer timerDBCountOpSys;
        private System.Windows.Forms.Timer timerDBOpSys;
        private SharkNetIIDataSetTableAdapters.UnitStateTableAdapter unitStateTableAdapter;
        /// <summary>
        /// Three instances of the same data set, each paired with one of the UnitState binding
        /// sources below. Filling one leaves the other two unchanged.
        /// </summary>
        private SharkNetIIDataSet UnitStateDataSet1;
        private SharkNetIIDataSet UnitStateDataSet2;
        private SharkNetIIDataSet UnitStateDataSet3;
        private BindingSource UnitState1BindingSource;
        private BindingSource UnitState2BindingSource;
        private BindingSource UnitState3BindingSource;
        private ListView listView1;
        private ColumnHeader columnHeader22;
        private ListView listView5;
        private ColumnHeader columnHeader23;
        private ListView listView10;
        private ColumnHeader columnHeader34;
        private ToolStripMenuItem openDatabaseToolStripMenuItem;
        private System.Windows.Forms.Timer timerViewer;
        private Button buttonReprintMetalLabels;
        private Label labelBoardIDMetal;
        private NumericUpDown numericUpDownBoardIDMetal;
        private GroupBox groupBoxPrintLabel;
        /// <summary>
        /// Chart from System.Windows.Forms.DataVisualization.Charting. Its series and chart areas
        /// are collections, and a point added to a series that names a missing chart area causes an
        /// error when the chart draws.
        /// </summary>
        private System.Windows.Forms.DataVisualization.Charting.Chart chart1;
        private ColumnHeader columnHeader39;
        private ToolTip toolTip1;
        private ToolStripMenuItem switchToExternalDatabaseToolStripMenuItem;
        private SharkNetIIDataSetTableAdapters.UnitOpStateTableAdapter unitOpStateTableAdapter;
        private TableLayoutPanel tableLayoutPanel26;
        private CheckBox checkBoxStatisticsProdFilter;
        private DateTimePicker dateTimePickerStatisticsProdFilterTime;
        /// <summary>
        /// A UI-thread timer, so scrolling state read on a tick is read from the same thread that
        /// owns the controls.
        /// </summary>
        private System.Windows.Forms.Timer timerMonitorScrolling;
        private TableLayoutPanel tableLayoutPanel27;
        private TableLayoutPanel tableLayoutPanel28;
        private TableLayoutPanel tableLayoutPanel30;
        private TableLayoutPanel tableLayoutPanel29;
        private TableLayoutPanel tableLayoutPanel31;
        private TableLayoutPanel tableLayoutPanel32;
        /// <summary>
        /// A second binding source and data set beside EventsBindingSource and MetalDataSet. Each
        /// pair binds its own rows, so one list can change without moving the other's current
        /// position.
        /// </summary>
        private BindingSource EventsBindingSource2;
        private SharkNetIIDataSet MetalDataSet2;
        private ToolStripMenuItem devicesToolStripMenuItem;
        private ToolStripMenuItem loadToolStripMenuItem;
        private ToolStripMenuItem saveToolStripMenuItem;
    }
}
