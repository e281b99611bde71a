/*
 * Runs the communication worker for one configured unit. ThreadRun loops on the shared sync
 * events. For unit types on the frame path, comDataReceived and comRecvDataProcess cut complete
 * frames out of incoming text into _rcvMsg, and the worker hands each frame to the protocol object
 * for its type, replies or polls through comWriteData, and marks the unit faulted after a long
 * silence. Requests raised in the shared UnitConfiguration, such as key presses, configuration
 * saves or firmware images, become outgoing frames, at most one chained request per wake. A failed
 * read or write sets _rw_error, and the next timeout then reopens the link instead of polling.
 */
using System;
using System.Linq;
using System.Text;
using System.IO.Ports;
using System.Threading;
using System.IO;
using System.Globalization;
using System.Windows.Forms;
using System.Collections.Specialized;
using SharkNet2cs;
using Shark2Interface;
using Properties = SharkNet2cs.Properties;

namespace SharkUnits
{
    public class SharkUnits
    {
        /// <summary>
        /// One protocol object per device family is built in the constructor, all over the same
        /// _unitConfig, and ThreadRun calls the one matching unitType for each frame; _cw_dev
        /// serves both the three UNIT_TYPE_WS5500/WS5900 ethernet types and the final fallback
        /// branch for the remaining frame-path types.
        /// </summary>
        private Shark1Interface.Shark1 _shark1;
        private Shark2Interface.Shark2 _shark2;
        private SharkNet2cs.Checkweigher _cw_dev;
        private XrayInterface.XrayCheyney _xrayCheyney;
        private XrayInterface.XrayXIA _xrayXIA;
        /// <summary>
        /// Holds the settings plus the request flags that ThreadRun polls; the worker clears or
        /// advances each flag right after sending its frame, so a flag raised again between wakes
        /// goes out on a later pass.
        /// </summary>
        private UnitConfiguration _unitConfig;
        /// <summary>
        /// ThreadRun waits on its EventArray; index 0 is treated as the new-frame signal that
        /// comRecvDataProcess sets, and any index other than 0 or a timeout ends the worker loop.
        /// </summary>
        private SyncEvents _syncEvents;

        /// <summary>
        /// Complete frames waiting for the worker, oldest first: comRecvDataProcess appends at the
        /// end, and ThreadRun handles index 0 and removes it only after all work for that frame is
        /// done; the add and the remove both take _bufferLock.
        /// </summary>
        private StringCollection _rcvMsg;
        private object _bufferLock;

        /// <summary>
        /// Earliest time the checkweigher branch may send its next name request while FineCWAdjust
        /// is on; MinValue means the next suitable reply may send one at once.
        /// </summary>
        private DateTime NameRequestDateTime = DateTime.MinValue;
        /// <summary>
        /// Received text that does not yet form a complete frame, so a frame split across two
        /// DataReceived calls is joined on the next call; it is cleared once it passes 4096
        /// characters.
        /// </summary>
        private volatile string _partialCmd;
        /// <summary>
        /// 0 after a good read or write, 1 after a failed receive, 2 after a failed write; on the
        /// next timeout pass any non-zero value sends ThreadRun into the reopen branch instead of
        /// polling.
        /// </summary>
        private volatile int _rw_error;
        private object _LockRawCmdText = new object();
        private SerialPort _comPort = new SerialPort();
        /// <summary>
        /// True from a connected event to the next lost event; ThreadRun and its finally test it so
        /// each transition is reported once.
        /// </summary>
        private bool _bConnectionMade;
        /// <summary>
        /// Result of the RS485 handler's Open, kept only for PortIsOpen; serial types use
        /// _comPort.IsOpen instead.
        /// </summary>
        private bool _PortIsOpen;
        /// <summary>
        /// This class only ever clears it; while it is true, a failed write discards the firmware
        /// image and shows an abort message.
        /// </summary>
        public bool Updating;

        /// <summary>
        /// These four counters are only stored and returned through the Get and Set accessors at
        /// the end; nothing in this class updates them.
        /// </summary>
        private int ConnectedSeconds;
        private int DisconnectedSeconds;
        private int StatusOKSeconds;
        private int StatusErrSeconds;

        /// <summary>
        /// True after each port open; the next request to a checkweigher type is then preceded by
        /// its clear string, and the flag drops back to false.
        /// </summary>
        private bool startup_fine_cw = true;

        /// <summary>
        /// Stores the configuration and events, attaches the DataReceived handler before ThreadRun
        /// opens the port, and builds the protocol objects. Any failure is written to the exception
        /// log under the unit number and rethrown, so the caller does not receive a partly built
        /// object.
        /// </summary>
        public SharkUnits(UnitConfiguration uConfig, SyncEvents events)
        {
            try
            {
                _unitConfig = uConfig;
                _syncEvents = events;

                _comPort.DataReceived += new SerialDataReceivedEventHandler(comDataReceived);
                _rcvMsg = new StringCollection();
                _bufferLock = new object();
                _partialCmd = "";
                _rw_error = 0;

                _shark1 = new Shark1Interface.Shark1(_unitConfig);
                _shark2 = new Shark2Interface.Shark2(_unitConfig);
                _cw_dev = new SharkNet2cs.Checkweigher(_unitConfig);
                _xrayCheyney = new XrayInterface.XrayCheyney(_unitConfig);
                _xrayXIA = new XrayInterface.XrayXIA(_unitConfig);
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                throw;
            }
        }

        /// <summary>
        /// Keeps the thread's current cultures but replaces their short and long date and time
        /// patterns and AM/PM markers with those of the installed UI culture. The cultures are
        /// cloned first because a culture in use can be read-only, and setting a pattern on a
        /// read-only culture throws. ThreadRun calls this right after setting the UI culture from
        /// the Language setting, so that language keeps its texts while dates and times follow the
        /// installed format.
        /// </summary>
        public void switchTimeFormat()
        {
            try
            {
                CultureInfo uic = (CultureInfo)CultureInfo.CurrentUICulture.Clone();
                CultureInfo cc = (CultureInfo)CultureInfo.CurrentCulture.Clone();

                CultureInfo installedCC = CultureInfo.InstalledUICulture;

                uic.DateTimeFormat.ShortTimePattern = installedCC.DateTimeFormat.ShortTimePattern;
                uic.DateTimeFormat.LongTimePattern = installedCC.DateTimeFormat.LongTimePattern;
                uic.DateTimeFormat.ShortDatePattern = installedCC.DateTimeFormat.ShortDatePattern;
                uic.DateTimeFormat.LongDatePattern = installedCC.DateTimeFormat.LongDatePattern;
                uic.DateTimeFormat.AMDesignator = installedCC.DateTimeFormat.AMDesignator;
                uic.DateTimeFormat.PMDesignator = installedCC.DateTimeFormat.PMDesignator;

                cc.DateTimeFormat.ShortTimePattern = installedCC.DateTimeFormat.ShortTimePattern;
                cc.DateTimeFormat.LongTimePattern = installedCC.DateTimeFormat.LongTimePattern;
                cc.DateTimeFormat.ShortDatePattern = installedCC.DateTimeFormat.ShortDatePattern;
                cc.DateTimeFormat.LongDatePattern = installedCC.DateTimeFormat.LongDatePattern;
                cc.DateTimeFormat.AMDesignator = installedCC.DateTimeFormat.AMDesignator;
                cc.DateTimeFormat.PMDesignator = installedCC.DateTimeFormat.PMDesignator;

                Thread.CurrentThread.CurrentCulture = cc;
                Thread.CurrentThread.CurrentUICulture = uic;
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                throw;
            }
        }

