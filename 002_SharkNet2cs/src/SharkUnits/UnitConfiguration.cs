/*
 * Holds the settings, runtime state and command flags of one connected unit, with constructor
 * defaults and a partial copy from another instance. LogMessage sorts each message by its first
 * character: messages starting with "*" go to a bounded error list, all others to a bounded
 * communication list, and each is also written to text files under the directory named by
 * SHARKNET2_LIGHT_DIRECTORY. ComLogText and ErrorLogText return snapshot copies taken under the
 * same per-list locks that LogMessage uses, so readers can iterate while other threads insert.
 * Almost all fields are public and shared between threads; only the two logs, the screen bitmap,
 * the database and label printing have lock objects of their own.
 */
using System;
using System.IO;
using System.Text;
using System.Data;
using System.Drawing;
using System.Threading;
using System.Collections.Specialized;
using System.Collections.Generic;
using SharkNet2cs;
using SharkNet2cs.EmailPushService;
using Shark2Interface;
using System.Collections.Concurrent;

namespace SharkUnits
{
	public class UnitConfiguration
	{
		/// <summary>
		/// Defaults describe a Shark2 unit over Ethernet at 230400 baud on port 1, with counters at
		/// -1. The constructor leaves comLog and errorLog null, so CopyConfiguration or the
		/// ComLogText/ErrorLogText setters must run before LogMessage or the log getters are used.
		/// </summary>
		public UnitConfiguration()
		{
			ThreadNr = 1;
			sharkNetNr = 1;
			unitType = UNIT_TYPE_SHARK2_ETHERNET;
			baudRate = 230400;
			comPort = 1;
			// Constructor bodies run after field initializers, so this 2 replaces the -1 that the
			// declaration of status gives it.
			status = last_status = 2;
			uid = 0;
			sw_version = 0;
			total_counter = metal_counter = -1;
			threadResult = 0;
			comLogChanged = false;
			errorLogChanged = false;
			newDBEntry = false;

			// The screen bitmap matches the protocol's screen size and starts all white; the
			// Graphics is disposed at once because it is needed only for the clear.
			screenBMP = new Bitmap(Shark2Protocol.SCREEN_WIDTH, Shark2Protocol.SCREEN_HEIGHT);
			Graphics g = Graphics.FromImage(screenBMP);
			g.Clear(Color.White);
			g.Dispose();
			bmpLock = new object();
			
			send_screen = keyPressed = 0;
			// -1 marks the parameter menu index, value and global number as unset.
			par_menu_idx = par_menu_value = par_menu_global_nr = -1;
			par_menu_transfer = false;
			teach_status = 0;
			start_teach = stop_teach = 0;
			new_product_name = 0;
			current_product_name = "";
			send_global_config = false;

			sql_errors = parse_errors = 0;

			freeze_mode = 0;
			freeze_status = 0;

			ldrImage = null;
			ldrPos = ldrCRC = -1;
			// The config buffer is allocated up front, while position and CRC start at -1 until a
			// config transfer sets them.
			configData = new int[33792];
			configPos = -1;
			configCRC = -1;
			readConfig = saveConfig = false;

			force_reset = false;
			sync_time = false;
			reset_metal_counter = false;
			reset_product_counter = false;
			new_user_level = user_level = 0;
			new_password = 0;
			pw_par_idx = 0;
			pw_par_hash = -1;

			databaseName = "";
			scale_factor = 0.1;

			max_batch_size = 0;
			max_batch_time = 0;
			productList = new List<ProductEntry>();
            MetalSignalList = new List<BasisEmailPushServiceControl.MetalSignal>();
			board_id = 1;
			board_end_detected = 0;
			send_authentication_reply = false;

			wfHandler = new WeightFileHandler();
			// If the environment variable is unset it reads as null, and string concatenation
			// treats null as empty, so the path becomes "\WeightData".
			weightFilePath = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\WeightData";
			reportFilePath = SharkNet2cs.Properties.Settings.Default.ProductAutoSavePath;
			last_productNr = 0;
			productNr = 0;
			last_productName = "NEUTRAL";
			productName = "NEUTRAL";
			batchnumber = 0;
			last_batchnumber = 0;
			analysisDataHours = 0;
			orderID = 0;
		}

