/*
 * Starts the main window and manages the unit list that drives device communication. The
 * constructor recovers or repairs the per-user settings file, fixes the UI culture before the
 * controls are built, and trims the tab pages and toolbars. Form1_Load then parses command-line
 * options, loads the device list with retries, and starts every unit. The unit list in SNETDevices
 * is shared by the lookup helpers, the start and stop handlers, and AddNewUnit and UpdateUnit.
 * Each of these maps a unit number to its row index, and that row index doubles as the
 * coordinator's thread number. Helpers for logging, licensing, image viewing and report export to
 * PDF or Word sit alongside.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using Microsoft.Reporting.WinForms;
using SharkUnits;
using ZedGraph;
using System.Diagnostics;
using System.Security.Cryptography;
using System.Configuration;

namespace SharkNet2cs
{
    public partial class Form1 : Form
    {
        private DateTime lastReportRenderTime = DateTime.Now;
        private DateTime lastMouseMoveTime = DateTime.Now;
        private DateTime lastStatusNoteTime = DateTime.Now;
        /// <summary>
        /// Starts true when the form is created, so the first comparison treats all units as
        /// selected.
        /// </summary>
        private bool lastControlAllUnits = true;

        private int screenRequestType = 1;

        /// <summary>
        /// DateTime(0) is the same instant as DateTime.MinValue, so any real timestamp compares
        /// later than this initial marker.
        /// </summary>
        private DateTime markerDateTime = new DateTime(0);
        /// <summary>
        /// -1 marks that no unit is selected for the marker, because real unit numbers checked
        /// elsewhere in this file are greater than zero.
        /// </summary>
        private int markerUnitId = -1;

        private string selectedXrayDB = "";
        private string selectedImageDirectory = "";

        private UpdateForm myUpdateForm = new UpdateForm();

        private Rectangle noteRectangle = new Rectangle(0, 0, 0, 0);

        private string batch_csv = "";

        private XrayImageForm xrayImgForm = new XrayImageForm();

        /// <summary>
        /// Holds the configured units in row order; every row index used below is an index into
        /// this collection.
        /// </summary>
        private SharkNETDevices SNETDevices = new SharkNETDevices();
        public string order_id_string = "";
        private string ErrorPos = "";
        private string LastSelectedTabPageName = string.Empty;
        private string lastErrorMessage = "";
        /// <summary>
        /// Starts at DateTime.MinValue, so the first error always counts as later than any previous
        /// one.
        /// </summary>
        private DateTime LastErrorDateTime = DateTime.MinValue;
        private DateTime lastMetalAlarmTime = DateTime.Now;

        #region Variables and Initialization for SharkNETControl
        private DateTime LastFullScreenRefresh = DateTime.MinValue;
        private DateTime FullScreenRefresh = DateTime.MinValue;
        private CWDataSet.ProductWeightsDataTable GridViewProductWeights = new CWDataSet.ProductWeightsDataTable();
        private int showGridViewBatchIndex = -1;
        /// <summary>
        /// A dedicated object used only as a lock target, kept separate from the form instance.
        /// </summary>
        private object _LockCmdText = new object();
        /// <summary>
        /// Holds one entry per possible index from 0 to 254, so any unit index in that range can be
        /// stored without resizing.
        /// </summary>
        private uint[] LastUnitState = new uint[255];

        DateTime CombiTuBoardTime = DateTime.Now;
        #endregion
        #region Variables for Xray Evaluation
        /// <summary>
        /// Owns the per-unit worker threads; startSingleUnit configures and starts units through
        /// it, addressed by row index.
        /// </summary>
        public Coordinator _coordinator = new Coordinator();

        DateTime lastUpdateOverview = DateTime.Now;
        /// <summary>
        /// Starts 24 hours in the past, so it is already well before the current time when the form
        /// opens.
        /// </summary>
        DateTime lastBatchSelectTime = DateTime.Now.AddHours(-24);
        
        int lastXrayBoardID = -1;
        int lastSelectedBoardID = -1;
        int lastXrayLogID = -1;
        int lastXrayRejlogID = -1;

        double mmPerPixelX = 1.0;
        double mmPerPixelY = 1.0;
        double xray_ratio_x = 1.0;
        double xray_ratio_y = 1.0;
        SharkNetIIDataSet.XrayWidePositionsDataTable posTableWide = new SharkNetIIDataSet.XrayWidePositionsDataTable();
        DateTime lastListView6Click = DateTime.Now;

        public string XrayRejectImage = "";
        public string XrayProductName = "";
        /// <summary>
        /// Ticks of zero give the earliest representable time until a reject time is assigned.
        /// </summary>
        public DateTime XrayRejectTime = new DateTime(0);

        Random XrayRND = new Random();
        #endregion
        #region Consts
        /// <summary>
        /// The default trial length in days; LicenseCheck works with its own local copy of this
        /// value.
        /// </summary>
        public int trialDays = 30;
        #endregion

        public Form1()
        {
            // Init stays true for the whole constructor; it is reset on success and in the general
            // exception path, but not after an SqlException.
            Init = true;
            try
            {
                string[] args = Environment.GetCommandLineArgs();
                // Viewer mode is switched on by a "-viewer" argument in any letter case, and later
                // code uses it to skip device writes and background checks.
                IsSharkNetViewer = args.ToList().Exists(x => x.ToLower().Equals("-viewer"));

                MouseWheel += new MouseEventHandler(Form1_MouseWheel);

                string config_file_path = "";
                try
                {
                    // Opening the roaming-and-local level gives the path of this build's
                    // user.config, which may not exist yet after an install into a new folder.
                    var c = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal);
                    config_file_path = c.FilePath;

                    // Configdatei aus altem Verzeichnis holen
                    if (!File.Exists(config_file_path))
                    {
                        // FindLatestConfigFile returns an empty string when nothing is found, so
                        // the copy is only tried when an older file exists.
                        string latest_config_file = FindLatestConfigFile();
                        if (latest_config_file != "")
                        {
                            // The target folder of a fresh build may not exist yet, and File.Copy
                            // fails without it.
                            Directory.CreateDirectory(Path.GetDirectoryName(config_file_path));
                            System.IO.File.Copy(latest_config_file, config_file_path);
                            // Reload makes the settings object read the copied file instead of the
                            // defaults it loaded before the copy.
                            Properties.Settings.Default.Reload();
                        }
                    }

                }
                catch
                {
                }

                // Ist die Konfigurationsdatei kaputt, wird versucht sie wiederherzustellen (immer eine bak Datei vor Start)
                CheckAndRepairConfigFile();

                // A stored language outside the supported set is replaced first by the thread's UI
                // culture and, if that is also unsupported, by en-US; the result is saved so the
                // fallback is chosen only once.
                if (!isSupportedCulture(Properties.Settings.Default.Language))
                {
                    Properties.Settings.Default.Language = System.Threading.Thread.CurrentThread.CurrentUICulture.ToString();
                    if (!isSupportedCulture(Properties.Settings.Default.Language))
                        Properties.Settings.Default.Language = "en-US";
                    Properties.Settings.Default.Save();
                }
                // The UI culture must be set before InitializeComponent, because the form's
                // localized resources are resolved against it when the controls are created.
                Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(Properties.Settings.Default.Language);

                InitializeComponent();

                toolStripButton7.Visible = false;
                databaseToolStripMenuItem.Visible = false;
                presetProductNamesToolStripMenuItem.Visible = false;
                reportWizardToolStripMenuItem.Visible = false;
                panel4.Visible = false;
                devicesToolStripMenuItem.Visible = true;
                // Panel4 is hidden, so the tab control is grown by the panel's height to fill the
                // freed space.
                tabControl1.Height += panel4.Height;
                // Removes each listed page only if it is still present, because calling Remove on
                // a page that is not in the collection has no effect to rely on.
                if (tabControl1.TabPages.Contains(tabPage1)) { tabControl1.TabPages.Remove(tabPage1); }
                if (tabControl1.TabPages.Contains(tabPage2)) { tabControl1.TabPages.Remove(tabPage2); }
                if (tabControl1.TabPages.Contains(tabPage3)) { tabControl1.TabPages.Remove(tabPage3); }
                if (tabControl1.TabPages.Contains(tabPage6)) { tabControl1.TabPages.Remove(tabPage6); }
                if (tabControl1.TabPages.Contains(tabPage8)) { tabControl1.TabPages.Remove(tabPage8); }
                if (tabControl1.TabPages.Contains(tabPage9)) { tabControl1.TabPages.Remove(tabPage9); }
                if (tabControl1.TabPages.Contains(tabPage10)) { tabControl1.TabPages.Remove(tabPage10); }
                if (tabControl1.TabPages.Contains(tabPage11)) { tabControl1.TabPages.Remove(tabPage11); }
                if (tabControl1.TabPages.Contains(tabPage12)) { tabControl1.TabPages.Remove(tabPage12); }
                if (tabControl1.TabPages.Contains(tabPage13)) { tabControl1.TabPages.Remove(tabPage13); }
                if (tabControl1.TabPages.Contains(tabPage14)) { tabControl1.TabPages.Remove(tabPage14); }
                if (tabControl1.TabPages.Contains(tabPage15)) { tabControl1.TabPages.Remove(tabPage15); }
                if (tabControl1.TabPages.Contains(tabPage16)) { tabControl1.TabPages.Remove(tabPage16); }
                if (tabControl1.TabPages.Contains(tabPage17)) { tabControl1.TabPages.Remove(tabPage17); }

                // tabPage8 was removed above, so adding it again places it after every page that
                // remains.
                if (!tabControl1.TabPages.Contains(tabPage8)) { tabControl1.TabPages.Add(tabPage8); }

                switchTimeFormat();

                splashForm = new Splash();
                splashForm.Show();

                // When this environment variable is set, relative paths used later resolve against
                // that directory instead of the start directory.
                string directory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY");
                if (directory != null)
                {
                    Directory.SetCurrentDirectory(directory);
                }

                // Layout is suspended while both strips are undocked and positioned, so the panel
                // does not rearrange between the moves.
                toolStripContainer1.TopToolStripPanel.SuspendLayout();
                toolStrip1Menu.Dock = DockStyle.None;
                toolStrip2Buttons.Dock = DockStyle.None;
                toolStrip1Menu.Location = new Point(0, 0);
                // Placing the button strip at the menu strip's height stacks it directly below the
                // menu, for example at y = 25 for a 25-pixel menu strip.
                toolStrip2Buttons.Location = new Point(0, toolStrip1Menu.Height);
                toolStripContainer1.TopToolStripPanel.ResumeLayout();

                metalReportViewer.Visible = false;
                eventReportViewer.Visible = false;

                if (Properties.Settings.Default.UpgradeRequired)
                {
                    // Upgrade copies the values of the previous build's settings into this one;
                    // clearing the flag and saving ensures this happens only once per new build.
                    Properties.Settings.Default.Upgrade();
                    Properties.Settings.Default.UpgradeRequired = false;
                    Properties.Settings.Default.Save();
                }

                Text = "IXVILOR SHARKNET 2 LIGHT - REMOTE MAINTENANCE";
                if (Properties.Settings.Default.CombiSystem)
                {
                    // Yellow signals that the all-units box is checked; transparent means it is
                    // not.
                    checkBoxAllUnits.BackColor = checkBoxAllUnits.Checked ? Color.Yellow : Color.Transparent;
                }
                else
                {
                    checkBoxAllUnits.Visible = false;
                }

                // A stored value on or before 1 Jan 2001 is treated as never set and replaced with
                // the current time.
                if (Properties.Settings.Default.AutoPrintLastTime <= new DateTime(2001, 1, 1))
                {
                    Properties.Settings.Default.AutoPrintLastTime = DateTime.Now;
                    Properties.Settings.Default.Save();
                }

                numericUpFilterAmpMV.Value = Properties.Settings.Default.FilterMetalAmplitude;
                numericUpDownFilterMetalProduct.Value = Properties.Settings.Default.FilterMetalProductNr;
                checkBoxFilterMetalProduct.Checked = Properties.Settings.Default.FilterMetalProductEnabled;
                checkBoxLoggingInFile.Checked = Properties.Settings.Default.LoggingInFile;
                checkBoxStatisticsProdFilter.Checked = Properties.Settings.Default.FilterStatisticsProductEnabled;
                numericUpDownStatisticsProdFilter.Value = Properties.Settings.Default.FilterStatisticsProductNr;
                dateTimePickerStatisticsProdFilter.Value = Properties.Settings.Default.FilterStatisticsDate;
                dateTimePickerStatisticsProdFilterTime.Value = Properties.Settings.Default.FilterStatisticsTime;
                checkBox3.Checked = Properties.Settings.Default.FilterUnitEventsProductEnabled;
                numericUpDown3.Value = Properties.Settings.Default.FilterUnitEventsProductNr;
                checkBoxIFSProdFilter.Checked = Properties.Settings.Default.FilterIFSProductEnabled;
                numericUpDownIFSProdFilter.Value = Properties.Settings.Default.FilterIFSProductNr;

                // The metal-label print controls are shown only when automatic metal label
                // printing and the combi system are both enabled.
                groupBoxPrintLabel.Visible = (Properties.Settings.Default.AutoPrintMetalLabel && Properties.Settings.Default.CombiSystem);
                buttonReprintMetalLabels.Visible = (Properties.Settings.Default.AutoPrintMetalLabel && Properties.Settings.Default.CombiSystem);
                labelBoardIDMetal.Visible = (Properties.Settings.Default.AutoPrintMetalLabel && Properties.Settings.Default.CombiSystem);
                numericUpDownBoardIDMetal.Visible = (Properties.Settings.Default.AutoPrintMetalLabel && Properties.Settings.Default.CombiSystem);

                Init = false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                splashForm.Hide();
                // Only this specific HResult shows the not-connected message; every SqlException
                // is still logged.
                if (ex.HResult == -2146232060)
                {
                    System.Windows.Forms.MessageBox.Show(Properties.Resources.SQLServerNotConnected);
                }
                LogMessageToFile("Form1() Constructor:  " + ex.Message);
            }
            catch (Exception ex)
            {
                splashForm.Hide();
                LogMessageToFile("Form1() Constructor: " + ex.Message);
                Init = false;
            }
        }

        /// <summary>
        /// Fügt einen Eintrag mit dem aktuellen Datum und Zeitstempel in den Inhalt einer Protokolldatei ein.
        /// Der Name der Protokolldatei, in die der Eintrag geschrieben wird, lautet log_form.txt.
        /// </summary>
        /// <param name="msg"> Eine Zeichenfolge, deren Inhalt in die Protokolldatei geschreiben wird.
        /// </param>
        public static void LogMessageToFile(string msg)
        {
            // The variable's value is joined to "Logs" with no separator added, so the log folder
            // depends on how that value ends.
            string logDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
            try
            {

                if (!Directory.Exists(logDirectory))
                {
                    Directory.CreateDirectory(logDirectory);
                }

                // Opening the writer with append set to true adds to the existing file instead of
                // replacing it, and it is created on first use.
                using (StreamWriter sw = new StreamWriter(logDirectory + "\\log_form.txt", true, System.Text.Encoding.Default))
                {
                    // Adds hundredths of a second to the culture's long time pattern, for example
                    // "HH:mm:ss" becomes "HH:mm:ss.ff", so each line reads like "yyyy-MM-dd
                    // HH:mm:ss.ff message".
                    string longTime = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                    sw.WriteLine(DateTime.Now.ToString("yyyy-MM-dd " + longTime) + " " + msg);
                }

            }
            catch
            {

            }
        }

        /// <summary>
        /// Keeps a one-generation backup of the user settings file and restores it when opening the
        /// configuration reports a corrupt file.
        /// </summary>
        private void CheckAndRepairConfigFile()
        {
            try
            {
                var configFile = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal);
                // The old backup is deleted first, because File.Copy without overwrite throws when
                // the target exists.
                string config_file_path_bak = configFile.FilePath + ".bak";
                if (File.Exists(config_file_path_bak))
                    File.Delete(config_file_path_bak);
                if (File.Exists(configFile.FilePath))
                    System.IO.File.Copy(configFile.FilePath, config_file_path_bak);
            }
            catch (ConfigurationErrorsException exception)
            {
                // The exception's Filename names the broken file, and that file is deleted and
                // then replaced from the .bak copy beside it.
                System.Windows.Forms.MessageBox.Show(String.Format(Properties.Resources.ConfigFileCorrupt, exception.Filename), Properties.Resources.ApplicationCaption, MessageBoxButtons.OK);
                try
                {
                    File.Delete(exception.Filename);
                    string config_file_path_bak = exception.Filename + ".bak";
                    if (File.Exists(config_file_path_bak))
                        File.Copy(config_file_path_bak, exception.Filename);
                    // Reload makes the in-memory settings match the restored file; if no backup
                    // exists, the next load falls back to defaults.
                    Properties.Settings.Default.Reload();
                }
                catch
                {
                    System.Windows.Forms.MessageBox.Show(String.Format(Properties.Resources.ConfigFileFatal, exception.Filename));
                    // Log und beende die Anwendung
                    LogMessageToFile(String.Format(Properties.Resources.ConfigFileFatal, exception.Filename));
                    // Sets the flag before exiting, so close handling can tell this forced
                    // shutdown apart from a normal one.
                    forcedAppClose = true;
                    Application.Exit();
                }
            }
        }

        /// <summary>
        /// Returns the full path of the most recently written matching user.config below the local
        /// application data folder, or an empty string when none is found or the search fails.
        /// </summary>
        public string FindLatestConfigFile()
        {
            string latest = "";
            try
            {
                string fLocation = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + @"\CASSEL_Messtechnik_GmbH";
                // Only subfolders whose path contains the executable's folder prefix are searched,
                // so config files of other programs in the same vendor folder are skipped.
                var files = SearchAccessibleFiles(fLocation, "user.config", "SHARKNET2.exe_Url_");
                DateTime latestTime = new DateTime(0);
                foreach (var file in files)
                {
                    // Picks by last write time, so the settings most recently saved by any earlier
                    // build win.
                    DateTime writeTime = File.GetLastWriteTime(file);
                    if (writeTime > latestTime)
                    {
                        latestTime = writeTime;
                        latest = file;
                    }
                }

            }
            catch (Exception e)
            {
                LogMessageToFile("FindLatestConfigFile() : " + e.Message);
            }
            return latest;
        }

        /// <summary>
        /// Collects, recursively, the files whose names end with searchTerm in root and in every
        /// subdirectory whose full path contains dirFilter.
        /// </summary>
        private IEnumerable<string> SearchAccessibleFiles(string root, string searchTerm, string dirFilter)
        {

            var fileList = new List<string>();

            try
            {
                //files directly under root
                var filesInTopDir = Directory.EnumerateFiles(root)
                    .Where(nme => nme.EndsWith(searchTerm));

                foreach (var file in filesInTopDir)
                {
                    fileList.Add(file);
                }

                // filter directories containing app name
                foreach (string dir in Directory.EnumerateDirectories(root).Where(nme => nme.Contains(dirFilter)))
                {
                    try
                    {
                        // Each subfolder is searched in its own try, so one unreadable folder does
                        // not stop the rest.
                        fileList.AddRange(SearchAccessibleFiles(dir, searchTerm, dirFilter));
                    }
                    catch
                    {
                        //ignore directories with access errors
                    }

                }

            }

            catch (System.Exception excpt)
            {
                // An error on root itself is logged, and whatever was collected before the error
                // is still returned.
                LogMessageToFile("SearchAccessibleFiles() : " + excpt.Message);
            }
            return fileList;
        }

        private bool isSupportedCulture(string txtCulture)
        {
            // Checks the stored Language setting against five culture names: en-US, de-DE, fr-FR,
            // ru-RU and it-IT.
            return (Properties.Settings.Default.Language == "en-US"
                || Properties.Settings.Default.Language == "de-DE"
                || Properties.Settings.Default.Language == "fr-FR"
                || Properties.Settings.Default.Language == "ru-RU"
                || Properties.Settings.Default.Language == "it-IT");
        }

        private void Form1_MouseWheel(object sender, MouseEventArgs e)
        {
            // Mouse-wheel activity counts as user activity in the same way as mouse movement.
            lastMouseMoveTime = DateTime.Now;
        }

        private void tabPage1_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Returns true when more than one process has this program's process name, since the count
        /// includes the current process.
        /// </summary>
        private bool IsApplicationAlreadyRunning()
        {
            try
            {
                // Ist dieses Programm schon einmal ausgefuehrt worden?
                string modname = Process.GetCurrentProcess().ProcessName;

                // For example, one other running copy plus this one gives a length of 2, so the
                // result is true.
                if (Process.GetProcessesByName(modname).Length > 1)
                {
                    return true;
                }
                return false;
            }
            catch
            {
                // Ueberspringen
                return false;
            }
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            try
            {
                // Mouse capture is requested for the form and the parameter report viewer.
                Capture = true;
                paraReportViewer.Capture = true;

                timerMonitorScrolling.Enabled = true;
                timerMonitorScrolling.Start();

                // A failure to suppress standby is logged on its own, so it cannot abort the rest
                // of loading.
                try { SuppressStandby(); } catch (Exception ex) { LogMessageToFile("SuppressStandby() : " + ex.Message); }

                try
                {
                    // Times the first report tick for the next minute boundary; at 12:00:45 the
                    // interval is (60 - 45) * 1000 = 15000 ms, and at second 0 it is a full 60000
                    // ms.
                    timerReportTask.Interval = ((60 - System.DateTime.Now.TimeOfDay.Seconds) * 1000); // Nach Minutenwechsel erster Aufruf
                }
                catch
                {
                }

                emailPushServiceControl = new EmailPushService.EmailPushServiceControl(this);
                // Cyclic time sync is forced on at every start, whatever value was stored before.
                Properties.Settings.Default.SyncTimeCyclically = true; 

                // A second copy is allowed only in viewer mode; otherwise the user is warned and
                // the application exits.
                if (IsApplicationAlreadyRunning() && IsSharkNetViewer == false)
                {
                    MessageBox.Show(Properties.Resources.AlreadyRunning,
                        Properties.Resources.ApplicationCaption,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation);
                    forcedAppClose = true;
                    // Application.Exit only posts the shutdown, so execution continues after this
                    // branch and the settings save and start log below still run.
                    Application.Exit();
                }
                else
                {

                    if (cmd_args.Length > 0)
                    {
                        for (int i = 0; i < cmd_args.Length; i++)
                        {
                            // "-id" and "-idstring" take the next argument as their value; an
                            // option given as the last argument is ignored, and a non-numeric id
                            // leaves order_id as TryParse sets it on failure.
                            if ((cmd_args[i].ToLower() == "-id") && ((i + 1) < cmd_args.Length))
                            {
                                Int32.TryParse(cmd_args[i + 1], out order_id);
                            }

                            if ((cmd_args[i].ToLower() == "-idstring") && ((i + 1) < cmd_args.Length))
                            {
                                order_id_string = cmd_args[i + 1];
                            }
                        }
                    }

                    // loadCnt counts failed attempts; the loop tries the load at most three times.
                    int loadCnt = 0;
                    string lastExMsg = "";

                    while (loadCnt < 3)
                    {
                        try
                        {
                            // Reading the device list and starting the units form one attempt, and
                            // any exception in it repeats the whole attempt.
                            SNETDevices.Load(SharkNETDevices.FileMode.TextFile, dataGridView2);
                            EnableDisableControls();

                            if ((treeView1.Nodes.Count > 0) && (treeView1.Nodes[0].FirstNode != null))
                            {
                                // Selects the first child of the first root node, so a unit is
                                // active when the form opens.
                                treeView1.SelectedNode = treeView1.Nodes[0].FirstNode;
                            }


                            // Metal Overview
                            pictureBoxAllMetal.Image = new Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height);
                            // S & S Activity
                            pictureBoxSchedule.Image = new Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height);
                            // Produce S2 Screen
                            pictureBoxS2Screen.Image = new Bitmap(Properties.Resources.S2Keyboard);
                            // Produce Xray Screen
                            pictureBoxXray.Image = new Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height);

                            drawMetalStatistics(pictureBoxAllMetal);
                            drawUnitsSchedule(pictureBoxSchedule);

                            pictureBoxSchedule.Refresh();
                            pictureBoxAllMetal.Refresh();

                            // Units are started only after the device list and drawings have
                            // loaded without an exception; break then ends the retry loop.
                            startAllUnits();
                            break;
                        }
                        catch (System.Data.SqlClient.SqlException se)
                        {
                            // This HResult sets the counter straight to 3, ending the retries
                            // immediately instead of waiting.
                            if (se.HResult == -2146232060)
                            {
                                lastExMsg = se.Message + " " + ErrorPos;
                                loadCnt = 3;
                            }
                        }
                        catch (Exception ex)
                        {
                            lastExMsg = ex.Message + " " + ErrorPos;
                            // Other exceptions wait 5 seconds before the next attempt; after the
                            // third failure the loop ends without waiting.
                            if (++loadCnt < 3)
                            {
                                Thread.Sleep(5000);
                            }
                        }
                    }
                    if (loadCnt >= 3)
                    {
                        // With "-quiet" as the first argument the failure is not logged and the
                        // splash is left to the finally block.
                        if (cmd_args.Length == 0 || cmd_args[0] != "-quiet")
                        {
                            splashForm.Hide();
                            LogMessageToFile(Properties.Resources.InitializationFailed + "\n" + lastExMsg);
                        }
                    }
                }
                // Stored as 20 seconds on every start, whatever value was saved before.
                Properties.Settings.Default.ReportUpdateDelay = 20; // Will update reports after 20sec
                Properties.Settings.Default.Save();
                // The database check timer runs only outside viewer mode.
                timerDBCheck.Enabled = !IsSharkNetViewer;
                LogMessageToFile("-> Sharknet2 started.");
                if (!IsSharkNetViewer)
                {
                    startStopSoftwareModeEntry(SOFTWARE_START);
                }
                // The finally block still runs on this return, so the splash is hidden on every
                // path.
                return;
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("Form1_Load(): " + ex.Message + " " + ErrorPos);
            }
            finally
            {
                splashForm.Hide();
            }
        }

        /// <summary>
        /// Opens an image full screen in the system photo viewer through rundll32 and returns true
        /// once the process has started; this does not confirm that the viewer displayed the image.
        /// </summary>
        public bool ShowImageViewer(string ImageName)
        {

            bool returnValue = false;

            try
            {
                string cmd;
                string arguments;

                // Windows versions with a major version below 6 use the viewer in the system32 DLL
                // under the windir folder; newer versions use the Photo Viewer DLL under Program
                // Files.
                if (Environment.OSVersion.Version.Major < 6)
                {
                    string rootFolder = Environment.GetEnvironmentVariable("windir");
                    cmd = "rundll32.exe";
                    // The image path is appended unquoted after the entry point name.
                    arguments = rootFolder + "\\system32\\shimgvw.dll,ImageView_Fullscreen " + ImageName;
                }
                else
                {
                    string rootFolder = Environment.GetEnvironmentVariable("ProgramFiles");
                    cmd = "rundll32.exe";
                    arguments = rootFolder + "\\Windows Photo Viewer\\PhotoViewer.dll,ImageView_Fullscreen " + ImageName;
                }

                ProcessStartInfo startInfo = new ProcessStartInfo(cmd, arguments);
                // UseShellExecute is false, so rundll32 is started directly as an executable
                // rather than through the shell.
                startInfo.UseShellExecute = false;
                startInfo.CreateNoWindow = false;

                Process.Start(startInfo);

                returnValue = true;

            }
            catch (System.Exception e)
            {
                // Errors are shown to the user and logged, and the method returns false.
                MessageBox.Show("ShowImageViewer() : " + e.Message);
                LogMessageToFile("ShowImageViewer() : " + e.Message);
            }

            return returnValue;

        }

        /// <summary>
        /// Returns the remaining trial days: 30 when the serial matches the volume or on first
        /// start, 0 when the trial has expired or the stored start is implausible, and otherwise
        /// the days left.
        /// </summary>
        public int LicenseCheck()
        {
            // This local shadows the field of the same name and is the only value returned.
            int trialDays = 30;

            try
            {

                PassHash ph = new PassHash();

                // The volume serial of drive C is stored in the settings and checked together with
                // the saved serial number.
                Properties.Settings.Default.VolumeID = ph.GetVolumeSerial("C");
                if (!ph.CheckSerialNumber(Properties.Settings.Default.VolumeID, Properties.Settings.Default.SerialNumber))
                {
                    // Do Trial Stuff
                    // First Start, Set possible FitID
                    if (Properties.Settings.Default.FitID == 82132411333266174)
                    {
                        Properties.Settings.Default.FitID = DateTime.Now.ToBinary();
                    }
                    else
                    {
                        // FitID holds a DateTime in ToBinary form, and FromBinary turns it back
                        // into the trial start.
                        DateTime BuildDate = DateTime.FromBinary(Properties.Settings.Default.FitID);

                        // A start outside 2000–2099, later than now, or more than 30 days ago ends
                        // the trial with 0 days.
                        if (BuildDate.Year < 2000 || BuildDate.Year > 2099 ||
                            System.DateTime.Now < BuildDate ||
                            System.DateTime.Now > BuildDate.AddDays(30))
                        {
                            trialDays = 0;
                        }
                        else
                        {
                            // Finds the first day offset i for which now + i passes the trial end;
                            // for a start 25.5 days ago the end is now + 4.5 days, so the loop
                            // breaks at i = 5. If no offset from 1 to 29 passes, i ends at 30.
                            int i = 1;
                            for (; i < 30; i++)
                            {
                                if (System.DateTime.Now.AddDays(i) > BuildDate.AddDays(30))
                                    break;
                            }
                            trialDays = i;
                        }
                    }

                }
                // Saving here keeps the refreshed VolumeID and any newly recorded trial start.
                Properties.Settings.Default.Save();
            }
            catch (System.Exception e)
            {
                LogMessageToFile("LicenseCheck() : " + e.Message);
            }
            return trialDays;
        }

        /// <summary>
        /// Returns the unit number stored in the Tag of the selected tree node, or 0 when no node
        /// or no tag is selected or an error occurs.
        /// </summary>
        private int getSelectedUnitNr()
        {
            int unitNr = 0;

            try
            {
                if (treeView1.InvokeRequired)
                {
                    // When called from a worker thread the lookup is run on the UI thread, but the
                    // unit number found there is not passed back, so this path returns 0.
                    treeView1.Invoke((MethodInvoker)delegate () { getSelectedUnitNr(); });
                }
                else
                {
                    if (treeView1.SelectedNode != null)
                        if (treeView1.SelectedNode.Tag != null)
                            unitNr = Convert.ToInt32(treeView1.SelectedNode.Tag);
                }

            }
            catch (System.Exception e)
            {
                LogMessageToFile("getSelectedUnitNr() : " + e.Message);
            }

            return unitNr;
        }

        /// <summary>
        /// Returns the index in SNETDevices of the first unit with this number, or -1 when no unit
        /// has it.
        /// </summary>
        private int getUnitTableRow(int unitNr)
        {
            int unitRow = -1;

            try
            {
                if (SNETDevices.Count > 0)
                {
                    for (int i = 0; i < SNETDevices.Count; i++)
                    {
                        if (SNETDevices[i].UnitNr == unitNr)
                        {
                            unitRow = i;
                            break;
                        }
                    }
                }
            }
            catch (System.Exception e)
            {
                LogMessageToFile("getUnitTableRow() : " + e.Message);
            }

            return unitRow;
        }

        /// <summary>
        /// Returns the unit type for a unit number, or -1 when the unit is not in the list or the
        /// lookup fails.
        /// </summary>
        private int getUnitType(int unitNr)
        {
            int type = -1;

            try
            {
                int row = getUnitTableRow(unitNr);
                if (row >= 0)
                {
                    type = SNETDevices[row].UnitType;
                }
            }
            catch (System.Exception e)
            {
                LogMessageToFile("getUnitType() : " + e.Message);
            }

            return type;
        }

        /// <summary>
        /// Builds a UnitConfiguration from the unit's row and the global settings, hands it to the
        /// coordinator, and returns the coordinator's start result; it returns false when the unit
        /// is unknown or an exception occurs.
        /// </summary>
        private bool startSingleUnit(int unitNr)
        {
            try
            {
                int row = getUnitTableRow(unitNr);
                if (row >= 0)
                {
                    UnitConfiguration unitCfg = new UnitConfiguration();

                    unitCfg.sharkNetNr = unitNr;
                    // The row index is also the coordinator's thread number, so the device list
                    // order must match the coordinator's unit slots.
                    unitCfg.ThreadNr = row;
                    unitCfg.baudRate = SNETDevices[row].BaudRate;
                    unitCfg.comPort = SNETDevices[row].ComPort;
                    unitCfg.unitType = SNETDevices[row].UnitType;
                    // Polling time grows by one second per configured unit and is capped at 5
                    // seconds: 3 units give 3000 ms, 8 units give 5000 ms.
                    unitCfg.polling_time = 1000 * SNETDevices.Count;
                    if (unitCfg.polling_time > 5000) unitCfg.polling_time = 5000;

                    unitCfg.sync_dataset = combiDataSet;
                    unitCfg.databaseName = SNETDevices[row].DatabaseName;

                    unitCfg.scale_factor = Properties.Settings.Default.ScaleWeightCW;
                    // A limit of 0 is passed when automatic batching by count or by time is
                    // switched off.
                    unitCfg.max_batch_size = Properties.Settings.Default.AutoBatchByCountCW ? Properties.Settings.Default.MaxBatchSizeCW : 0;
                    unitCfg.max_batch_time = Properties.Settings.Default.AutoBatchByTimeCW ? Properties.Settings.Default.MaxBatchTimeCW : 0;

                    unitCfg.board_id = Properties.Settings.Default.BoardID;
                    unitCfg.board_id_datetime_next_roll = Properties.Settings.Default.BoardIDNextDateTime;
                    unitCfg.board_id_datetime_last_roll = Properties.Settings.Default.BoardIDLastDateTime;

                    unitCfg.analysisDataHours = SNETDevices[row].AnalysisDataSend;

                    unitCfg.orderID = order_id;

                    // A fresh start always begins with no reconnects recorded.
                    unitCfg.ReconnectCount = 0;
                    unitCfg.ReconnectDateTime = DateTime.MinValue;

                    // ConfigureUnit must come before StartUnit, because the unit is started by the
                    // thread number set in this configuration.
                    _coordinator.ConfigureUnit(unitCfg);


                    return _coordinator.StartUnit(unitCfg.ThreadNr);
                }
                else
                    return false;
            }
            catch (System.Exception e)
            {
                LogMessageToFile("startSingleUnit(): " + e.Message);
                return false;
            }
        }

        private void configureStartToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                int unitNr = getSelectedUnitNr();
                // Unit numbers of 0 or less, including the 0 returned when nothing is selected,
                // start nothing.
                if (unitNr > 0)
                {
                    if (!startSingleUnit(unitNr)) MessageBox.Show("Unit could not be started!");
                }
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("configureStartToolStripMenuItem_Click():  " + ex.Message);
            }
        }

        private void stopToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                int unitNr = getSelectedUnitNr();
                if (unitNr > 0)
                {
                    // The coordinator stops units by row index, so the selected unit number is
                    // first mapped to its row.
                    int row = getUnitTableRow(unitNr);
                    _coordinator.StopUnit(row);
                }
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("stopToolStripMenuItem_Click():  " + ex.Message);
            }
        }

        private void reportViewer1_Load_1(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Returns 0 on success, -2 when the unit number already exists, -3 when the COM port
        /// clashes with an existing unit, and -1 on an exception.
        /// </summary>
        public int AddNewUnit(int unitNr, int unitType, long uid, string name, string description, int comPort, int baudRate, int unitActive, string dbName, string imgDirectory, int analysisDataSend)
        {
            try
            {
                for (int i = 0; i < SNETDevices.Count; i++)
                {
                    if (SNETDevices[i].UnitNr == unitNr)
                        return -2;
                    // A port clash counts only when the existing unit on that port is not of the
                    // RS485 type and the new unit type is below the X-ray database type; all other
                    // units may share the port.
                    if (SNETDevices[i].ComPort == comPort && SNETDevices[i].UnitType != UnitConfiguration.UNIT_TYPE_SHARK1_RS485 && unitType < UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                        return -3;
                }

                // Every unit is stopped before the list changes, because the coordinator's thread
                // numbers are row indexes that the change can shift.
                stopAllUnits();

                if (!IsSharkNetViewer)
                {
                    // In viewer mode the device file is not changed, but the list is still
                    // reloaded and the units restarted.
                    SNETDevices.Add(unitNr, unitType, uid, name, description, comPort, baudRate, unitActive, dbName, analysisDataSend, imgDirectory);
                    SNETDevices.Save(SharkNETDevices.FileMode.TextFile, null);
                }

                SNETDevices.Load(SharkNETDevices.FileMode.TextFile, dataGridView2);

                startAllUnits();

                return 0;

            }
            catch (System.Exception ex)
            {
                LogMessageToFile("AddNewUnit() : " + ex.Message);
                return -1;
            }
        }

        /// <summary>
        /// Overwrites every stored field of the unit with this number, saves the list, and restarts
        /// all units; it returns 0 even when the unit is not found, and -1 only on an exception.
        /// </summary>
        public int UpdateUnit(int unitNr, int unitType, long uid, string name, string description, int comPort, int baudRate, int unitActive, string dbName, string imgDirectory, int analysisDataSend)
        {
            int foundIndex = -1;
            try
            {

                // The loop does not break, so if a number occurs twice the last matching row is
                // the one updated.
                for (int i = 0; i < SNETDevices.Count; i++)
                {
                    if (SNETDevices[i].UnitNr == unitNr)
                    {
                        foundIndex = i;
                    }
                }

                if (foundIndex >= 0)
                {
                    stopAllUnits();
                    // The row edits and the save run under a lock on the form, so other code that
                    // locks the form does not see a half-updated unit.
                    lock (this)
                    {
                        SNETDevices[foundIndex].ComPort = comPort;
                        SNETDevices[foundIndex].BaudRate = baudRate;
                        SNETDevices[foundIndex].Description = description;
                        SNETDevices[foundIndex].UnitName = name;
                        SNETDevices[foundIndex].UID = uid;
                        SNETDevices[foundIndex].UnitType = unitType;
                        SNETDevices[foundIndex].UnitNr = unitNr;
                        SNETDevices[foundIndex].UnitActive = unitActive;
                        SNETDevices[foundIndex].DatabaseName = dbName;
                        SNETDevices[foundIndex].ImageDirectory = imgDirectory;
                        SNETDevices[foundIndex].AnalysisDataSend = analysisDataSend;
                        // Unless the setting allows analysis data for all units, turning it on for
                        // this unit switches it off for every other unit.
                        if (analysisDataSend != 0 && !Properties.Settings.Default.AnalysisDataSendAllUnits)
                        {
                            for (int i = 0; i < SNETDevices.Count; i++)
                            {
                                if (i != foundIndex)
                                    SNETDevices[i].AnalysisDataSend = 0;
                            }
                        }
                        SNETDevices.Save(SharkNETDevices.FileMode.TextFile, dataGridView2);
                    }
                    startAllUnits();
                }
                else
                {
                    // An unknown unit number only refreshes the grid from the device file; nothing
                    // is stopped or saved.
                    SNETDevices.Load(SharkNETDevices.FileMode.TextFile, dataGridView2);
                }


                return 0;
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("UpdateUnit() : " + ex.Message);
                return -1;
            }
        }

        public void ReportSavePDF(ReportViewer viewer, string savePath)
        {
            // Renders on an A4 page of 8.27 x 11.69 inches with a zero right margin and without
            // embedded fonts.
            string deviceInfo =
                             "<DeviceInfo>" +
                             "  <OutputFormat>PDF</OutputFormat>" +
                             "  <PageWidth>8.27in</PageWidth>" +
                             "  <PageHeight>11.69in</PageHeight>" +
                             "  <MarginTop>0.25in</MarginTop>" +
                             "  <MarginLeft>0.4in</MarginLeft>" +
                             "  <MarginRight>0in</MarginRight>" +
                             "  <MarginBottom>0.25in</MarginBottom>" +
                             "  <EmbedFonts>None</EmbedFonts>" +
                             "</DeviceInfo>";

            try
            {
                byte[] bytes = viewer.LocalReport.Render(
                 "PDF", deviceInfo);

                // FileMode.Create overwrites any existing file at savePath; render or write errors
                // are logged and not passed on to the caller.
                using (var fs = new System.IO.FileStream(savePath, System.IO.FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                }
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("ReportSavePDF() : " + ex.Message);
            }
        }

        public void ReportSaveWORD(ReportViewer viewer, string savePath)
        {
            try
            {

                // Renders in the Word Open XML format with no device settings, so the report's own
                // page setup applies.
                byte[] bytes = viewer.LocalReport.Render(
                "WORDOPENXML", "");

                using (var fs = new System.IO.FileStream(savePath, System.IO.FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                }
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("ReportSaveWORD() : " + ex.Message);
            }
        }
    }
}