        /// <summary>
        /// Worker body for one unit, running until an exit event or an exception. It chooses
        /// timeouts by unit type, opens the serial or RS485 link for frame-path types, then loops:
        /// wait, drain queued frames, send one pending request, check for silence, and poll or
        /// reopen. On a normal exit the final ok_count goes to threadResult, and the finally
        /// reports the stop and releases the port or RS485 handler.
        /// </summary>
        public void ThreadRun()
        {
            // send_timeout is the idle wait between polls and the value wait_timeout returns to
            // after a fast transfer; the three UNIT_TYPE_WS5500/WS5900 ethernet types wait 30 s
            // instead of 2.5 s.
            int send_timeout = 2500;    // [ms]
            if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET)
            {
                send_timeout = 30000;
            }
            // wait_timeout is shortened while a transfer runs: to polling_time during a parameter
            // transfer for the SHARK1 types, to 20 ms while a configuration is saved, and to 50 ms
            // while product names are sent. Each is set back to send_timeout when it ends.
            int wait_timeout = send_timeout;
            // Counts handled frames and sent polls; every 32nd count drives the too-fast check,
            // and the total is reported through threadResult.
            int ok_count = 0;

            // Unit types numbered below UNIT_TYPE_XRAY_G160_DATABASE take the frame path through
            // _comPort or the RS485 handler; types at or above it skip the whole frame block and
            // only reach the database checks and status events further down.
            bool IS_RS232_OR_MODBUSRTU = (_unitConfig.unitType < UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE);
            // StartFirstTime forces one connected or lost event at the first decision point, even
            // when _bConnectionMade already matches. The next flag makes the fallback branch send
            // its E reset on the first frame it handles. The last flag forces the silence check to
            // run on the first pass and holds back the fallback all-settings request until then.
            bool StartFirstTime = true;
            bool ChangeLSFirstTimeTeltek = true;
            bool MBatchEventFirstTimeTeltek = true;

            // The UI culture comes from the Language setting, and switchTimeFormat then overlays
            // the installed date and time patterns, so every log timestamp below follows the
            // system's time format.
            Thread.CurrentThread.CurrentUICulture = new CultureInfo(Properties.Settings.Default.Language);
            switchTimeFormat();

            try
            {
                DateTime LastMsgRcvdDateTime = DateTime.Now;
                bool IsErrorMsg = false;
                DateTime LastWeighedDateTime = DateTime.Now;
                DateTime dtT;
                _rw_error = 0;

                _bConnectionMade = false;

                // For the four checkweigher ethernet types, time_out_secs is overwritten: 3600 s
                // for the WS5500, WS5500_KG and WS5900 types, and the UnitTimeout setting for
                // WSTKC60. _cw_dev.InitFromDB then runs once before the loop.
                if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WSTKC60_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET)
                {
                    _unitConfig.time_out_secs = (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET) ? 3600 : Properties.Settings.Default.UnitTimeout;

                    _cw_dev.InitFromDB();
                }

                AddStartEventEntry(true);

                // If the open fails for a serial type below UNIT_TYPE_SHARK1_RS485, _comPort stays
                // closed, so the first timeout pass finds portisopen false and goes to the reopen
                // branch.
                if (IS_RS232_OR_MODBUSRTU)
                {
                    OpenPort();
                }