		/// <summary>
		/// Copies connection settings, reconnect state, database and batch settings, board id data
		/// and the order fields from uc; counters, screen, product list and the other runtime flags
		/// keep this instance's values. rs485Handler, sync_dataset, dbLock and LabelPrintLock are
		/// copied as references, so both instances then share one handler, dataset and set of lock
		/// objects.
		/// </summary>
		public void CopyConfiguration(UnitConfiguration uc)
		{
			ThreadNr = uc.ThreadNr;
			sharkNetNr = uc.sharkNetNr;
			unitType = uc.unitType;
			comPort = uc.comPort;
			baudRate = uc.baudRate;

			ReconnectCount = uc.ReconnectCount;
			ReconnectDateTime = uc.ReconnectDateTime;

			rs485Handler = uc.rs485Handler;

			comLog = null;
			// The logs are not taken over from uc; the copy starts with new empty lists.
			comLog = new StringCollection();
			errorLog = new StringCollection();

			// The timeout comes from application settings, not from uc.
			time_out_secs = SharkNet2cs.Properties.Settings.Default.UnitTimeout;
			polling_time = uc.polling_time;

			sync_dataset = uc.sync_dataset;

			dbLock = uc.dbLock;
			LabelPrintLock = uc.LabelPrintLock;

			databaseName = uc.databaseName;
			scale_factor = uc.scale_factor;
			max_batch_size = uc.max_batch_size;
			max_batch_time = uc.max_batch_time;
			board_id = uc.board_id;
			board_end_detected = uc.board_end_detected;
			board_id_datetime_last_roll = uc.board_id_datetime_last_roll;
			board_id_datetime_next_roll = uc.board_id_datetime_next_roll;

			send_authentication_reply = uc.send_authentication_reply;

			analysisDataHours = uc.analysisDataHours;
			orderID = uc.orderID;
		}

		/// <summary>
		/// Codes for unitType: 1 to 3 are Shark units, 10 to 13 weighing units and 20 to 23 X-ray
		/// database units.
		/// </summary>
		public const int UNIT_TYPE_SHARK1_ETHERNET = 1;
		public const int UNIT_TYPE_SHARK2_ETHERNET = 2;
		public const int UNIT_TYPE_SHARK1_RS485 = 3;
		public const int UNIT_TYPE_WS5500_ETHERNET = 10;
		public const int UNIT_TYPE_WSTKC60_ETHERNET = 11;
		public const int UNIT_TYPE_WS5500_KG_ETHERNET = 12;
		public const int UNIT_TYPE_WS5900_ETHERNET = 13;
		public const int UNIT_TYPE_XRAY_G160_DATABASE = 20;
		public const int UNIT_TYPE_XRAY_G20_G40_DATABASE = 21;
		public const int UNIT_TYPE_XRAY_XIA_DATABASE = 22;
		public const int UNIT_TYPE_XRAY_XPB_DATABASE = 23;

		/// <summary>The X-ray unit types by name, valued as the constants above.</summary>
		public enum _unitType
		{
			XrayUnitCheyneyCIS = UNIT_TYPE_XRAY_G160_DATABASE,
			XrayUnitCheyneyOnPrem = UNIT_TYPE_XRAY_G20_G40_DATABASE,
			XrayUnitXIACIS = UNIT_TYPE_XRAY_XIA_DATABASE,
			XrayUnitXIAOnPrem = UNIT_TYPE_XRAY_XPB_DATABASE
		}

		public int		sharkNetNr;
		public int		ThreadNr;
		public int		comPort;
		public int		baudRate;
		public int		unitType;
		public RS485Handler rs485Handler;

		public long		uid;

		public int		sw_version;

		public int		status = -1;
		public int		last_status;
		public int		metal_counter;
		/// <summary>
		/// These keep their -1 initializer because the constructor does not assign them.
		/// </summary>
		public int		exist_metal_counter = -1;
		public int		total_counter;
		public int		metal_amplitude = -1;
		public int		metal_phase = -1;

		public int		threadResult;
		public string	threadExMessage = "OK";

		/// <summary>
		/// Newest entry first, at most 1024 entries, each stored with a trailing newline by
		/// LogMessage.
		/// </summary>
		public StringCollection	comLog;
		public bool				comLogChanged;

		public StringCollection	errorLog;
		public bool				errorLogChanged;

		public int		time_out_secs;
		public int		polling_time;

		public bool		newDBEntry;
		public bool		makeParaTransfer;
		/// <summary>
		/// Not allocated here; whoever sets makeParaTransfer must supply both arrays.
		/// </summary>
		public int[]	paraIndex;
		public int[]	paraValue;

