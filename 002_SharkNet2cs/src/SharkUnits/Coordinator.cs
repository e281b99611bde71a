/*
 * Keeps up to 64 unit slots, each holding a UnitConfiguration, a SyncEvents pair, a SharkUnits
 * worker and the background Thread that runs that worker's ThreadRun, and gives the rest of the
 * program index-checked access to them. ConfigureUnit must fill a slot before StartUnit can run
 * it, and StopUnit must empty the thread slot before the same index can be configured again.
 * Callers mostly talk to a running unit by writing fields or request flags on its
 * UnitConfiguration, the same object handed to its SharkUnits, and a few calls also wake it
 * through NewCommandEvent. Several Check methods copy a change made on one unit to every other
 * running unit through small numeric handshake values. Most methods log any exception through
 * Global.LogExceptionToFile and rethrow it; requestScreenBmp, setKeyPressed and
 * startParameterTransfer log it and return false instead.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.IO;
using System.Drawing;
using System.Data;
using SharkNet2cs;
using SharkNet2cs.EmailPushService;
using Shark2Interface;

namespace SharkUnits
{
    /// <summary>
    /// Every per-unit method first checks 0 &lt;= index &lt; MAX_UNITS and, in most cases, that the
    /// unit's thread exists and IsAlive. A failed check returns a default such as false, -1, 0,
    /// "N/A", null or DateTime.MinValue instead of throwing. The four slot arrays share one index,
    /// the ThreadNr taken from UnitConfiguration.
    /// </summary>
    public class Coordinator
    {
        /// <summary>
        /// Size of all four slot arrays and the exclusive upper bound of every index check, so
        /// valid unit numbers are 0 to 63.
        /// </summary>
        public const int MAX_UNITS = 64;

        /// <summary>
        /// Worker objects, one per configured slot, built by ConfigureUnit. Queries such as
        /// PortIsOpen, GetConnectionMade and the seconds counters go straight to these objects.
        /// </summary>
        private SharkUnits[] _sharkUnits;
        /// <summary>
        /// Per-slot configuration that is also the shared state between this class and the slot's
        /// SharkUnits, which receives this exact object in ConfigureUnit. An entry stays set after
        /// StopUnit, so methods that test only this array for null also answer for stopped units.
        /// </summary>
        public UnitConfiguration[] _unitConfig;
        /// <summary>
        /// Event pair per slot. NewCommandEvent wakes the unit for new work, and ExitThreadEvent is
        /// set by StopUnit just before it waits for the thread to end.
        /// </summary>
        private SyncEvents[] _syncEvents;
        /// <summary>
        /// Background threads per slot, where null means a free slot. A non-null entry blocks
        /// ConfigureUnit and StartUnit, and IsAlive is the test most queries use to decide whether
        /// a unit is running.
        /// </summary>
        public Thread[] _unitThreads;
        /// <summary>
        /// One RS485Handler created with the coordinator; ConfigureUnit passes this same reference
        /// into every unit's configuration.
        /// </summary>
        private RS485Handler _rs485Handler;

        /// <summary>
        /// Single lock object handed to every unit's configuration as dbLock, so all units hold the
        /// same lock; this class never locks on it itself.
        /// </summary>
        private object globalDBLock = new object();

        /// <summary>
        /// Same pattern as globalDBLock, handed to each unit as LabelPrintLock. It is public, so
        /// other code can take the same lock.
        /// </summary>
        public object globalLabelPrintLock = new object();
        /// <summary>
        /// Returns the array itself, so callers see the slot changes made later by StartUnit and
        /// StopUnit.
        /// </summary>
        public Thread[] UnitThreads
        {
            get { return _unitThreads; }
        }

        /// <summary>
        /// Returns the same array as the public _unitConfig field; GetUnitStatus reads through this
        /// property while the other methods use the field.
        /// </summary>
        public UnitConfiguration[] UnitConfig
        {
            get { return _unitConfig; }
        }

        /// <summary>
        /// Allocates every slot array with all entries null, plus the shared RS485Handler; no unit
        /// exists until ConfigureUnit fills a slot.
        /// </summary>
        public Coordinator()
        {
            _unitConfig = new UnitConfiguration[MAX_UNITS];
            _sharkUnits = new SharkUnits[MAX_UNITS];
            _syncEvents = new SyncEvents[MAX_UNITS];
            _unitThreads = new Thread[MAX_UNITS];

            _rs485Handler = new RS485Handler();
        }
        /*********************************************************************/
        public void AddUnitEventEntry(String Message, int eventCode, int nr)
        {
            try
            {
                // Out-of-range numbers and slots ConfigureUnit has not filled are skipped without
                // any message. Only _sharkUnits is checked, so the entry still reaches
                // AddEventEntry when the unit's thread is stopped.
                if ((nr >= 0) && (nr < MAX_UNITS))
                {
                    if (_sharkUnits[nr] != null)
                    {
                        _sharkUnits[nr].AddEventEntry(Message,eventCode);
                    }
                }
            }
            catch (Exception ex)
            {

                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************************************/
        public void AddSoftwareModeUnitEventEntry(int bMode, int nr)
        {
            try
            {
                // Same checks as AddUnitEventEntry: bad or empty slots are ignored, and bMode goes
                // to the unit's AddSoftwareModeEventEntry whether or not its thread runs.
                if ((nr >= 0) && (nr < MAX_UNITS))
                {
                    if (_sharkUnits[nr] != null)
                    {
                        _sharkUnits[nr].AddSoftwareModeEventEntry(bMode);
                    }
                }
            }
            catch (Exception ex)
            {

                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*********************************************************************/
        public bool ConfigureUnit(UnitConfiguration uConfig)
        {
            try
            {
                // The slot number comes from the configuration itself, so ThreadNr must already be
                // set; a value outside 0..63 returns false without touching anything.
                int n = uConfig.ThreadNr;
                if ((n >= 0) && (n < MAX_UNITS))
                {
                    // A slot with any thread entry, running or finished, is refused, so the
                    // configuration and worker objects of an existing thread are not replaced
                    // under it. StopUnit must clear the entry first.
                    if(_unitThreads[n] == null)
                    {
                        // Each call builds a new UnitConfiguration for the slot and fills it from
                        // uConfig through CopyConfiguration, so a reconfigured slot does not keep
                        // its previous object.
                        _unitConfig[n] = null;
                        _unitConfig[n] = new UnitConfiguration();
                        // The shared handler and both shared locks are written onto the caller's
                        // uConfig, which is then the source for CopyConfiguration. The caller's
                        // object keeps these references too.
                        uConfig.rs485Handler = _rs485Handler;
                        uConfig.dbLock = globalDBLock;

                        uConfig.LabelPrintLock = globalLabelPrintLock;
                        _unitConfig[n].CopyConfiguration(uConfig);

                        _syncEvents[n] = null;
                        // A new event pair for each configuration, so the new unit does not share
                        // events with an earlier unit in this slot.
                        _syncEvents[n] = new SyncEvents();

                        _sharkUnits[n] = null;
                        // The worker gets the stored configuration and event pair, the same
                        // objects the rest of this class reads and writes for this slot. This is
                        // the only path that returns true.
                        _sharkUnits[n] = new SharkUnits(_unitConfig[n], _syncEvents[n]);
                        return true;
                    }
                }
                // Reached for an out-of-range ThreadNr or a thread slot that is already taken.
                return false;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*********************************************************************/
        /* Start een thread die de meegegeven unit handled.                  */
        /*********************************************************************/
        public bool StartUnit(int ThreadNr)
        {
            try
            {
                // Precondition: ConfigureUnit must have filled this slot. With a null _sharkUnits
                // entry, building the thread delegate throws, and the exception is logged and
                // rethrown.
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // A slot that already holds a thread, alive or finished, returns false; only
                    // StopUnit removes a finished thread.
                    if (_unitThreads[ThreadNr] == null)
                    {
                        _unitThreads[ThreadNr] = new Thread(_sharkUnits[ThreadNr].ThreadRun);
                        // Background, so a unit thread that is still running does not keep the
                        // process alive when the application exits.
                        _unitThreads[ThreadNr].IsBackground = true;
                        // The thread runs this slot's SharkUnits.ThreadRun. True means the thread
                        // was started, not that the unit connected.
                        _unitThreads[ThreadNr].Start();
                        return true;
                    }
                    else
                        return false;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*********************************************************************/
        /* Laat de opgegeven unit thread een commando uitvoeren              */
        /*********************************************************************/
        public bool SendUnitCommand(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Only a live thread is woken; a stopped or never-started unit returns false
                    // and no event is set.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // No command data is passed, so anything the unit should act on has to be
                        // in its configuration before the event is set.
                        _syncEvents[ThreadNr].NewCommandEvent.Set();
                        return true;
                    }
                    else
                        return false;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*********************************************************************/
        /* Stopt de opgegeven unit thread                                    */
        /*********************************************************************/
        public bool StopUnit(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // For a live thread this signals exit, waits, frees the slot and returns true.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // Join waits until ThreadRun returns, so the exit signal must be set
                        // before it.
                        _syncEvents[ThreadNr].ExitThreadEvent.Set();
                        // Join has no timeout, so this call blocks the caller until the unit's
                        // ThreadRun has returned.
                        _unitThreads[ThreadNr].Join();
                        _unitThreads[ThreadNr] = null;
                        return true;
                    }
                    else
                    {
                        // A dead thread entry is cleared as well, so the slot can be configured
                        // and started again. False tells the caller that no running unit was
                        // stopped.
                        _unitThreads[ThreadNr] = null;
                        return false;
                    }
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************************************/
        public int GetUnitStatus(int ThreadNr)
        {
            try
            {
                // Return codes: 0 for a bad index or no thread; 1 or 2 for a running unit, chosen
                // by start_teach; 4 for STATUS_IDLE; 5 for STATUS_FAULT or an ended thread with
                // few reconnects; 3 for an ended thread with more reconnects; -1 when status is
                // -1.
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null))
                    {
                        if (_unitThreads[ThreadNr].IsAlive)
                        {
                            // The status tests come first, so a faulted unit returns 5 even while
                            // teaching. Any status other than fault, idle or -1 falls through to
                            // the teach test.
                            if (_unitConfig[ThreadNr].status == Shark2Protocol.STATUS_FAULT)
                                return 5;
                            else if (_unitConfig[ThreadNr].status == Shark2Protocol.STATUS_IDLE)
                                return 4;
                            else if (_unitConfig[ThreadNr].status == -1)
                                return -1;
                            else
                            {
                                // Any nonzero start_teach, not only 1, returns 2. Example: a
                                // running unit with status neither fault, idle nor -1 and
                                // start_teach 1 gives 2.
                                if (_unitConfig[ThreadNr].start_teach == 0)
                                    return 1;
                                else
                                    return 2;
                            }
                        }
                        else
                        {
                            // The thread exists but has ended. A ReconnectCount from 0 to 5
                            // returns the same 5 as STATUS_FAULT, and 6 or more returns 3.
                            // Example: ReconnectCount 5 gives 5, and 6 gives 3.
                            if (UnitConfig[ThreadNr].ReconnectCount <= 5)
                            {
                                return 5;
                            }
                            return 3;
                        }
                    }
                    else
                        return 0;
                }
                else
                    return 0;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************************************/

        public int GetUnitMetalCounter(int ThreadNr)
        {
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // -1 stands for a bad index or a missing or stopped thread. Otherwise the
                    // method returns metal_counter as it is currently held in the configuration.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        retValue = _unitConfig[ThreadNr].metal_counter;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/
        public int GetMaxBoardIDAllUnits()
        {
            int i;
            int retValue = 0;

            try
            {
                // Maximum board_id over running units only. retValue starts at 0, so no running
                // units, or board_id values that are all 0 or less, give 0. Example: live units
                // with 3, 7 and 5 give 7.
                for (i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        if (_unitConfig[i].board_id > retValue)
                            retValue = _unitConfig[i].board_id;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/
        public DateTime GetMaxBoardIDLastRollDateTime()
        {
            int i;
            DateTime retValue = DateTime.MinValue;

            try
            {
                // Latest board_id_datetime_last_roll among running units. The strict greater-than
                // starts from DateTime.MinValue, so MinValue comes back when no unit runs.
                for (i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        if (_unitConfig[i].board_id_datetime_last_roll > retValue)
                            retValue = _unitConfig[i].board_id_datetime_last_roll;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/
        public DateTime GetMaxBoardIDNextRollDateTime()
        {
            int i;
            DateTime retValue = DateTime.MinValue;

            try
            {
                // Same scan as GetMaxBoardIDLastRollDateTime but over board_id_datetime_next_roll,
                // giving the latest next-roll time of any running unit or DateTime.MinValue.
                for (i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        if (_unitConfig[i].board_id_datetime_next_roll > retValue)
                            retValue = _unitConfig[i].board_id_datetime_next_roll;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        /*****************************************************************************/
        public List<BasisEmailPushServiceControl.MetalSignal> GetMetalSignalList()
        {
            var retList = new List<BasisEmailPushServiceControl.MetalSignal>();

            try
            {
                // Drains every running unit's MetalSignalList into one list; signals held by
                // stopped units stay in their configurations.
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        if (_unitConfig[i].MetalSignalList.Count > 0)
                        {
                            // A copy is taken first, so retList gets the entries present at this
                            // moment even if the unit's list grows during the call.
                            var tmpList = new List<BasisEmailPushServiceControl.MetalSignal>(_unitConfig[i].MetalSignalList);
                            retList.AddRange(tmpList);
                            // Removes from the front exactly as many entries as were copied, so
                            // signals added to the end after the copy stay for the next call.
                            // Example: 4 copied, 1 appended meanwhile, 4 removed, 1 left.
                            _unitConfig[i].MetalSignalList.RemoveRange(0, tmpList.Count);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }


            // Sorted by ID across all units, so signals from different units interleave by ID
            // rather than by slot order. When nothing was pending, an empty list is returned.
            retList.Sort((x, y) => x.ID.CompareTo(y.ID));
            return retList;
        }
        /*****************************************************************************/
        public int GetEncoderValueLength()
        {
            int i;
            int retValue = 0;
            int count = 0;
            try
            {
                // Average encoder_value_Length over running units, using integer division that
                // truncates. Zero running units return 0 instead of dividing by zero. Example: 100
                // and 103 give 203 / 2 = 101.
                for (i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        retValue += _unitConfig[i].encoder_value_Length;
                        count++;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return (count > 0) ? retValue / count : 0;
        }
        /*****************************************************************************/
        public int GetEncoderValueEnd()
        {
            int i;
            int retValue = 0;
            int count = 0;
            try
            {
                // Same averaging as GetEncoderValueLength over encoder_value_end. Example: 500,
                // 510 and 520 sum to 1530, and 1530 / 3 gives 510.
                for (i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        retValue += _unitConfig[i].encoder_value_end;
                        count++;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return (count > 0) ? retValue / count : 0;
        }
        /*****************************************************************************/
        public int GetEncoderValueStart()
        {
            int i;
            int retValue = 0;
            int count = 0;
            try
            {
                // Same averaging over encoder_value_start. With one running unit the result is
                // that unit's value unchanged.
                for (i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        retValue += _unitConfig[i].encoder_value_start;
                        count++;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return (count > 0) ? retValue / count : 0;
        }
        /*****************************************************************************/
        public int GetUnitBoardID(int ThreadNr)
        {
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // board_id of one running unit, or -1 for a bad index or a missing or stopped
                    // thread.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        retValue = _unitConfig[ThreadNr].board_id;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/
        public int SetBoardIDAllUnits(int board_id)
        {
            int retValue = -1;

            try
            {
                // Writes board_id to every running unit. The result is board_id when at least one
                // unit was updated and -1 when none ran, so a board_id of -1 looks the same as no
                // update.
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        retValue = _unitConfig[i].board_id = board_id;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/


        public int GetUnitType(int ThreadNr)
        {
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // unitType of a running unit, to compare with the UnitConfiguration.UNIT_TYPE_
                    // constants; -1 otherwise.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        retValue = _unitConfig[ThreadNr].unitType;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        /*****************************************************************************/
        /* Get total product counter                                                 */
        /*****************************************************************************/
        public int GetUnitTotalCounter(int ThreadNr)
        {
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // total_counter as last stored in the configuration, with the same -1 default
                    // as the other single-unit getters.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        retValue = _unitConfig[ThreadNr].total_counter;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        /*****************************************************************************/
        /* Get sql errors counter                                                    */
        /*****************************************************************************/
        public int GetUnitSQLErrors(int ThreadNr)
        {
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // sql_errors of a running unit, or -1 for a bad index or a missing or stopped
                    // thread.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        retValue = _unitConfig[ThreadNr].sql_errors;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        /// <summary>
        /// Methode om exceptie-melding op te vragen
        /// </summary>
        public string GetUnitExceptionText(int ThreadNr)
        {
            string retValue = "N/A";
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // "N/A" for a bad index or a stopped unit; for a running unit, threadExMessage
                    // is returned as it stands.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        retValue = _unitConfig[ThreadNr].threadExMessage;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/
        /* Methode om bitmap van de unit op te halen                                 */
        /*****************************************************************************/
        /// <summary>
        /// Ophalen van een bitmap die het scherm van de unit laat zien
        /// </summary>
        /// <param name="ThreadNr">Index voor de unitnr</param>
        /// <returns>Kopie van het scherm van de unit, anders een witte bitmap</returns>
        public Bitmap GetUnitBitmap(int ThreadNr)
        {
            Bitmap bmp = null;
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        /* Maak wel de bitmap aan! */
                        lock (_unitConfig[ThreadNr].bmpLock)
                        {
                            // The copy is made under bmpLock, the lock clearUnitBitmap also takes,
                            // so it never captures screenBMP in the middle of that clear. The
                            // result is a separate Bitmap that the caller owns.
                            bmp = new Bitmap(_unitConfig[ThreadNr].screenBMP);
                        }
                    }
                    else
                    {
                        // A stopped or never-started unit gets a blank white image at the
                        // protocol's screen size instead of null, so a caller can draw it without
                        // a null check.
                        bmp = new Bitmap(Shark2Protocol.SCREEN_WIDTH, Shark2Protocol.SCREEN_HEIGHT);
                        Graphics g = Graphics.FromImage(bmp);
                        g.Clear(Color.White);
                        g.Dispose();
                    }
                }
                else
                {
                    // An out-of-range index gets the same white image. Every path that returns
                    // gives a bitmap, and failures throw after logging.
                    bmp = new Bitmap(Shark2Protocol.SCREEN_WIDTH, Shark2Protocol.SCREEN_HEIGHT);
                    Graphics g1 = Graphics.FromImage(bmp);
                    g1.Clear(Color.White);
                    g1.Dispose();
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return bmp;
        }
        /*****************************************************************************/
        /* Get update percentage                                                     */
        /*****************************************************************************/
        public int GetUpdatePercent(int ThreadNr)
        {
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Needs a running thread, an image stored by startFirmwareUpdate and a
                    // non-negative position; otherwise -1 is returned.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].ldrImage != null) && (_unitConfig[ThreadNr].ldrPos >= 0))
                    {
                        int len = _unitConfig[ThreadNr].ldrImage.Length;
                        if (len > 0)
                        {
                            // ldrPos as an integer percent of ldrImage.Length. Example: 512 of
                            // 2048 gives 51200 / 2048 = 25. An empty image keeps -1, and ldrPos *
                            // 100 fits an int only while ldrPos is below 21474837.
                            retValue = (_unitConfig[ThreadNr].ldrPos * 100) / len;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        /***********************************************************************************/
        /* Find the productname in the unit's product's name list                          */
        /***********************************************************************************/
        public string GetProductName(int ThreadNr, int ProdNr)
        {
            string retValue = "N/A";

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // The first entry with a matching ProdNr wins; no match, an empty list or
                        // a stopped unit leaves "N/A".
                        foreach (ProductEntry pe in _unitConfig[ThreadNr].productList)
                        {
                            if (pe.ProdNr == ProdNr)
                            {
                                retValue = pe.ProdName;
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }

            return retValue;
        }

        public ParameterSheetData GetParameterSheetData(int ThreadNr)
        {
            try
            {
                // Checks only that a configuration exists, not that its thread runs, so a stopped
                // unit still returns its last paramSheetData; otherwise null.
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS) && (_unitConfig[ThreadNr] != null))
                {
                    return _unitConfig[ThreadNr].paramSheetData;
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return null;
        }

        public OldParameterSheetData GetOldParameterSheetData(int ThreadNr)
        {
            try
            {
                // Same rule as GetParameterSheetData, but returns oldParamSheetData.
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS) && (_unitConfig[ThreadNr] != null))
                {
                    return _unitConfig[ThreadNr].oldParamSheetData;
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return null;
        }
        /***********************************************************************************/
        /* Software version of a Shark-II as text                                          */
        /***********************************************************************************/
        public String GetVersionSoftware(int ThreadNr)
        {
            string retValue = "N/A";

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Only running Shark-II Ethernet units report a version; other types and
                    // stopped units return "N/A".
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) && (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        int v = _unitConfig[ThreadNr].sw_version;
                        // Four fields come out of sw_version: bits 24-27, 16-19 and 8-11 as single
                        // digits and bits 0-4 as a letter index. The masks drop the higher bits of
                        // each byte.
                        int m = (v >> 24) & 0x00000f;
                        int y = (v >> 16) & 0x00000f;
                        int w = (v >> 8) & 0x00000f;
                        int h = (v >> 0) & 0x00001f;
                        // Fields that cannot be shown as one digit, or as a letter a to z, give
                        // "N/A". Example: 0x01020305 gives m 1, y 2, w 3 and h 5, so the text is
                        // "1.23e". An h of 0, or 27 and up, fails.
                        if ((m < 10) && (y < 10) && (w < 10) && (h > 0) && (h < 27))
                        {
                            // Adding 0x30 maps 0-9 to '0'-'9', and adding 0x60 maps 1-26 to
                            // 'a'-'z'. The first char plus "." makes a string, so the following
                            // chars are appended as text.
                            retValue = ((char)(m + 0x30)) + "." + ((char)(y + 0x30)) + (char)(w + 0x30) + (char)(h + 0x60);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************************************/
        /* Set display to white screen                                               */
        /*****************************************************************************/
        public void clearUnitBitmap(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Paints the live screenBMP white under bmpLock, so a GetUnitBitmap copy made
                    // at the same time sees either the old picture or the white one. A stopped
                    // unit is left as it is.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        lock (_unitConfig[ThreadNr].bmpLock)
                        {
                            Graphics g = Graphics.FromImage(_unitConfig[ThreadNr].screenBMP);
                            g.Clear(Color.White);
                            g.Dispose();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /******************************************************************************/
        /* Write configuration data teleg to the unit for the unit at given index     */
        /******************************************************************************/
        public bool StartConfigWrite(int ThreadNr, int[] config_data, ushort crc_check)
        {
            bool retValue = false;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // A write needs a running Shark-II Ethernet unit whose sw_version, compared as
                    // a plain integer, is at least 0x01010618. Any other unit returns false with
                    // nothing copied.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) && (_unitConfig[ThreadNr].sw_version >= 0x01010618))
                    {
                        // Exactly 33 * 1024 = 33792 values are copied, the same count as 0x008400
                        // in SaveConfiguration. A shorter config_data throws after part of
                        // configData has been overwritten, and the exception is logged and
                        // rethrown.
                        for (int i = 0; i < 33 * 1024; i++)
                        {
                            _unitConfig[ThreadNr].configData[i] = config_data[i];
                        }
                        // Data and CRC are in place before saveConfig is raised, so whatever acts
                        // on the flag finds the complete block.
                        _unitConfig[ThreadNr].configCRC = crc_check;
                        // configPos is set to -1 here, whereas StartConfigRead sets it to 0.
                        // GetConfigPos reports whatever value is left there afterwards.
                        _unitConfig[ThreadNr].configPos = -1;
                        _unitConfig[ThreadNr].saveConfig = true;
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /******************************************************************************/
        /* Check if unit with index port is open (for checking purposes)              */
        /******************************************************************************/
        public bool SharkUnitPortIsOpen(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // True only when the unit's thread is alive and its SharkUnits reports an open
                    // port; every failed check gives false.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].PortIsOpen();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return false;
        }
        /******************************************************************************/
        /* Check if unit with index is connected                                      */
        /******************************************************************************/
        public bool SharkUnitConnection(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Connection state from the unit's GetConnectionMade, or false for a bad index
                    // or a stopped unit.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetConnectionMade();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return false;
        }
        /**************************************************************************************/
        public int SharkUnitConfigLastStatus(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // GetUnitConfigLastStatus of a running unit, or -1 when no unit runs at the
                    // index.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetUnitConfigLastStatus();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /**************************************************************************************/
        public int SharkUnitConfigStatus(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Same as SharkUnitConfigLastStatus, but reads the unit's current
                    // GetUnitConfigStatus.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetUnitConfigStatus();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /**************************************************************************************/
        public bool GetSharkUnitUpdating(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // The Updating flag that startFirmwareUpdate sets. It is false when no unit
                    // runs at the index, whatever the flag holds.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].Updating;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return false;
        }
        /**************************************************************************************/

        public bool startFirmwareUpdate(int ThreadNr, byte[] ldrImage, int CRC)
        {
            bool retValue = false;

            try
            {
                /* Alleen met een Shark-II is een firmware-update mogelijk */
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Firmware is accepted only by a running Shark-II Ethernet unit that reports a
                    // made connection and an open port; in any other case false is returned and
                    // nothing is stored.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                        (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // CRC, image and start position are stored before Updating is set, so the
                        // image is present once the flag is true. ldrPos 0 also makes
                        // GetUpdatePercent report 0 from here on.
                        _unitConfig[ThreadNr].ldrCRC = CRC;
                        _unitConfig[ThreadNr].ldrImage = ldrImage;
                        _unitConfig[ThreadNr].ldrPos = 0;
                        // The flag is set on the SharkUnits object, not on the configuration;
                        // GetSharkUnitUpdating reads it back.
                        _sharkUnits[ThreadNr].Updating = true;
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        public bool startProductNameUpdate(int ThreadNr, DataTable dt)
        {
            bool retValue = false;

            try
            {
                /* Alleen met een Shark-II is productnamen update mogelijk */
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Stores the table for a running Shark-II Ethernet unit. True only means it
                    // was stored.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        // The DataTable reference itself is kept, so changes the caller later
                        // makes to dt are visible through dtProductNames.
                        _unitConfig[ThreadNr].dtProductNames = dt;
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*******************************************************************************/
        /* Request bitmap of en Shark-II                                               */
        /*******************************************************************************/
        public bool requestScreenBmp(int ThreadNr, int requestType)
        {
            bool retValue = false;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // requestType is stored in send_screen before NewCommandEvent is set, so the
                    // woken unit already sees the request. An exception is logged and gives false
                    // instead of being rethrown.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        _unitConfig[ThreadNr].send_screen = requestType;
                        _syncEvents[ThreadNr].NewCommandEvent.Set();
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            return retValue;
        }
        /**************************************************************************************/
        /* Get sharkunit connected seconds                                                    */
        /**************************************************************************************/
        public int GetSharkUnitConnectedSeconds(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // This getter and the next three forward to the unit's connected,
                    // disconnected, status-OK and status-error second counters, and return -1 for
                    // a bad index or a stopped unit.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetConnectedSeconds();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /**************************************************************************************/
        /* Get sharkunit disconnected seconds                                                 */
        /**************************************************************************************/
        public int GetSharkUnitDisconnectedSeconds(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Disconnected-seconds counter of a running unit, or -1.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetDisconnectedSeconds();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /**************************************************************************************/
        /* Get sharkunit OK status seconds                                                    */
        /**************************************************************************************/
        public int GetSharkUnitStatusOKSeconds(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Status-OK seconds of a running unit, or -1.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetStatusOKSeconds();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /**************************************************************************************/
        /* Get sharkunit ERROR status seconds                                                 */
        /**************************************************************************************/
        public int GetSharkUnitStatusErrSeconds(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Status-error seconds of a running unit, or -1.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetStatusErrSeconds();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /**************************************************************************************/
        /* Set sharkunit connected seconds                                                    */
        /**************************************************************************************/
        public void SetSharkUnitConnectedSeconds(int ThreadNr, int value)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // This setter and the three after it pass value to the unit's matching counter
                    // without any range check; for a bad index or a stopped unit the call does
                    // nothing.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        _sharkUnits[ThreadNr].SetConnectedSeconds(value);
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /**************************************************************************************/
        /* Set sharkunit disconnected seconds                                                 */
        /**************************************************************************************/
        public void SetSharkUnitDisconnectedSeconds(int ThreadNr, int value)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Sets the disconnected-seconds counter of a running unit only.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        _sharkUnits[ThreadNr].SetDisconnectedSeconds(value);
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /**************************************************************************************/
        /* Set sharkunit OK status seconds                                                    */
        /**************************************************************************************/
        public void SetSharkUnitStatusOKSeconds(int ThreadNr, int value)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Sets the status-OK seconds of a running unit only.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        _sharkUnits[ThreadNr].SetStatusOKSeconds(value);
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /**************************************************************************************/
        /* Set sharkunit ERROR status seconds                                                 */
        /**************************************************************************************/
        public void SetSharkUnitStatusErrSeconds(int ThreadNr, int value)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Sets the status-error seconds of a running unit only.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        _sharkUnits[ThreadNr].SetStatusErrSeconds(value);
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /**************************************************************************************/
        /* Get sharknetnumber from sharkunit                                                  */
        /**************************************************************************************/
        public int GetSharkUnitNr(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // The unit's SharkNet number from GetSharknetNr, or -1 when no unit runs at
                    // this index.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                    {
                        return _sharkUnits[ThreadNr].GetSharknetNr();
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /*********************************************************************/
        public bool CheckActiveParameterChange(int ThreadNr, out int nr, out int value)
        {
            bool retValue = false;

            try
            {
                // Both out values are set first, so every return path, including one through the
                // catch, leaves them defined; they stay -1 unless a user-level change is reported.
                nr = value = -1;
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Three separate pending changes on the source unit are handled in order: a
                    // parameter change, a new product name and a new password. Each is copied to
                    // every other running unit and then cleared on the source.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // A par_menu_idx of 0 or more marks a pending parameter change. -1 means
                        // nothing is pending. A copy received from another unit (par_menu_transfer)
                        // is left for this unit's thread to apply.
                        if (_unitConfig[ThreadNr].par_menu_idx >= 0 && !_unitConfig[ThreadNr].par_menu_transfer)
                        {
                            /* Parameter changed, copy to others */
                            for (int i = 0; i < MAX_UNITS; i++)
                            {
                                // Every other running unit gets the index, value and global
                                // number. Setting transfer true keeps this method from sending
                                // that copy back out when it later runs for that unit.
                                if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                                {
                                    _unitConfig[i].par_menu_idx = _unitConfig[ThreadNr].par_menu_idx;
                                    _unitConfig[i].par_menu_value = _unitConfig[ThreadNr].par_menu_value;
                                    _unitConfig[i].par_menu_global_nr = _unitConfig[ThreadNr].par_menu_global_nr;
                                    _unitConfig[i].par_menu_transfer = true;
                                }
                            }
                            // Only the low 15 bits of par_menu_global_nr count. Example: 0x8005
                            // masks to 5, below 1024, so nr and value are returned with true.
                            // 0x0400 masks to 1024 and gives false, yet the copy to the other
                            // units has already happened.
                            if ((_unitConfig[ThreadNr].par_menu_global_nr & 0x7fff) < 1024)
                            {
                                /* UserLevel param is changed, trigger new userlevel command */
                                nr = _unitConfig[ThreadNr].par_menu_idx;
                                value = _unitConfig[ThreadNr].par_menu_value;
                                retValue = true;
                            }
                            // The source is cleared whether or not true was returned, so each
                            // change is copied and reported once.
                            _unitConfig[ThreadNr].par_menu_idx = -1;
                            _unitConfig[ThreadNr].par_menu_value = -1;
                            _unitConfig[ThreadNr].par_menu_global_nr = -1;
                            _unitConfig[ThreadNr].par_menu_transfer = false;
                        }
                        /*******************************************************************/
                        /* New productname entered                                         */
                        /*******************************************************************/
                        if (_unitConfig[ThreadNr].new_product_name == 1)
                        {
                            // new_product_name 1 on the source hands current_product_name to every
                            // other running unit with state 2; the source then goes back to an
                            // empty name and 0.
                            for (int i = 0; i < MAX_UNITS; i++)
                            {
                                if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                                {
                                    _unitConfig[i].current_product_name = _unitConfig[ThreadNr].current_product_name;
                                    _unitConfig[i].new_product_name = 2;
                                }
                            }
                            // Clearing comes after the loop; done first, the receivers would copy
                            // the empty string.
                            _unitConfig[ThreadNr].current_product_name = "";
                            _unitConfig[ThreadNr].new_product_name = 0;
                        }
                        /*******************************************************************/
                        /* New password entered, copy to others                            */
                        /*******************************************************************/
                        if (_unitConfig[ThreadNr].new_password == 1)
                        {
                            // Same 1-to-2 hand-off for a new password: pw_par_idx and pw_par_hash
                            // go to every other running unit with new_password 2.
                            for (int i = 0; i < MAX_UNITS; i++)
                            {
                                if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                                {
                                    _unitConfig[i].pw_par_idx = _unitConfig[ThreadNr].pw_par_idx;
                                    _unitConfig[i].pw_par_hash = _unitConfig[ThreadNr].pw_par_hash;
                                    _unitConfig[i].new_password = 2;
                                }
                            }
                            // The chained assignment zeroes index and hash together, and
                            // new_password 0 ends the hand-off on the source.
                            _unitConfig[ThreadNr].pw_par_idx = _unitConfig[ThreadNr].pw_par_hash = 0;
                            _unitConfig[ThreadNr].new_password = 0;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*******************************************************************************/

        public void ResetParallelActions()
        {
            try
            {
                // Clears the handshake and request values used by the Check methods, and
                // force_reset, on each running unit, so none of them is pending afterwards.
                // Stopped units keep their values.
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        // The chained assignment sets both idx and value to -1, the same
                        // no-pending value that CheckActiveParameterChange and
                        // clearParameterChanges use.
                        _unitConfig[i].par_menu_idx = _unitConfig[i].par_menu_value = -1;
                        _unitConfig[i].par_menu_transfer = false;
                        _unitConfig[i].new_product_name = 0;
                        _unitConfig[i].teach_status = 0;
                        // With teach_status, start_teach and stop_teach all 0, GetUnitStatus
                        // reports 1 rather than 2 for a running unit whose status falls through to
                        // the teach test.
                        _unitConfig[i].start_teach = _unitConfig[i].stop_teach = 0;
                        _unitConfig[i].freeze_mode = 0;
                        _unitConfig[i].freeze_status = 0;
                        _unitConfig[i].force_reset = false;
                        _unitConfig[i].new_user_level = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /****************************************************/
        public void RestartAllUnits()
        {
            try
            {
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    // Raises force_reset on every running Shark-II Ethernet unit; other unit types
                    // and stopped units are left alone.
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive) &&
                        (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[i].force_reset = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /****************************************************/
        public void RestartUnit(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Same as RestartAllUnits for one index. Nothing is returned, so the caller
                    // cannot tell whether the request was stored.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[ThreadNr].force_reset = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /****************************************************/
        public void SyncTimeAllUnits()
        {
            try
            {
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    // Raises sync_time on every running Shark-II Ethernet unit; no time value is
                    // passed from here.
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive) &&
                            (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[i].sync_time = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /****************************************************/
        public void SyncTimeUnit(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Single-unit form of SyncTimeAllUnits, with the same type and running checks.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[ThreadNr].sync_time = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        public void ResetMetalCounterAllUnits()
        {
            try
            {
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    // Raises reset_metal_counter on each running Shark-II Ethernet unit.
                    // GetUnitMetalCounter keeps returning whatever metal_counter holds until that
                    // field changes.
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive) &&
                        (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[i].reset_metal_counter = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /******************************************************/
        /* Uitlezen van de configuratie van een Shark-II.     */
        /* Geeft aan of het proces gestart kon worden         */
        /******************************************************/
        public bool StartConfigRead(int ThreadNr)
        {
            bool retValue = false;

            try
            {

                /* Alleen met een Shark-II is configuratie uitlezen mogelijk */
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        // The position is set to 0 before readConfig is raised. SaveConfiguration
                        // refuses to save until configPos reaches 0x008400, and GetConfigPos
                        // reports the value in between.
                        _unitConfig[ThreadNr].configPos = 0;
                        _unitConfig[ThreadNr].readConfig = true;
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /******************************************************/
        public enum Shark2Report
        {
            /// <summary>
            /// Selects the flag StartDownloadReport raises: rptMetal sets StartDownloadMetal, and
            /// rptEvent sets StartDownloadEvent.
            /// </summary>
            rptMetal,
            rptEvent,
        }
        public bool StartDownloadReport(int ThreadNr, String Filename, Shark2Report reportType)
        {
            bool retValue = false;

            try
            {
                /* Alleen met een Shark-II is een rapport downloaden mogelijk */
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        // The file name is stored before either flag is raised, so it is in place
                        // once a flag is set. Both report types share ReportFilename, so starting
                        // one replaces the other's name.
                        _unitConfig[ThreadNr].ReportFilename = Filename;
                        // A reportType outside the two named values raises no flag but still
                        // stores the name and returns true.
                        switch (reportType)
                        {
                            case Shark2Report.rptMetal:
                                _unitConfig[ThreadNr].StartDownloadMetal = true;
                                break;
                            case Shark2Report.rptEvent:
                                _unitConfig[ThreadNr].StartDownloadEvent = true;
                                break;
                        }
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;

        }

        /***********************************************************************************/
        /* Get uniqueID from unit                                                          */
        /***********************************************************************************/

        public long GetUniqueID(int ThreadNr)
        {
            long retValue = 0;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        // uid of a running Shark-II Ethernet unit, and 0, not -1, in every other
                        // case.
                        retValue = _unitConfig[ThreadNr].uid;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*********************************************************************/
        public int GetConfigPos(int ThreadNr)
        {
            try
            {
                // 0 is returned for a bad index, a stopped unit or a non-Shark-II type.
                // StartConfigRead also sets 0, so 0 alone does not show whether a read has begun.
                int retValue = 0;

                /* Alleen met een Shark-II is een configuratiepositie beschikbaar */
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        // The value last left in configPos; StartConfigWrite sets -1 there.
                        retValue = _unitConfig[ThreadNr].configPos;
                    }
                }
                return retValue;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*********************************************************************/
        /* Opslaan van de configuratie                                       */
        /* We schrijven een binair bestand                                   */
        /* Bij het lezen van de configuratie staat in config_data,           */
        /* - een file id aan het begin,                                      */
        /* - daarna de inhoud van de configuratie file vanaf adres 0         */
        /* - gevolgd door een 16-bits 0-value.                               */
        /* We schrijven een bestand in exact dezelfde vorm en voegen de      */
        /* crc bytes toe aan het bestand.                                    */
        /*********************************************************************/
        public bool SaveConfiguration(int ThreadNr, string filename, string unitText)
        {
            bool retValue = false;
            try
            {
                /* Alleen met een Shark-II is configuratie opslaan mogelijk */
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Saving needs configPos at or above 0x008400 (33 * 1024 = 33792), the count
                    // written below and copied by StartConfigWrite. Below that, no file is created
                    // and false is returned.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) && (_unitConfig[ThreadNr].configPos >= 0x008400))
                    {

                        // FileMode.Create makes a new file or truncates an existing file of the
                        // same name.
                        using (FileStream fstream = new FileStream(filename, FileMode.Create))
                        {
                            using (BinaryWriter writer = new BinaryWriter(fstream))
                            {
                                /* Schrijf tot eind van de configuratie */
                                for (int i = 0; i < 0x008400; i++)
                                {
                                    // Writes the first 0x008400 entries of configData in order,
                                    // each through the BinaryWriter overload for the element type.
                                    writer.Write(_unitConfig[ThreadNr].configData[i]);
                                }
                                /* Schrijf de checksum bytes weg, berekend via Crc16 class */
                                Crc16 crc = new Crc16();
                                // The checksum is computed over the whole configData array handed
                                // to ComputeChecksum, whatever its length, not only over the
                                // entries written above.
                                ushort crc_ok = crc.ComputeChecksum(_unitConfig[ThreadNr].configData);
                                // The ushort is written as two little-endian bytes right after the
                                // data.
                                writer.Write(crc_ok);
                                // DateTime.Now.Ticks at save time, written as an eight-byte long
                                // after the checksum.
                                long writeTime = DateTime.Now.Ticks;
                                writer.Write(writeTime);
                                /* Schrijf de eventuele omtext, gebruik string functionaliteit van writer */
                                writer.Write(unitText);
                                writer.Close();
                                // True only after every part of the file has been written.
                                retValue = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************/
        public void ResetMetalCounter(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Single-unit form of ResetMetalCounterAllUnits, with the same Shark-II
                    // Ethernet restriction.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[ThreadNr].reset_metal_counter = true;
                    }
                }

            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        public void ResetProductCounterAllUnits()
        {
            try
            {
                // Covers only Shark-II Ethernet units; the WS types that ResetProductCounter
                // accepts are skipped here.
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive)
                        && (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET))
                    {
                        _unitConfig[i].reset_product_counter = true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        public void ResetProductCounter(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // Accepted types are Shark-II Ethernet plus the WS5500, WSTKC60, WS5500_KG
                        // and WS5900 Ethernet types; a running unit of any other type is ignored
                        // without notice.
                        if ((_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) || (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET) || (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_WSTKC60_ETHERNET) || (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET) || (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET))
                        {
                            _unitConfig[ThreadNr].reset_product_counter = true;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        public void ResetMaxBatchSizeAllUnits()
        {
            try
            {

                for (int i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        // Only the four WS types get a new max_batch_size; Shark-II units are not
                        // touched.
                        if ((_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET) || (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WSTKC60_ETHERNET) || (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET) || (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET))
                        {
                            // The value comes from the application settings: MaxBatchSizeCW when
                            // AutoBatchByCountCW is on, otherwise 0.
                            _unitConfig[i].max_batch_size = (SharkNet2cs.Properties.Settings.Default.AutoBatchByCountCW) ? SharkNet2cs.Properties.Settings.Default.MaxBatchSizeCW : 0;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        public void ResetMaxBatchTimeAllUnits()
        {
            try
            {
                for (int i = 0; i < MAX_UNITS; i++)
                {
                    if ((_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                    {
                        // Same rule as ResetMaxBatchSizeAllUnits, but for max_batch_time:
                        // MaxBatchTimeCW when AutoBatchByTimeCW is on, otherwise 0.
                        if ((_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET) || (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WSTKC60_ETHERNET) || (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WS5500_KG_ETHERNET) || (_unitConfig[i].unitType == UnitConfiguration.UNIT_TYPE_WS5900_ETHERNET))
                        {
                            _unitConfig[i].max_batch_time = (SharkNet2cs.Properties.Settings.Default.AutoBatchByTimeCW) ? SharkNet2cs.Properties.Settings.Default.MaxBatchTimeCW : 0;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /***************************************************************************/
        /* For Shark-II change all units to the same userlevel                     */
        /***************************************************************************/
        public int CheckUserLevelChangeAllUnits(int ThreadNr)
        {
            // -1 means nothing was handed on. Otherwise the result counts the other running units
            // that received the level, and it can be 0.
            int retValue = -1;
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        int user_level = _unitConfig[ThreadNr].user_level;
                        // Acts only when the source has new_user_level 1 and a user_level from 0
                        // to Shark2Protocol.MAX_USER_LEVEL. An out-of-range level leaves
                        // new_user_level at 1, so the same test runs again on the next call.
                        if ((_unitConfig[ThreadNr].new_user_level == 1) && (user_level >= 0) && (user_level <= Shark2Protocol.MAX_USER_LEVEL))
                        {
                            retValue = 0;
                            for (int i = 0; i < MAX_UNITS; i++)
                            {
                                if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                                {
                                    // Each receiver gets the level with new_user_level 2. Example:
                                    // units 0, 2 and 5 running and the call made for 0 gives 2.
                                    _unitConfig[i].user_level = user_level;
                                    _unitConfig[i].new_user_level = 2;
                                    retValue++;
                                }
                            }
                            // The source goes back to 0 after the copy, which ends the hand-off;
                            // its user_level value is kept.
                            _unitConfig[ThreadNr].new_user_level = 0;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }


        public int CheckFreezeAllUnits(int ThreadNr)
        {
            // Same return rule as CheckUserLevelChangeAllUnits: -1 unless the source freeze_status
            // is 2, otherwise the count of receivers. Example: units 0, 1 and 4 running and the
            // call made for 1 gives 2.
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive)
                        && (_unitConfig[ThreadNr].freeze_status == 2))
                    {
                        retValue = 0;
                        for (int i = 0; i < MAX_UNITS; i++)
                        {
                            if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                            {
                                /* syn freeze mode */
                                _unitConfig[i].freeze_mode = _unitConfig[ThreadNr].freeze_mode;
                                // Receivers take the source's freeze_mode with freeze_status 1,
                                // and the source goes to 0 after the loop, so the freeze is copied
                                // once.
                                _unitConfig[i].freeze_status = 1;
                                retValue++;
                            }
                        }
                        _unitConfig[ThreadNr].freeze_status = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }

        public int CheckTeachAllUnits(int ThreadNr)
        {
            // The start and stop checks share retValue, so when both are pending in one call the
            // stop branch runs last and its count is the one returned.
            int retValue = -1;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        /* Check start teach request */
                        if (_unitConfig[ThreadNr].teach_status == 1)
                        {
                            // A start request on the source sets start_teach 1 on each receiver
                            // and clears their teach_status and stop_teach.
                            retValue = 0;
                            for (int i = 0; i < MAX_UNITS; i++)
                            {
                                if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                                {
                                    _unitConfig[i].start_teach = 1;
                                    _unitConfig[i].teach_status = 0;
                                    _unitConfig[i].stop_teach = 0;
                                    retValue++;
                                }
                            }
                            // The source moves to teach_status 2 rather than 0, and the test above
                            // only matches 1, so the start is not sent again on the next call.
                            _unitConfig[ThreadNr].teach_status = 2;
                        }
                        if (_unitConfig[ThreadNr].stop_teach == 1)
                        {
                            retValue = 0;
                            for (int i = 0; i < MAX_UNITS; i++)
                            {
                                if ((i != ThreadNr) && (_unitThreads[i] != null) && (_unitThreads[i].IsAlive))
                                {
                                    // A stop request gives the receivers stop_teach 2 and clears
                                    // their start_teach and teach_status; the source's stop_teach
                                    // then returns to 0.
                                    _unitConfig[i].stop_teach = 2;
                                    _unitConfig[i].teach_status = 0;
                                    _unitConfig[i].start_teach = 0;
                                    retValue++;
                                }
                            }
                            _unitConfig[ThreadNr].stop_teach = 0;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************/
        public void clearParameterChanges(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Drops a pending or received parameter change on one running unit: transfer
                    // off and idx and value -1, which makes CheckActiveParameterChange skip it.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        _unitConfig[ThreadNr].par_menu_transfer = false;
                        _unitConfig[ThreadNr].par_menu_idx = _unitConfig[ThreadNr].par_menu_value = -1;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        public bool setKeyPressed(int ThreadNr, int key)
        {
            bool retValue = false;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Only one key can wait at a time: while keyPressed is nonzero, a new key is
                    // refused with false.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                        (_unitConfig[ThreadNr].keyPressed == 0))
                    {
                        // The key is stored before the event is set, so the woken unit sees it. An
                        // exception is logged and reported as false.
                        _unitConfig[ThreadNr].keyPressed = key;
                        _syncEvents[ThreadNr].NewCommandEvent.Set();
                        retValue = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            return retValue;
        }
        /*****************************************************/
        /* Start de parameter transfer                                               */
        /*****************************************************/
        public bool startParameterTransfer(int ThreadNr, SharkNetIIDataSet paraDataSet)
        {
            bool retValue = false;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Refused while makeParaTransfer is still true from an earlier call, so that
                    // call's arrays are not replaced while the flag stands.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (!_unitConfig[ThreadNr].makeParaTransfer))
                    {
                        // Rows are read in table order into two parallel arrays sized to the row
                        // count, so index i of paraIndex belongs with index i of paraValue. An
                        // empty table gives empty arrays and still raises the flag.
                        int rowCount = paraDataSet.Parameter.Rows.Count;
                        _unitConfig[ThreadNr].paraIndex = new int[rowCount];
                        _unitConfig[ThreadNr].paraValue = new int[rowCount];
                        for (int i = 0; i < rowCount; i++)
                        {
                            // Convert.ToInt32 throws on a DBNull or non-numeric cell. The catch
                            // then returns false with the arrays left partly filled.
                            _unitConfig[ThreadNr].paraIndex[i] = Convert.ToInt32(paraDataSet.Parameter.Rows[i]["ParaIndex"]);
                            _unitConfig[ThreadNr].paraValue[i] = Convert.ToInt32(paraDataSet.Parameter.Rows[i]["ParaValue"]);
                        }
                        // The flag is raised only after both arrays are complete.
                        _unitConfig[ThreadNr].makeParaTransfer = true;
                        retValue = true;
                    }
                }

            }
            catch (Exception ex)
            {
                // Any failure clears the flag when the slot has a configuration and forces false.
                // The exception is logged and not rethrown, so callers only see false.
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if (_unitConfig[ThreadNr] != null)
                    {
                        _unitConfig[ThreadNr].makeParaTransfer = false;
                    }
                }
                retValue = false;
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            return retValue;
        }
        /*****************************************************/
        /* Get info about new entry in SharkNet database     */
        /*****************************************************/
        public bool GetDBStatus(int ThreadNr)
        {
            try
            {
                bool retValue = false;
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // Read-and-clear: the flag is returned and reset, so each new entry is
                        // reported once, and a second call returns false until the flag is set
                        // again.
                        retValue = _unitConfig[ThreadNr].newDBEntry;
                        _unitConfig[ThreadNr].newDBEntry = false;
                    }
                }
                return retValue;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        /* Vul de gewichten-tabel voor de weegbatch          */
        /* "_batchID" voor de gegeven ThreadNr               */
        /*****************************************************/
        public bool FillWeightsDataTableByBatchIndex(int ThreadNr, int _batchID, SharkNet2cs.CWDataSet.ProductWeightsDataTable _weightTable, string _weightFilePath)
        {
            try
            {
                bool retValue = false;
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // Writes the unit index and batch id to the console on every call that
                        // passes the checks.
                        System.Console.WriteLine("ThreadId: " + ThreadNr.ToString() + " BatchiD: " + _batchID);
                        // When Checkweigher.IsBatchExists reports the batch, the table is filled
                        // by Checkweigher.LoadBatches and the method still returns false; only the
                        // wfHandler path sets the result.
                        if (!SharkNet2cs.Checkweigher.IsBatchExists(_batchID))
                        {
                            // The last argument is true here; AppendWeightsDataTableByBatchIndex
                            // calls the same handler method with false.
                            retValue = _unitConfig[ThreadNr].wfHandler.FillWeightsDataTableByBatchIndex(_batchID, _weightTable, _weightFilePath, true);
                        }
                        else
                        {
                            SharkNet2cs.Checkweigher.LoadBatches(_batchID, _weightTable);
                        }
                    }
                }
                return retValue;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /********************************************************/
        public bool FillWeightsDataTableByTopBatchIndex(int ThreadNr, int _batchID, SharkNet2cs.CWDataSet.ProductWeightsDataTable _weightTable, string _weightFilePath)
        {
            try
            {
                bool retValue = false;
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        System.Console.WriteLine("ThreadId: " + ThreadNr.ToString() + " BatchiD: " + _batchID);
                        // Same split as FillWeightsDataTableByBatchIndex, using the Top variants:
                        // Checkweigher.LoadTopBatches, or
                        // wfHandler.FillWeightsDataTableByTopBatchIndex with true.
                        if (!SharkNet2cs.Checkweigher.IsBatchExists(_batchID))
                        {
                            retValue = _unitConfig[ThreadNr].wfHandler.FillWeightsDataTableByTopBatchIndex(_batchID, _weightTable, _weightFilePath, true);
                        }
                        else
                        {
                            SharkNet2cs.Checkweigher.LoadTopBatches(_batchID, _weightTable);
                        }
                    }
                }
                return retValue;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }

        public bool AppendWeightsDataTableByBatchIndex(int ThreadNr, int _batchID, SharkNet2cs.CWDataSet.ProductWeightsDataTable _weightTable, string _weightFilePath)
        {
            try
            {
                bool retValue = false;
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive))
                    {
                        // The console line starts with "AThreadId", not "ThreadId" as in the two
                        // Fill methods.
                        System.Console.WriteLine("AThreadId: " + ThreadNr.ToString() + " BatchiD: " + _batchID);
                        if (!SharkNet2cs.Checkweigher.IsBatchExists(_batchID))
                        {
                            // Same call as FillWeightsDataTableByBatchIndex except for the last
                            // argument false. When the batch exists, LoadBatches is used exactly
                            // as there, with false returned.
                            retValue = _unitConfig[ThreadNr].wfHandler.FillWeightsDataTableByBatchIndex(_batchID, _weightTable, _weightFilePath, false);
                        }
                        else
                        {
                            SharkNet2cs.Checkweigher.LoadBatches(_batchID, _weightTable);
                        }
                    }
                }
                return retValue;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }

        /*****************************************************/
        /* Get log from thread, optimze so read log only      */
        /* when indicated                                     */
        /*****************************************************/
        public System.Collections.Specialized.StringCollection GetThreadLog(int ThreadNr, bool forceRead)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Needs only a configuration, not a running thread. ComLogText is returned
                    // when comLogChanged is set or forceRead is true; otherwise null means no
                    // change, not an empty log.
                    if ((_unitConfig[ThreadNr] != null) && ((_unitConfig[ThreadNr].comLogChanged) || (forceRead)))
                    {
                        // The changed flag is cleared on every returned log, forced reads
                        // included, so each change is reported once.
                        _unitConfig[ThreadNr].comLogChanged = false;
                        return _unitConfig[ThreadNr].ComLogText;
                    }
                    else
                        return null;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        /* Get log from thread, optimze so read log only      */
        /* when indicated                                     */
        /*****************************************************/
        public System.Collections.Specialized.StringCollection GetErrorLog(int ThreadNr, bool forceRead)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Same rule as GetThreadLog, using errorLogChanged and ErrorLogText.
                    if ((_unitConfig[ThreadNr] != null) && ((_unitConfig[ThreadNr].errorLogChanged) || (forceRead)))
                    {
                        _unitConfig[ThreadNr].errorLogChanged = false;
                        return _unitConfig[ThreadNr].ErrorLogText;
                    }
                    else
                        return null;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        /* Check if unit with index ThreadNr is a Shark-I    */
        /* or a checkweigher                                 */
        /*****************************************************/
        public bool isShark1(int ThreadNr)
        {
            try
            {
                bool retValue = false;
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if (_unitConfig[ThreadNr] != null)
                    {
                        // True only for UNIT_TYPE_SHARK1_ETHERNET and UNIT_TYPE_SHARK1_RS485;
                        // every other type, and a slot without a configuration, gives false. The
                        // thread is not checked.
                        retValue =
                            (((_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK1_ETHERNET) || (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK1_RS485)));
                    }
                }
                return retValue;
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }
        /*****************************************************/
        /* ParameterSheet test op aanwezig zijn.             */
        /*****************************************************/
        public bool ParameterSheetReady(int ThreadNr)
        {
            bool retValue = false;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // This method and the parameter-sheet methods after it act only on a running
                    // Shark-II Ethernet unit with a made connection and an open port. Failing any
                    // check gives the method's default: false, -1, String.Empty or
                    // DateTime.MinValue.
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        return _unitConfig[ThreadNr].parameter_sheet_ready;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************/
        /* ParameterSheet reset gereed.                      */
        /*****************************************************/

        public bool ResetParameterSheetReady(int ThreadNr)
        {
            bool retValue = false;

            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Clears parameter_sheet_ready. True says the flag was cleared, and false
                        // that the unit did not pass the checks.
                        _unitConfig[ThreadNr].parameter_sheet_ready = false;
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return retValue;
        }
        /*****************************************************/
        /* ParameterSheet test op setId.                     */
        /*****************************************************/
        public int ParameterSheetSetID(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // parameter_sheet_SetId as stored. ResetParameterSheetSetID puts it back
                        // to -1, the same value returned when the checks fail.
                        return _unitConfig[ThreadNr].parameter_sheet_SetId;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return -1;
        }
        /*****************************************************/
        /* ParameterSheet reset setID.                       */
        /*****************************************************/
        public bool ResetParameterSheetSetID(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Resets the stored set id to -1 and returns true; false means the unit
                        // did not pass the checks.
                        _unitConfig[ThreadNr].parameter_sheet_SetId = -1;
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return false;
        }

        /*****************************************************/
        /* ParameterSheet test op projectnummer.             */
        /*****************************************************/
        public string ParameterSheetProjectNo(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Project number text, or String.Empty when the checks fail.
                        return _unitConfig[ThreadNr].parameter_sheet_project_no;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return String.Empty;
        }
        /*****************************************************/
        /* ParameterSheet test op apparaatnummer.            */
        /*****************************************************/

        public string ParameterSheetDeviceNo(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Device number text, or String.Empty when the checks fail.
                        return _unitConfig[ThreadNr].parameter_sheet_device_no;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return String.Empty;
        }
        /*****************************************************/
        /* ParameterSheet test op StartDateTime.             */
        /*****************************************************/

        public DateTime ParameterSheetStartDateTime(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Stored start time, or DateTime.MinValue when the checks fail.
                        return _unitConfig[ThreadNr].parameter_sheet_StartDateTime;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return DateTime.MinValue;
        }
        /*****************************************************/
        /* ParameterSheet test op EndDateTime.               */
        /*****************************************************/

        public DateTime ParameterSheetEndDateTime(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Stored end time, with the same DateTime.MinValue default as the start
                        // time.
                        return _unitConfig[ThreadNr].parameter_sheet_EndDateTime;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return DateTime.MinValue;
        }
        /*****************************************************/
        /* ParameterSheet setpoint weggeschreven.            */
        /*****************************************************/
        public bool SetParameterSheetSaved(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    if ((_unitThreads[ThreadNr] != null) && (_unitThreads[ThreadNr].IsAlive) &&
                            (_unitConfig[ThreadNr].unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) &&
                            (_sharkUnits[ThreadNr].GetConnectionMade()) && (_sharkUnits[ThreadNr].PortIsOpen()))
                    {
                        // Raises IsParamSheetSave under the same checks; true means the flag was
                        // set.
                        _unitConfig[ThreadNr].IsParamSheetSave = true;
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return false;
        }
        /// <summary>
        /// COM poortnummer van instrument [ThreadNr]
        /// </summary>
        /// <param name="ThreadNr">Instrument</param>
        /// <returns>Tekst die poortnummer bevat</returns>
        public string GetCOMport(int ThreadNr)
        {
            try
            {
                if ((ThreadNr >= 0) && (ThreadNr < MAX_UNITS))
                {
                    // Only checks that a thread entry exists, not that it is alive, so a finished
                    // thread that StopUnit has not cleared still reports its port.
                    if ((_unitThreads[ThreadNr] != null))
                    {
                        // comPort is formatted after "COM": 3 gives "COM3". A slot without a
                        // thread gives String.Empty.
                        return String.Format("COM{0}", _unitConfig[ThreadNr].comPort);
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            return String.Empty;
        }
    } /* Class Coordinator */
}