                while (true)
                {
                    // ReconnectCount goes back to zero once five minutes have passed since
                    // ReconnectDateTime; both are set outside this method, and this is only their
                    // expiry.
                    if (_unitConfig.ReconnectCount > 0 && _unitConfig.ReconnectDateTime.AddMinutes(5) <= DateTime.Now)
                    {
                        _unitConfig.ReconnectCount = 0;
                    }
                    // Re-read on every wake, so a change to ProductAutoSavePath reaches the unit
                    // without restarting the worker.
                    _unitConfig.reportFilePath = Properties.Settings.Default.ProductAutoSavePath;

                    // Wait for event from receive buffer, meas. interval, termination, etc.
                    int i = WaitHandle.WaitAny(_syncEvents.EventArray, wait_timeout, false);
                    // i is the WaitAny index: 0 for a new frame, WaitHandle.WaitTimeout when
                    // wait_timeout passes with nothing signalled, and any other value an exit
                    // request. When several events are set, WaitAny reports the lowest index, so
                    // queued frames are drained before an exit is seen. On the frame path, frame
                    // and timeout wakes end with continue, and only an exit index falls through to
                    // the break at the bottom.
                    if (IS_RS232_OR_MODBUSRTU)
                    {
                        // NewCommandEvent or timeout
                        if (i == 0 || i == WaitHandle.WaitTimeout)
                        {
                            // Types numbered at or above UNIT_TYPE_SHARK1_RS485 count as open
                            // without checking _comPort; below it, a closed serial port blocks
                            // both draining and polling and leads to the reopen branch.
                            bool portisopen = (_unitConfig.unitType >= UnitConfiguration.UNIT_TYPE_SHARK1_RS485) ? true : _comPort.IsOpen;
                            if (portisopen && i == 0)
                            {
                                // Drains every queued frame in arrival order, including frames
                                // that arrive while earlier ones are being handled, so several
                                // frames may share one signal.
                                while (_rcvMsg.Count > 0)
                                {
                                    if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET)
                                    {
                                        _shark2.ProcessMessage(_rcvMsg[0]);
                                        // send_global_config is cleared before SendGlobalConfig
                                        // runs, so a failed send is only logged there and not
                                        // retried on the next frame.
                                        if (_unitConfig.send_global_config)
                                        {
                                            _unitConfig.send_global_config = false;
                                            SendGlobalConfig();
                                        }
                                        if (_unitConfig.makeParaTransfer)
                                        {
                                        }
                                    }
                                    else if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK1_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK1_RS485)
                                    {
                                        _shark1.ProcessMessage(_rcvMsg[0]);
                                        // While makeParaTransfer is set, each frame from these
                                        // types shortens the wait to polling_time, so the next
                                        // poll comes sooner; once it is clear, the normal
                                        // send_timeout returns.
                                        wait_timeout = (_unitConfig.makeParaTransfer) ? _unitConfig.polling_time : send_timeout;
                                    }
                                    else if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET)
                                    {
                                        // The return code picks the reply. Codes 1, 2 and 3 all
                                        // send the same three-character frame wrapped in STX and
                                        // ETX. Code 1 may follow it with a reset or name request,
                                        // and code 3 with a data request. Any other code sends the
                                        // data request, preceded by the clear string if the port
                                        // was just opened.
                                        int result = _cw_dev.ProcessMessage(_rcvMsg[0]);

                                        if (result == 1)    // ACK
                                        {
                                            string msg = (char)CWOperations.STX + ((char)0x06).ToString() + ((char)CWOperations.ETX);
                                            comWriteData(msg);
                                            // The 100 ms pause keeps the reply frame apart from
                                            // the reset or name request that may follow it.
                                            Thread.Sleep(100);

                                            // On a product change, the name-request time, the last
                                            // A message and the last grade are reset, and the
                                            // reset string goes out instead of a name request.
                                            if (_cw_dev.hasProductChanged())
                                            {
                                                NameRequestDateTime = DateTime.MinValue;
                                                _cw_dev.LastAMsg = string.Empty;
                                                _cw_dev.LastAGrade = -2;
                                                string resetmsg = _cw_dev.GetResetString();
                                                comWriteData(resetmsg);
                                            }
                                            else
                                            {
                                                // With FineCWAdjust on, a name request goes out at
                                                // most once a minute, because each send moves the
                                                // time one minute ahead. With it off, the second
                                                // test is always true and the time is put straight
                                                // back to MinValue, so every reply of this kind
                                                // carries a name request.
                                                if (NameRequestDateTime < DateTime.Now || !Properties.Settings.Default.FineCWAdjust)
                                                {
                                                    NameRequestDateTime = DateTime.Now.AddMinutes(1);
                                                    var nameRequest = _cw_dev.GetNameRequestString();
                                                    comWriteData(nameRequest);
                                                }
                                                if (!Properties.Settings.Default.FineCWAdjust)
                                                {
                                                    NameRequestDateTime = DateTime.MinValue;
                                                }
                                            }
                                        }
                                        else if (result == 2)   // NAK
                                        {
                                            string msg = (char)CWOperations.STX + ((char)0x06).ToString() + ((char)CWOperations.ETX);
                                            comWriteData(msg);
                                        }
                                        else if (result == 3)   // EOT
                                        {
                                            string msg = (char)CWOperations.STX + ((char)0x06).ToString() + ((char)CWOperations.ETX);
                                            comWriteData(msg);
                                            string request = _cw_dev.GetRequestString();
                                            comWriteData(request);
                                        }
                                        else // STX
                                        {
                                            if (startup_fine_cw)
                                            {
                                                startup_fine_cw = false;
                                                string msgclear = _cw_dev.GetClearString();
                                                comWriteData(msgclear);
                                            }
                                            string msg = _cw_dev.GetRequestString();
                                            comWriteData(msg);
                                        }

                                        // Check whether batch is finished (result = 2 - end transmission)
                                        var batch_by_time = ((_unitConfig.max_batch_time > 0) && (_cw_dev.GetBatchTime() >= _unitConfig.max_batch_time) && (result == 2) && (_cw_dev.GetCountTotal() > 0));
                                        // Both batch tests here need result 2, so a batch only
                                        // closes on that reply; the time test also needs at least
                                        // one counted item. Example: with max_batch_size 500, a
                                        // count of 500 with result 2 closes the batch, while the
                                        // same count with result 1 waits for a later reply. A zero
                                        // limit turns that test off.
                                        var batch_by_size = ((_unitConfig.max_batch_size > 0) && (_cw_dev.GetCountTotal() >= _unitConfig.max_batch_size) && (result == 2));

                                        // The manual reset flag joins the two batch tests. The
                                        // pause separates the reset from the reply just written,
                                        // and the batch timer restarts with the new batch.
                                        if ((_unitConfig.reset_product_counter) || batch_by_size || batch_by_time)
                                        {
                                            Thread.Sleep(100);
                                            string resetmsg = _cw_dev.GetResetString();
                                            comWriteData(resetmsg);
                                            _unitConfig.reset_product_counter = false;
                                            _cw_dev.ResetBatchTime();
                                        }
                                        _unitConfig.status = Shark2Protocol.STATUS_OK;
                                    }
                                    else
                                    {
                                        // All remaining frame-path types land here, including
                                        // WSTKC60, whose frames are whole lines. They also use
                                        // _cw_dev, but the code ignores the return value and no
                                        // reply code is sent.
                                        _cw_dev.ProcessMessage(_rcvMsg[0]);

                                        // Check whether feedback request to be sent (batch num, etc.)
                                        string feedbackstr = _cw_dev.GetBatchNumberRequestString();
                                        if (feedbackstr != "")
                                        {
                                            // A non-empty feedback string is written straight
                                            // after the frame is processed, before the batch tests
                                            // run.
                                            comWriteData(feedbackstr);
                                        }

                                        // Check whether batch is finished
                                        var batch_by_time = ((_unitConfig.max_batch_time > 0) && (_cw_dev.GetBatchTime() >= _unitConfig.max_batch_time) && (_cw_dev.GetCountTotal() > 0));
                                        // Unlike the checkweigher branch, these tests do not
                                        // depend on a reply code. The one-shot first-time flag
                                        // also forces the E reset, ended by CR LF, on the first
                                        // frame handled.
                                        var batch_by_size = ((_unitConfig.max_batch_size > 0) && (_cw_dev.GetCountTotal() >= _unitConfig.max_batch_size));

                                        if ((_unitConfig.reset_product_counter) || batch_by_size || batch_by_time || ChangeLSFirstTimeTeltek)
                                        {
                                            string resetmsg = "E" + (char)13 + (char)10;
                                            comWriteData(resetmsg);
                                            _unitConfig.reset_product_counter = false;
                                            _cw_dev.ResetBatchTime();
                                            ChangeLSFirstTimeTeltek = false;
                                        }
                                        else
                                        {
                                            // Check whether batch index should be set
                                            string RequestString = _cw_dev.SetBatchIndexTeltek();
                                            // When no reset is due, a pending batch index request
                                            // is sent; the all-settings request is added only
                                            // after the first silence check has cleared its
                                            // first-time flag.
                                            if (RequestString != "")
                                            {
                                                comWriteData(RequestString);
                                            }
                                            if (!MBatchEventFirstTimeTeltek)
                                            {
                                                // Request all settings
                                                string RequestString2 = _cw_dev.GetAllSettingsTeltek();
                                                if (RequestString2 != "")
                                                {
                                                    comWriteData(RequestString2);
                                                }
                                            }
                                        }

                                        _unitConfig.status = Shark2Protocol.STATUS_OK;
                                    }

                                    // Connection to unit established.
                                    if (!_bConnectionMade || StartFirstTime)
                                    {
                                        // Reports connected on the first frame after a loss or on
                                        // the very first frame, and copies status into
                                        // last_status, so the change test below does not also fire
                                        // for this frame.
                                        AddConnectionEventEntry(true);
                                        _bConnectionMade = true;
                                        StartFirstTime = false;

                                        _unitConfig.last_status = _unitConfig.status;

                                        // Replacing ss with ss.ff adds hundredths of a second, so
                                        // a pattern HH:mm:ss prints like 14:03:07.42; the same
                                        // pattern change is used for every timestamp in this
                                        // class.
                                        string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                                        _unitConfig.LogMessage(string.Format("* {0}: Unit connected.", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern)));
                                    }

                                    // Fire an event on Connection OK OR NOT 
                                    if ((_unitConfig.status == Shark2Protocol.STATUS_OK && _unitConfig.last_status == Shark2Protocol.STATUS_FAULT) || (_unitConfig.status == Shark2Protocol.STATUS_FAULT && _unitConfig.last_status == Shark2Protocol.STATUS_OK))
                                    {
                                        // Only a switch between STATUS_OK and STATUS_FAULT is
                                        // reported; any other status value neither fires an event
                                        // nor updates last_status.
                                        AddChangedStatusEventEntry(_unitConfig.status);
                                        _unitConfig.last_status = _unitConfig.status;
                                    }

                                    lock (_bufferLock)
                                    {
                                        _rcvMsg.RemoveAt(0);
                                    }

                                    // LastMsgRcvdDateTime is the clock the silence check reads,
                                    // and clearing IsErrorMsg lets the next loss be logged again.
                                    LastMsgRcvdDateTime = DateTime.Now; // please leave here.. - not anywhere else !
                                    IsErrorMsg = false;
                                    if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WSTKC60_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET)
                                    {
                                        // (ok_count & 31) == 31 holds at 31, 63, 95 and so on,
                                        // once every 32 counts. If the previous checkpoint was at
                                        // most 2 s earlier, 32 frames or polls came within two
                                        // seconds and a warning is logged. The first checkpoint
                                        // compares against the time the method started.
                                        if ((ok_count & 31) == 31)
                                        {
                                            dtT = LastWeighedDateTime;
                                            LastWeighedDateTime = DateTime.Now;
                                            if (dtT.AddSeconds(2) >= LastWeighedDateTime)
                                            {
                                                string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                                                _unitConfig.LogMessage(string.Format("* {0}: Messages too fast", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern)));
                                            }
                                        }
                                    }
                                    ok_count++;
                                }

                                // After the queue is drained, a parameter sheet save goes out if
                                // flagged, then at most one of the chained requests below in this
                                // fixed priority. Each branch clears or advances its own flag, so
                                // lower requests wait for later wakes.
                                if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET)  // SHARK-200
                                {
                                    if (_unitConfig.IsParamSheetSave == true)
                                    {
                                        _unitConfig.IsParamSheetSave = false;
                                        // Device and project numbers go out as 8 hex digits each;
                                        // for example, 5 and 12 give #0703000000050000000C!
                                        // followed by a newline.
                                        string Message =
                                            "#0703" +
                                            _unitConfig.parameter_sheet_num_device_no.ToString("X8") +
                                            _unitConfig.parameter_sheet_num_project_no.ToString("X8") + "!\n";
                                        comWriteData(Message);
                                    }
                                    if (_unitConfig.keyPressed != 0)
                                    {
                                        // Values below 0x10000 are sent as normal keys in 4 hex
                                        // digits. Larger values are sent as repeating keys using
                                        // only the low 7 bits; for example, 0x10041 becomes key
                                        // 0x41 and the frame #00150041!.
                                        if (_unitConfig.keyPressed < 0x00010000)
                                        {
                                            // normal key
                                            string Message =
                                                "#000C" +
                                                _unitConfig.keyPressed.ToString("X4") + "!\n";
                                            comWriteData(Message);
                                        }
                                        else
                                        {
                                            // repetitive key
                                            int key = _unitConfig.keyPressed & 0x7F;
                                            string Message =
                                                "#0015" +
                                                key.ToString("X4") + "!\n";
                                            comWriteData(Message);
                                        }
                                        _unitConfig.keyPressed = 0;
                                    }
                                    else if (_unitConfig.send_screen != 0)
                                    {
                                        // The empty #000000 frame goes before the screen number;
                                        // the same frame also opens each silence poll for this
                                        // type.
                                        comWriteData("#000000!\n");

                                        string Message = "#000B" + _unitConfig.send_screen.ToString("X4") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.send_screen = 0;
                                    }
                                    else if (_unitConfig.par_menu_transfer)
                                    {
                                        // The menu write packs the unit number in 2 hex digits,
                                        // the menu index in 4, a fixed 0000 and the value in 8;
                                        // afterwards index and value are both set back to -1.
                                        string Message =
                                            "#0001" +
                                            _unitConfig.sharkNetNr.ToString("X2") +
                                            _unitConfig.par_menu_idx.ToString("X4") +
                                            "0000" +
                                            _unitConfig.par_menu_value.ToString("X8") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.par_menu_transfer = false;
                                        _unitConfig.par_menu_idx = (_unitConfig.par_menu_value = -1);
                                    }
                                    else if (_unitConfig.start_teach == 1)
                                    {
                                        // Teach start moves start_teach from 1 to 2, and the stop
                                        // request is only sent when stop_teach is 2, after which
                                        // it returns to 0.
                                        string Message =
                                            "#000D" +
                                            _unitConfig.sharkNetNr.ToString("X2") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.start_teach = 2;
                                    }
                                    else if (_unitConfig.stop_teach == 2)
                                    {
                                        string Message =
                                            "#0012" +
                                            _unitConfig.sharkNetNr.ToString("X2") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.stop_teach = 0;
                                    }
                                    else if (_unitConfig.new_product_name == 2)
                                    {
                                        // create hex string from new product name
                                        string product_name = "";
                                        // Each character is cast to byte, keeping only its low 8
                                        // bits, and written as two hex digits, so AB becomes 4142;
                                        // any character above 255 loses its high byte.
                                        for (int k = 0; k < _unitConfig.current_product_name.Length; k++)
                                        {
                                            product_name += ((byte)_unitConfig.current_product_name[k]).ToString("X2");
                                        }
                                        string Message =
                                            "#000E" +
                                            _unitConfig.sharkNetNr.ToString("X2") + product_name + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.new_product_name = 0;
                                        _unitConfig.current_product_name = "";
                                    }
                                    else if (_unitConfig.freeze_status == 1)
                                    {
                                        // The freeze mode goes out as 2 hex digits; freeze_status
                                        // then moves from 1 to 3 and freeze_mode is cleared.
                                        string Message =
                                            "#0011" +
                                            _unitConfig.freeze_mode.ToString("X2") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.freeze_mode = 0;
                                        _unitConfig.freeze_status = 3;
                                    }
                                    else if ((_unitConfig.ldrImage != null) && (_unitConfig.ldrPos < _unitConfig.ldrImage.Length))
                                    {
                                        // firmware update section, length 128 bytes
                                        SendFirmwareUpdate();
                                    }
                                    else if (_unitConfig.force_reset)
                                    {
                                        string Message =
                                            "#0108" +
                                            _unitConfig.sharkNetNr.ToString("X2") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.force_reset = false;
                                    }
                                    else if (_unitConfig.sync_time)
                                    {
                                        // Sends the seconds since Shark2Protocol.TimeBase as 8 hex
                                        // digits, rounded by Convert.ToInt32; for example, 3600 s
                                        // after the base gives 00000E10. If the clock is not past
                                        // the base, nothing is sent, but the flag is still
                                        // cleared.
                                        DateTime dt0 = Shark2Protocol.TimeBase;
                                        if (DateTime.Now > dt0)
                                        {
                                            int dt_sec = Convert.ToInt32((DateTime.Now - dt0).TotalSeconds);
                                            string Message =
                                                "#0008" +
                                                dt_sec.ToString("X8") + "!\n";
                                            comWriteData(Message);
                                        }
                                        _unitConfig.sync_time = false;
                                    }
                                    else if (_unitConfig.reset_metal_counter)
                                    {
                                        // Both counter resets are fixed frames that differ only in
                                        // the index field, 000A for the metal counter and 0009 for
                                        // the product counter.
                                        comWriteData("#0003000A00000000!\n");
                                        _unitConfig.reset_metal_counter = false;
                                    }
                                    else if (_unitConfig.reset_product_counter)
                                    {
                                        comWriteData("#0003000900000000!\n");
                                        _unitConfig.reset_product_counter = false;
                                    }
                                    else if (_unitConfig.new_user_level == 2)
                                    {
                                        // The user level goes out as 2 hex digits, and
                                        // new_user_level then moves from 2 to 3.
                                        string Message = "#0013" + _unitConfig.user_level.ToString("X2") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.new_user_level = 3;
                                    }
                                    else if (_unitConfig.new_password == 2)
                                    {
                                        // The password is sent as a parameter index in 4 hex
                                        // digits and its hash in 8; both are zeroed afterwards so
                                        // the values do not linger.
                                        string Message =
                                        "#0003" +
                                        _unitConfig.pw_par_idx.ToString("X4") +
                                        _unitConfig.pw_par_hash.ToString("X8") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.pw_par_idx = (_unitConfig.pw_par_hash = 0);
                                        _unitConfig.new_password = 0;
                                    }
                                    else if (_unitConfig.readConfig)
                                    {
                                        // Requests the configuration from the unit and resets
                                        // configPos to 0.
                                        string Message =
                                            "#0103" +
                                            _unitConfig.sharkNetNr.ToString("X2") + "!\n";
                                        comWriteData(Message);
                                        _unitConfig.configPos = 0;
                                        _unitConfig.readConfig = false;
                                    }
                                    else if (_unitConfig.StartDownloadEvent)
                                    {
                                        _unitConfig.StartDownloadEvent = false;
                                    }
                                    else if (_unitConfig.StartDownloadMetal)
                                    {
                                        _unitConfig.StartDownloadMetal = false;
                                    }
                                    else if (_unitConfig.saveConfig)
                                    {
                                        // A configuration save runs over several wakes. With
                                        // configPos negative it sends the start frame and drops
                                        // the wait to 20 ms. Each later wake sends one section of
                                        // up to 64 configData values, 8 hex digits each, tagged
                                        // with section number configPos / 64. Once configPos
                                        // reaches 33792, the CRC frame goes out and the normal
                                        // wait returns.
                                        if (_unitConfig.configPos < 0)
                                        {
                                            string Message =
                                                "#0105" +
                                                _unitConfig.sharkNetNr.ToString("X2") + "!\n";
                                            comWriteData(Message);
                                            _unitConfig.configPos = 0;
                                            wait_timeout = 20;    // [ms]
                                        }
                                        else if (_unitConfig.configPos < 33791 + 1)
                                        {
                                            // Example: configPos 128 gives section 2, carrying
                                            // configData[128] through configData[191] and leaving
                                            // configPos at 192; 33792 values make 528 sections,
                                            // numbered 0 to 527.
                                            int sec_nr = _unitConfig.configPos / 64;
                                            string Message =
                                                "#0107" + sec_nr.ToString("X4");
                                            for (int i2 = 0; i2 < 64; i2++)
                                            {
                                                if (_unitConfig.configPos < 33791 + 1)
                                                {
                                                    Message +=
                                                        _unitConfig.configData[_unitConfig.configPos++].ToString("X8");
                                                }
                                                else break;
                                            }
                                            Message +=
                                                "!\n";
                                            comWriteData(Message);
                                        }
                                        else
                                        {
                                            string Message =
                                                "#0106" +
                                                _unitConfig.configCRC.ToString("X4") + "!\n";
                                            comWriteData(Message);
                                            _unitConfig.saveConfig = false;
                                            wait_timeout = send_timeout;
                                        }
                                    }
                                    else if (_unitConfig.send_authentication_reply)
                                    {
                                        // The flag is cleared before sending. The name goes out as
                                        // hex bytes ending in 00, after the valid value in 2 hex
                                        // digits.
                                        _unitConfig.send_authentication_reply = false;
                                        string Name = "";
                                        for (int i2 = 0; i2 < _unitConfig.authentication_name.Length; i2++)
                                        {
                                            Name += ((byte)_unitConfig.authentication_name[i2]).ToString("X2");
                                        }
                                        Name += "00";
                                        string Message = string.Format("#0201{0}{1}!\n",
                                            _unitConfig.authentication_valid.ToString("X2"),
                                            Name);
                                        comWriteData(Message);
                                    }
                                    else if (_unitConfig.dtProductNames != null)
                                    {
                                        // Product names go out last row first, one row per wake
                                        // with a 50 ms wait, and each row is deleted after
                                        // sending. When Rows.Count reads zero, the table is
                                        // dropped and the normal wait returns. Example: ID 7 and
                                        // name Ab give #021007416200!.
                                        int max_rows_read = _unitConfig.dtProductNames.Rows.Count;
                                        if (max_rows_read > 0)
                                        {
                                            // read only 1 line of product information inside one command
                                            int ProductID = Convert.ToInt32(_unitConfig.dtProductNames.Rows[max_rows_read - 1][0]);
                                            string name = _unitConfig.dtProductNames.Rows[max_rows_read - 1][1].ToString();
                                            string product_name = "";
                                            for (int i2 = 0; i2 < name.Length; i2++)
                                            {
                                                product_name += ((byte)name[i2]).ToString("X2");
                                            }
                                            product_name += "00";
                                            string Message =
                                            string.Format("#0210{0}{1}!\n", ProductID.ToString("X2"), product_name);
                                            comWriteData(Message);

                                            wait_timeout = 50;    // [ms]

                                            // remove rows already read from datatable
                                            _unitConfig.dtProductNames.Rows[max_rows_read - 1].Delete();
                                        }
                                        else
                                        {
                                            _unitConfig.dtProductNames = null;
                                            wait_timeout = send_timeout;
                                        }
                                    }
                                }
                            }

                            // catch unit not connected, status 1 at connection loss
                            if ((!portisopen || i != 0) || MBatchEventFirstTimeTeltek)
                            {
                                // The first pass always runs this block because the first-time
                                // flag starts true, so silence is checked and a poll is sent even
                                // when that wake was a frame. After that, the block runs on
                                // timeouts or when the port is closed.
                                MBatchEventFirstTimeTeltek = false;
                                // More than time_out_secs without a frame marks the unit faulted.
                                // The log line appears once per loss, because IsErrorMsg stays set
                                // until a frame arrives. Example: with 3600 s, an hour without a
                                // frame faults a WS5500 unit.
                                if (LastMsgRcvdDateTime.AddSeconds(_unitConfig.time_out_secs) <= DateTime.Now)
                                {
                                    if (!IsErrorMsg)
                                    {
                                        string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                                        _unitConfig.LogMessage(string.Format("* {0}: Unit not connected.", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern)));
                                        IsErrorMsg = true;
                                    }
                                    _unitConfig.status = Shark2Protocol.STATUS_FAULT;
                                    // Connection to unit lost.
                                    if (_bConnectionMade || StartFirstTime)
                                    {
                                        _bConnectionMade = false;
                                        StartFirstTime = false;
                                        AddConnectionEventEntry(false);
                                    }
                                }

                                // Polls only when the link counts as open and no read or write
                                // error is pending; otherwise the else branch reopens the link.
                                if (portisopen && _rw_error == 0)
                                {
                                    if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET)  // SHARK-200
                                    {
                                        // The poll is the empty frame, then #0801 with the unit
                                        // number and 01 when analysisDataHours is above zero, or
                                        // 00 when it is not.
                                        comWriteData("#000000!\n");
                                        // tell shark200 about data analysis time (== graph time for /prodgraph)
                                        if (_unitConfig.analysisDataHours > 0)
                                        {
                                            comWriteData("#0801" + _unitConfig.sharkNetNr.ToString("X2") + "01!\n");
                                        }
                                        else
                                        {
                                            comWriteData("#0801" + _unitConfig.sharkNetNr.ToString("X2") + "00!\n");
                                        }
                                    }
                                    else if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK1_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_SHARK1_RS485)    // SHARK-100 || SHARK-mod. bus
                                    {
                                        // The text poll carries the unit number between commas, so
                                        // unit 4 sends #,0,4,,& ; its closing & is also one of the
                                        // receive terminators.
                                        comWriteData(string.Format("#,0,{0},,&", _unitConfig.sharkNetNr));
                                    }
                                    else if (_unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET || _unitConfig.unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET)    // ProdLine | CombiX
                                    {
                                        // A new request goes out only when no frame is waiting, so
                                        // a queued reply is handled before the next request.
                                        if (_rcvMsg.Count == 0)
                                        {
                                            if (startup_fine_cw)
                                            {
                                                startup_fine_cw = false;
                                                string msgclear = _cw_dev.GetClearString();
                                                comWriteData(msgclear);
                                            }
                                            string msg = _cw_dev.GetRequestString();
                                            comWriteData(msg);
                                        }
                                    }
                                    else
                                    {
                                        // Check whether feedback request to be sent (batch num, etc.)
                                        string checkString = _cw_dev.GetBatchNumberRequestString();
                                        // Fallback polling tries the batch number request first,
                                        // then a batch index request, and only when both are empty
                                        // sends the T? and Y? lines, each ended by CR LF.
                                        if (checkString != "")
                                        {
                                            comWriteData(checkString);
                                        }
                                        else
                                        {
                                            // Check whether batch index should be set
                                            string RequestString = _cw_dev.SetBatchIndexTeltek();
                                            if (RequestString != "")
                                            {
                                                comWriteData(RequestString);
                                            }
                                            else
                                            {
                                                string msgTeltek = "T?" + (char)13 + (char)10;
                                                comWriteData(msgTeltek);
                                                msgTeltek = "Y?" + (char)13 + (char)10;
                                                comWriteData(msgTeltek);
                                            }
                                        }
                                    }
                                    ok_count++;
                                }
                                else
                                {
                                    // try to reopen the port if failed before
                                    try
                                    {
                                        // Serial types close the port, wait 500 ms and open it
                                        // again, which re-arms the clear string. For RS485, only
                                        // _rw_error is cleared and the handler is left as it is.
                                        // On success, polling resumes at the next timeout.
                                        if (_unitConfig.unitType != UnitConfiguration.UNIT_TYPE_SHARK1_RS485)
                                        {
                                            if (_comPort.IsOpen)
                                            {
                                                _comPort.Close();
                                                Thread.Sleep(500);
                                            }
                                            _comPort.Open();
                                            startup_fine_cw = true;
                                        }
                                        _rw_error = 0;
                                    }
                                    catch (Exception ex)
                                    {
                                        // An error with the same message as the last one recorded
                                        // is not logged again, so a port that keeps failing to
                                        // open does not flood the log. A running firmware update
                                        // is only aborted, with its message box, on such a new
                                        // error.
                                        if (ex.Message != _unitConfig.threadExMessage)
                                        {
                                            string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                                            _unitConfig.LogMessage(string.Format("* {0}: Unit {1} exception: {2}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), _unitConfig.sharkNetNr, ex.Message));
                                            _unitConfig.threadExMessage = string.Copy(ex.Message);
                                            Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                                            if (Updating)
                                            {
                                                _unitConfig.ldrImage = null;
                                                _unitConfig.ldrPos = (_unitConfig.ldrCRC = -1);
                                                Updating = false;
                                                MessageBox.Show("Communication error.\n\nUpdate aborted.", string.Format(Properties.Resources.FirmwareUpdateSingle, _unitConfig.sharkNetNr), MessageBoxButtons.OK, MessageBoxIcon.Stop);
                                            }
                                        }
                                    }
                                }
                            }
                            continue;
                        }
                    }

                    // Frame-path types reach here only on an exit index. Every other type arrives
                    // on every wake and runs a database check if it is one of the four listed
                    // _unitType values.
                    if (_unitConfig.unitType == (int)UnitConfiguration._unitType.XrayUnitCheyneyCIS ||
                        _unitConfig.unitType == (int)UnitConfiguration._unitType.XrayUnitCheyneyOnPrem)
                    {
                        _xrayCheyney.CheckDatabases();
                    }
                    else if (_unitConfig.unitType == (int)UnitConfiguration._unitType.XrayUnitXIACIS ||
                             _unitConfig.unitType == (int)UnitConfiguration._unitType.XrayUnitXIAOnPrem)
                    {
                        _xrayXIA.CheckDatabases();
                    }

                    // Fire an event on Connection OK 
                    if ((!_bConnectionMade && _unitConfig.status == Shark2Protocol.STATUS_OK) || StartFirstTime)
                    {
                        // Outside the frame path, connection follows _unitConfig.status. The first
                        // pass reports connected because StartFirstTime is true, and that clears
                        // it for the lost test below.
                        AddConnectionEventEntry(true);
                        _bConnectionMade = true;
                        StartFirstTime = false;
                        _unitConfig.last_status = _unitConfig.status;
                    }

                    // fire event on unit connection lost
                    if ((_bConnectionMade && _unitConfig.status == Shark2Protocol.STATUS_FAULT) || StartFirstTime)
                    {
                        // A lost event fires when status is STATUS_FAULT while a connection is
                        // recorded; last_status is synced so later change checks start from the
                        // reported value.
                        AddConnectionEventEntry(false);
                        _bConnectionMade = false;
                        StartFirstTime = false;
                        _unitConfig.last_status = _unitConfig.status;
                    }

                    // Any index other than 0 or a timeout is an exit request and leaves the loop
                    // normally, so the terminated message below is logged.
                    if (i != 0 && i != WaitHandle.WaitTimeout)
                    {
                        break;
                    }
                } // while (true)

                _unitConfig.threadResult = ok_count;

                string finalTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                _unitConfig.LogMessage(string.Format("* {0}: Unit {1} terminated normally", DateTime.Now.ToString("yyyy-MM-dd " + finalTimePattern), _unitConfig.sharkNetNr));
            }
            catch (Exception ex)
            {
                // The same exception message is logged again only after five minutes, so repeats
                // of one failure within that time leave a single entry; ThreadError is set either
                // way.
                if (_unitConfig.LastThreadException != ex.Message ||
                    _unitConfig.LastThreadExceptDateTime.AddMinutes(5) < DateTime.Now)
                {
                    _unitConfig.LastThreadException = ex.Message;
                    _unitConfig.LastThreadExceptDateTime = DateTime.Now;

                    string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                    _unitConfig.LogMessage(string.Format("* {0}: Unit {1} exception: {2}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), _unitConfig.sharkNetNr, ex.Message));
                    _unitConfig.threadExMessage = string.Copy(ex.Message);
                    Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                }
                _unitConfig.ThreadError = true;
            }
            finally
            {
                // Event on unit start...
                AddStartEventEntry(false);
                // Reports a loss if the unit was still connected or no connection decision had
                // been made yet, then releases the link: _comPort is disposed for non-RS485 types
                // and the RS485 handler closed otherwise. This runs on a normal exit and after an
                // exception alike.
                if (_bConnectionMade || StartFirstTime)
                {
                    _bConnectionMade = false;
                    StartFirstTime = false;
                    AddConnectionEventEntry(false);
                }
                if (_unitConfig.unitType != UnitConfiguration.UNIT_TYPE_SHARK1_RS485)
                {
                    _comPort.Dispose();
                }
                else
                {
                    _unitConfig.rs485Handler.Close();
                }
            }
        }

        /// <summary>
        /// Sends the whole image within one call on the worker thread: a begin frame, then frames
        /// of up to 128 bytes from ldrPos as hex, 20 ms apart, then a CRC frame. Example: a
        /// 300-byte image goes out as 128, 128 and 44 bytes. Fifteen failed writes in a row abort
        /// the transfer. In every case the finally discards the image and sets ldrPos and ldrCRC to
        /// -1, so ThreadRun stops choosing this branch.
        /// </summary>
        private void SendFirmwareUpdate()
        {
            int errcnt = 0;
            try
            {
                // frame begin
                comWriteData("#010000!\n");
                while ((_unitConfig.ldrImage != null) && (_unitConfig.ldrPos < _unitConfig.ldrImage.Length))
                {
                    // j is the bytes still to send, capped at 128; each byte takes two hex digits,
                    // so a full frame carries 256 digits after #0102.
                    int j = _unitConfig.ldrImage.Length - _unitConfig.ldrPos;
                    if (j > 128) j = 128;
                    string Message = "#0102";
                    for (int i = 0; i < j; i++)
                    {
                        Message += _unitConfig.ldrImage[_unitConfig.ldrPos + i].ToString("X2");
                    }
                    Message += "!\n";
                    // While Updating is set, a single failed write already makes comWriteData drop
                    // the image and show its own message, which ends this loop at the next check
                    // with no CRC frame; the count of 15 consecutive failures applies when
                    // Updating is not set.
                    if (!comWriteData(Message))
                    {
                        errcnt++;
                    }
                    else
                    {
                        errcnt = 0;
                    }

                    if (errcnt >= 15)
                    {
                        Updating = false;
                        break;
                    }

                    Thread.Sleep(20);
                    _unitConfig.ldrPos += j;
                }
                // The CRC frame closes only a whole image; an aborted transfer sends none.
                if (errcnt < 15 && _unitConfig.ldrImage != null)
                    comWriteData(string.Format("#0101{0}!\n", _unitConfig.ldrCRC.ToString("X4")));
                Updating = false;
            }
            catch (Exception ex)
            {
                string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                _unitConfig.LogMessage(string.Format("* {0}: Unit {1} exception: {2}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), _unitConfig.sharkNetNr, ex.Message));
                _unitConfig.threadExMessage = string.Copy(ex.Message);
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                // Setting errcnt to 15 makes the finally show the abort message after an
                // exception.
                errcnt = 15;
            }
            finally
            {
                _unitConfig.ldrImage = null;
                _unitConfig.ldrCRC = _unitConfig.ldrPos = -1;
                Updating = false;
                if (errcnt >= 15)
                {
                    MessageBox.Show("Communication error.\n\nUpdate aborted.", string.Format(Properties.Resources.FirmwareUpdateSingle, _unitConfig.sharkNetNr), MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
        }

        /// <summary>
        /// Writes every CombiParam row as one frame: unit number in 2 hex digits, menu index in 4,
        /// a fixed 0000 and the value in 8. Example: unit 3, index 18 and value 500 give
        /// #00100300120000000001F4!. A closing frame follows the rows.
        /// </summary>
        private void SendGlobalConfig()
        {
            try
            {
                for (int i = 0; i < _unitConfig.sync_dataset.CombiParam.Rows.Count; i++)
                {
                    int ParMenuIdx = Convert.ToInt32(_unitConfig.sync_dataset.CombiParam.Rows[i]["ParMenuIdx"]);
                    int ParValue = Convert.ToInt32(_unitConfig.sync_dataset.CombiParam.Rows[i]["ParValue"]);

                    comWriteData(string.Format("#0010{0}{1}0000{2}!\n",
                        _unitConfig.sharkNetNr.ToString("X2"), ParMenuIdx.ToString("X4"), ParValue.ToString("X8")));
                }

                // The closing frame puts FFFF and FFFFFFFF where the index and value go and is
                // sent only after every row has been written.
                comWriteData(string.Format("#0010{0}FFFF0000FFFFFFFF!\n", _unitConfig.sharkNetNr.ToString("X2")));
            }
            catch (Exception ex)
            {
                // Errors are logged but not rethrown; rows already sent stay sent, and the closing
                // frame is skipped.
                string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                _unitConfig.LogMessage(string.Format("* {0}: Unit {1} exception: {2}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), _unitConfig.sharkNetNr, ex.Message));
                _unitConfig.threadExMessage = string.Copy(ex.Message);
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
            }
        }

        //Opens the serial port. connects to Unit
        private bool OpenPort()
        {
            // Opens COM plus the comPort number, for example COM3, at baudRate with 8 data bits,
            // no parity, one stop bit and 5 s timeouts, closing the port first if it is open.
            // RS485 types open through the handler, and its result is kept for PortIsOpen. An
            // exception returns false and is logged only when its message differs from
            // threadExMessage; success sets that to OK, so the same error after a good open is
            // logged again.
            try
            {
                string portname = string.Format("COM{0}", _unitConfig.comPort);
                if (_unitConfig.unitType != UnitConfiguration.UNIT_TYPE_SHARK1_RS485)
                {
                    if (_comPort.IsOpen)
                    {
                        _comPort.Close();
                    }

                    _comPort.BaudRate = _unitConfig.baudRate;
                    _comPort.DataBits = 8;
                    _comPort.StopBits = StopBits.One;
                    _comPort.Parity = Parity.None;
                    _comPort.PortName = portname;
                    _comPort.WriteTimeout = 5000;
                    _comPort.ReadTimeout = 5000;
                    _comPort.Encoding = Encoding.Default;
                    _comPort.Open();
                    startup_fine_cw = true;
                }
                else
                {
                    _PortIsOpen = _unitConfig.rs485Handler.Open(_unitConfig);
                }

                string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                _unitConfig.LogMessage(string.Format("* {0}: Unit {1} opened port", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), _unitConfig.sharkNetNr));
                _unitConfig.threadExMessage = "OK";
            }
            catch (Exception ex)
            {
                if (ex.Message != _unitConfig.threadExMessage)
                {
                    string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                    _unitConfig.LogMessage(string.Format("* {0}: Unit {1} OpenPort() exception: {2}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), _unitConfig.sharkNetNr, ex.Message));
                    _unitConfig.threadExMessage = string.Copy(ex.Message);
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns false on any failure instead of throwing. The firmware sender counts these
        /// failures. A successful write clears _rw_error, and a failed write sets it to 2, so the
        /// next timeout tick reopens the port.
        /// </summary>
        public bool comWriteData(string msg)
        {
            // A closed serial port is opened before writing, which re-arms the clear string; RS485
            // types write through the handler, which receives this object. Each message sent is
            // logged with >>. On failure the port is also closed, and the calling thread sleeps
            // 500 ms before returning false.
            try
            {
                if (_unitConfig.unitType != UnitConfiguration.UNIT_TYPE_SHARK1_RS485)
                {
                    if (_comPort.IsOpen == false)
                    {
                        _comPort.Open();
                        startup_fine_cw = true;
                    }

                    if (_comPort.IsOpen)
                    {
                        _comPort.Write(msg);
                    }
                }
                else
                {
                    _unitConfig.rs485Handler.RS485WriteData(msg, this);
                }

                _rw_error = 0;
                _unitConfig.LogMessage(string.Format(">> {0}", msg));
                return true;
            }
            catch (Exception ex)
            {
                string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                _unitConfig.LogMessage(string.Format("* {0}: comWriteData(): {1}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), ex.Message));
                _unitConfig.threadExMessage = string.Copy(ex.Message);
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);

                try
                {
                    _comPort.Close();
                }
                catch
                {
                    Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                }

                Thread.Sleep(500);
                _rw_error = 2;
                if (Updating)
                {
                    _unitConfig.ldrImage = null;
                    _unitConfig.ldrCRC = _unitConfig.ldrPos = -1;
                    Updating = false;
                    MessageBox.Show("Communication error.\n\nUpdate aborted.", string.Format(Properties.Resources.FirmwareUpdateSingle, _unitConfig.sharkNetNr), MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
                return false;
            }
        }

        private bool AddProductEventsEntry(int UnitEventsID, int ProductNr, int UnitNr)
        {
            return true;
        }

        private bool AddStartEventEntry(bool bStart)
        {
            return true;
        }

        public bool AddProductLSEventEntry()
        {
            return true;
        }

        public bool AddEventEntry(string message, int eventCode)
        {
            return true;
        }

        public bool AddSoftwareModeEventEntry(int bMode)
        {
            return true;
        }

        private bool AddConnectionEventEntry(bool bConnected)
        {
            return true;
        }

        private bool AddChangedStatusEventEntry(int statusCode)
        {
            return true;
        }

        /// <summary>
        /// Appends one timestamped line, with milliseconds, to a per-unit file that changes every
        /// hour, inside Logs under the SHARKNET2_LIGHT_DIRECTORY value. The variable is joined with
        /// no separator, so its value must end in a path separator. Unit 7 writes to
        /// log_raw_cmd_unit_007_ followed by the date and hour. The lock keeps appends from
        /// different threads on this instance apart.
        /// </summary>
        private void LogRawCommandText(int unitNr, string str)
        {
            string path = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
            try
            {
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                string path_file_log = path + "\\log_raw_cmd_unit_" + unitNr.ToString("D3") + "_" +
                    DateTime.Now.ToString("yyyy-MM-dd-HH") + ".txt";

                lock (_LockRawCmdText)
                {
                    using (BinaryWriter writer = new BinaryWriter(new FileStream(path_file_log, FileMode.Append), Encoding.Default))
                    {
                        string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.fff");
                        writer.Write(DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern) + " " + str);
                    }
                }
            }
            catch (Exception)
            {
                // if file writing fails, do nothing, otherwise exceptions would flood log file.
            }
        }

        /// <summary>
        /// Splits received text into frames and queues them for the worker. The text is appended to
        /// _partialCmd. Each complete frame, from a start character to the first terminator after
        /// it, is moved to _rcvMsg, logged with &lt;&lt;, and signalled through NewCommandEvent.
        /// The incomplete tail stays for the next call.
        /// </summary>
        public void comRecvDataProcess(string msg)
        {
            try
            {
                // Any received text counts as a working link and clears a pending read or write
                // error.
                _rw_error = 0;
                _partialCmd += msg;
                int idx_start;
                int idx_terminator;

                while (true)
                {
                    idx_start = 0;
                    idx_terminator = 0;

                    // Frames start at # or STX and end at the first !, & or ETX after the start.
                    // WSTKC60 frames are whole lines from the buffer start to the first newline.
                    // Math.Max keeps the terminator search at index 0 when no start character was
                    // found.
                    if (_unitConfig.unitType != UnitConfiguration.UNIT_TYPE_WSTKC60_ETHERNET)
                    {
                        idx_start = _partialCmd.IndexOfAny(new[] { '#', '\x02' });
                        idx_terminator = _partialCmd.IndexOfAny(new[] { '!', '&', '\x03' }, Math.Max(idx_start, 0));
                    }
                    else
                    {
                        idx_start = 0;
                        idx_terminator = _partialCmd.IndexOfAny(new[] { '\n' });
                    }

                    // Text before the start character is logged as a faulted command unless it
                    // holds only newlines, carriage returns and spaces.
                    if (idx_start > 0)
                    {
                        char[] trimChars = new[] { '\n', '\r', ' ' };
                        string cmd_faulted = _partialCmd.Substring(0, idx_start).Trim(trimChars);
                        if (cmd_faulted != string.Empty)
                        {
                            Global.LogExceptionToFile("comRecvDataProcess(): Command faulted - << " + cmd_faulted, _unitConfig.sharkNetNr);
                        }
                    }

                    if (idx_start < 0)
                    {
                        break;
                    }

                    // The terminator is searched from the start character on, so a stray
                    // terminator before it does not hold back a complete frame; the text before
                    // the start is dropped with the frame taken.
                    if (idx_terminator <= idx_start)
                    {
                        // A terminator of -1 means the frame is still incomplete, so the loop
                        // stops and the partial frame waits for more text.
                        break;
                    }

                    // The frame keeps both delimiters. Example: with xx#0001AB!#00 buffered, start
                    // is 2 and terminator 9, the frame is #0001AB!, and #00 stays as the tail for
                    // the next call.
                    string command = _partialCmd.Substring(idx_start, (idx_terminator - idx_start) + 1);
                    if (_partialCmd.Length > (idx_terminator + 1))
                    {
                        _partialCmd = _partialCmd.Substring(idx_terminator + 1);
                    }
                    else
                    {
                        _partialCmd = "";
                    }

                    lock (_bufferLock)
                    {
                        _rcvMsg.Add(command);
                    }
                    _unitConfig.LogMessage(string.Format("<< {0}", command));
                    // The event is set once per frame, but the worker drains the whole queue on
                    // each wake, so one wake can handle several frames.
                    _syncEvents.NewCommandEvent.Set();
                }

                // With no start character nothing buffered can become a frame, so the buffer is
                // cleared. It is also cleared past 4096 characters, so an unterminated stream
                // cannot grow it without limit. Otherwise any leading junk before the start is
                // dropped.
                if ((idx_start < 0) || _partialCmd.Length > 4096)
                {
                    _partialCmd = "";
                }
                else if (idx_start > 0)
                {
                    _partialCmd = _partialCmd.Substring(idx_start);
                }
            }
            catch(Exception ex)
            {
                // The log entry holds the new text, the remaining buffer and the managed memory in
                // use, so a failure in splitting can be traced.
                Global.LogExceptionToFile(Global.GetExceptionString(ex) + "\r\nMessage: " + msg + "\r\nRestOfMessage" +
                    _partialCmd + "Memory: " + System.GC.GetTotalMemory(false).ToString(),
                    _unitConfig.sharkNetNr);
                // The buffer state is logged before rethrowing so the caller can close the port.
                // comDataReceived catches this and sets _rw_error to 1.
                throw;
            }
        }

        /// <summary>
        /// Called by SerialPort on a thread-pool thread. On any failure the port is closed and
        /// _rw_error is set to a non-zero value. The worker loop then takes its reopen branch
        /// instead of polling on the next timeout.
        /// </summary>
        private void comDataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            // ReadExisting returns whatever text the port holds, which may be part of a frame or
            // several frames; on failure the 500 ms sleep runs on this event thread before
            // _rw_error is set to 1.
            try
            {
                // Show all the incoming data in the port's buffer
                var s = _comPort.ReadExisting();
                comRecvDataProcess(s);
            }
            catch (Exception ex)
            {
                string longTimePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                _unitConfig.LogMessage(string.Format("* {0}: comDataReceived(): {1}", DateTime.Now.ToString("yyyy-MM-dd " + longTimePattern), ex.Message));
                _unitConfig.threadExMessage = string.Copy(ex.Message);
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);

                try
                {
                    _comPort.Close();
                }
                catch
                {
                    Global.LogExceptionToFile(Global.GetExceptionString(ex), _unitConfig.sharkNetNr);
                }

                Thread.Sleep(500);
                _rw_error = 1;
            }
        }

        public bool GetConnectionMade()
        {
            return _bConnectionMade;
        }

        public int GetUnitConfigLastStatus()
        {
            // last_status is the value last reported as a change or at connection, while status is
            // the latest one; the two differ only between a change and its report.
            return _unitConfig.last_status;
        }

        public int GetUnitConfigStatus()
        {
            return _unitConfig.status;
        }

        /// <summary>
        /// True when either the serial port is open or the last RS485 open reported success; only
        /// OpenPort updates _PortIsOpen.
        /// </summary>
        public bool PortIsOpen()
        {
            return ((_comPort.IsOpen) || (_PortIsOpen));
        }

        public int GetConnectedSeconds()
        {
            return ConnectedSeconds;
        }
        public int GetDisconnectedSeconds()
        {
            return DisconnectedSeconds;
        }
        public int GetStatusOKSeconds()
        {
            return StatusOKSeconds;
        }
        public int GetStatusErrSeconds()
        {
            return StatusErrSeconds;
        }
        public void SetConnectedSeconds(int Value)
        {
            ConnectedSeconds = Value;
        }
        public void SetDisconnectedSeconds(int Value)
        {
            DisconnectedSeconds = Value;
        }
        public void SetStatusOKSeconds(int Value)
        {
            StatusOKSeconds = Value;
        }
        public void SetStatusErrSeconds(int Value)
        {
            StatusErrSeconds = Value;
        }
        public int GetSharknetNr()
        {
            return _unitConfig.sharkNetNr;
        }

    } // class SharkUnits
} // namespace SharkUnits