		public Bitmap	screenBMP;
		/// <summary>
		/// Lock object for screenBMP, created per instance and not shared by CopyConfiguration.
		/// </summary>
		public object	bmpLock;

		/// <summary>
		/// Shared across instances when set through CopyConfiguration, so they serialize database
		/// and label printing work against each other.
		/// </summary>
		public object	dbLock;
		public object	LabelPrintLock;

		public int		keyPressed;
		public int		send_screen;
		public int		par_menu_idx;
		public int		par_menu_value;
		public int		par_menu_global_nr;
		public bool		par_menu_transfer;
		public int		teach_status;
		public int		start_teach;
		public int		stop_teach;
		public int		new_product_name;
		public string	current_product_name;

		public bool		send_global_config;
		public CombiParamDataSet sync_dataset;

		public int sql_errors;
		public int parse_errors;

		public int	freeze_mode;
		public int	freeze_status;

		public byte[] ldrImage;
		public int	ldrPos;
		public int	ldrCRC;
		public int[] configData;
		public int configPos;
		public int configCRC;
		public bool readConfig;
		public bool saveConfig;

		public bool force_reset;
		public bool sync_time;
		public bool reset_metal_counter;
		public bool reset_product_counter;
		public int new_user_level;
		public int user_level;
		public int new_password;
		public int pw_par_idx;
		public int pw_par_hash;

		public string	databaseName;
		public double	scale_factor;
		public int max_batch_size;
		public int max_batch_time;
		public List<ProductEntry> productList;
		public int		board_id;
		public int		board_end_detected;
		public DateTime		board_id_datetime_next_roll;
		public DateTime		board_id_datetime_last_roll;

		public bool		send_authentication_reply;
		public int		authentication_valid;
		public string	authentication_name;

		public DataTable dtProductNames;

		public WeightFileHandler wfHandler;
		public string weightFilePath;
		public string reportFilePath;
		public string ReportFilename = string.Empty;
		public int productNr;
		public int last_productNr;
		public string last_productName;
		public string productName;
		public int batchnumber;
		public int last_batchnumber;
		public int analysisDataHours;
		public int orderID;

		public bool StartDownloadMetal = false;
		public bool StartDownloadEvent = false;

		public bool parameter_sheet_ready = false;
		public bool IsParamSheetSave = false;
		public int parameter_sheet_SetId = -1;
		public string parameter_sheet_device_no = "";
		public string parameter_sheet_project_no = "";
		public int parameter_sheet_num_device_no = 0;
		public int parameter_sheet_num_project_no = 0;
		public DateTime parameter_sheet_StartDateTime = DateTime.MinValue;
		public DateTime parameter_sheet_EndDateTime = DateTime.MinValue;

		public int encoder_value_Length=0;
		public int encoder_value_start;
		public int encoder_value_end;

        public bool ThreadError = false;
        public string LastThreadException = string.Empty;
        public DateTime LastThreadExceptDateTime = DateTime.MinValue;
        public ParameterSheetData paramSheetData = new ParameterSheetData();
        public OldParameterSheetData oldParamSheetData = new OldParameterSheetData();
        public DateTime LastConnectedDateTime = DateTime.MinValue;
        public DateTime ReconnectDateTime = DateTime.MinValue;
        public int ReconnectCount = 0;
        public List<BasisEmailPushServiceControl.MetalSignal> MetalSignalList;

        private object _LockCmdText = new Object();
        /// <summary>
        /// Each guards its log in both LogMessage and the matching property, so snapshots and
        /// inserts never overlap.
        /// </summary>
        private object _ErrorLogLock = new Object();
        private object _ComLogLock = new Object();

        /// <summary>
        /// Appends msg as one line to log_unit_&lt;sharkNetNr&gt;.txt in the Logs folder, creating
        /// the folder first if needed. Every exception is swallowed, so a file failure never stops
        /// the in-memory logging in LogMessage.
        /// </summary>
        private void LogMessageToFile(string msg)
        {
            try
            {
                string fileFolder = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\Logs";
                if (!Directory.Exists(fileFolder))
                {
                    Directory.CreateDirectory(fileFolder);
                }
                // The second argument true opens the file for appending; Encoding.Default is the
                // system's ANSI code page.
                using (StreamWriter writer = new StreamWriter(fileFolder + @"\log_unit_" + sharkNetNr.ToString() + ".txt", true, Encoding.Default))
                {
                    writer.WriteLine(msg);
                }
            }
            catch { }
        }

        /// <summary>
        /// Writes only when the LoggingInFile setting is true, to one file per unit and hour: unit
        /// 7 writes to log_cmd_unit_007_ followed by the date and the hour as yyyy-MM-dd-HH. Errors
        /// are swallowed as in LogMessageToFile.
        /// </summary>
        private void LogCommandText(int unitNr, string str)
        {
            if (SharkNet2cs.Properties.Settings.Default.LoggingInFile == true)
            {
                try
                {
                    string fileFolder = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\Logs";
                    if (!Directory.Exists(fileFolder))
                    {
                        Directory.CreateDirectory(fileFolder);
                    }
                    string fileName = @"\log_cmd_unit_" + unitNr.ToString("D3") + "_" + DateTime.Now.ToString("yyyy-MM-dd-HH") + ".txt";
                    using (StreamWriter writer = new StreamWriter(fileFolder + fileName, true, Encoding.Default))
                    {
                        // Widens the culture's long time pattern to milliseconds, so "HH:mm:ss"
                        // becomes "HH:mm:ss.fff", and prefixes the date as yyyy-MM-dd.
                        string targetLongTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.fff");
                        // Write is used for text that already ends in "\n", so no blank line
                        // follows it.
                        if (str.EndsWith("\n"))
                            writer.Write(DateTime.Now.ToString("yyyy-MM-dd " + targetLongTimePattern) + " " + str);
                        else
                            writer.WriteLine(DateTime.Now.ToString("yyyy-MM-dd " + targetLongTimePattern) + " " + str);
                    }
                }
                catch { }
            }
        }

        /// <summary>
        /// lock(this) serializes whole calls, so the unit file, the list and the command file see
        /// messages in the same order. A message starting with "*" goes to errorLog and the unit
        /// file; every other message goes to comLog. Both kinds also reach the hourly command file.
        /// A null msg throws; any exception is logged globally and rethrown.
        /// </summary>
        public void LogMessage(string msg)
        {
            try
            {
                lock (this)
                {
                    if (msg.StartsWith("*"))
                    {
                        LogMessageToFile(msg);

                        lock (_ErrorLogLock)
                        {
                            // Evicts the oldest entry before inserting: with 1024 entries, index
                            // 1023 is removed and the new one goes to index 0, so the count stays
                            // at 1024.
                            if (errorLog.Count >= 1024)
                            {
                                errorLog.RemoveAt(errorLog.Count - 1);
                            }
                            // Only the list copy gets a forced trailing newline; the files receive
                            // msg as passed.
                            string str = msg.EndsWith("\n") ? msg : msg + "\n";
                            errorLog.Insert(0, str);
                            LogCommandText(this.sharkNetNr, msg);
                            errorLogChanged = true;
                        }
                    }
                    else
                    {
                        lock (_ComLogLock)
                        {
                            if (comLog.Count >= 1024)
                            {
                                comLog.RemoveAt(comLog.Count - 1);
                            }
                            string str = msg.EndsWith("\n") ? msg : msg + "\n";
                            comLog.Insert(0, str);
                            LogCommandText(this.sharkNetNr, msg);
                            comLogChanged = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                // A bare throw keeps the original stack trace for the caller.
                throw;
            }
        }

        /// <summary>
        /// The getter copies into a new collection under the lock, so later inserts do not reach
        /// the caller's copy. The setter stores the given collection itself, which then becomes the
        /// live log, and does not set comLogChanged.
        /// </summary>
        public StringCollection ComLogText
        {
            get
            {
                lock (_ComLogLock)
                {
                    StringCollection strlog = new StringCollection();
                    string[] strs = new string[comLog.Count];
                    comLog.CopyTo(strs, 0);
                    strlog.AddRange(strs);
                    return strlog;
                }
            }
            set
            {
                lock (_ComLogLock)
                {
                    comLog = value;
                }
            }
        }

        /// <summary>
        /// Same snapshot and replace rules as ComLogText, using _ErrorLogLock and errorLog; the
        /// setter does not set errorLogChanged.
        /// </summary>
        public StringCollection ErrorLogText
        {
            get
            {
                lock (_ErrorLogLock)
                {
                    StringCollection strlog = new StringCollection();
                    string[] strs = new string[errorLog.Count];
                    errorLog.CopyTo(strs, 0);
                    strlog.AddRange(strs);
                    return strlog;
                }
            }
            set
            {
                lock (_ErrorLogLock)
                {
                    errorLog = value;
                }
            }
        }
    }
}
