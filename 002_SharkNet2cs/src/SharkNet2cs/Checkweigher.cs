/*
 * Decodes the messages of one checkweigher unit, keeps its counters, weight limits and batch
 * state, and hands each weighed product to the unit's weight file handler. ProcessMessage is the
 * entry point: FINE, ECO and ECO_x2 units send W, A and C messages, and other units send single
 * replies that each update one value. A weight message leaves a pending weight in m_WeightCurrent,
 * and AddStatusEntry stores it under the unit's dbLock and then sets it back to -1. The
 * request-string methods build the outgoing queries, and the replies that return through
 * ProcessMessage tick off entries in m_CWParameters until every setting is known.
 */
using System;
using System.Globalization;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Threading;
using SharkUnits;

namespace SharkNet2cs
{
    class Checkweigher
    {
        bool m_IsNewBatch;
        string m_ProductName = "";
        string m_ModelName = "";
        int m_ProductNumber = 1;
        int m_TU2_Mode = 1;
        /// <summary>
        /// Position in the settings query cycle: -1 means no cycle has started, 0 means idle, and 1
        /// to 13 is the stage code of the next query GetAllSettingsTeltek will send.
        /// </summary>
        int m_ParameterRequestStage = -1;
        /// <summary>
        /// While false, each settings reply zeroes its letter in m_CWParameters through
        /// SetCWParameterOK.
        /// </summary>
        bool m_ParameterRequestComplete = true;
        /// <summary>
        /// Maps each settings query letter to its stage code. A reply sets the code to 0, and a
        /// positive code means that setting has not been answered yet.
        /// </summary>
        Dictionary<string, int> m_CWParameters = new Dictionary<string, int>();

        /// <summary>
        /// Sequence count carried into each CWCommand and read back after parsing, so it survives
        /// from one message to the next.
        /// </summary>
        int m_iCWSequenz = 0;
        /// <summary>
        /// Set while A messages are being taken as the start of a new run, and cleared once a
        /// weight is pending.
        /// </summary>
        bool m_WaitForWeight = false;
        /// <summary>
        /// -1 means no weight is pending. Any other value is a weight that AddStatusEntry has not
        /// stored yet.
        /// </summary>
        double m_WeightCurrent = -1;
        int m_Grade = 0;
        int m_iSendMode = 0;
        int m_iMotorStatus = 0;
        int m_BeltSpeed = 0;
        /// <summary>
        /// Product number before the last change. It is -1 until the first weight or status has
        /// been handled, and AddStatusEntry treats that as a new batch.
        /// </summary>
        int m_lastProductNumber = -1;
        int m_ProductRegSize = 0;
        int m_ProductListSize = 0;
        /// <summary>
        /// Index of the batch being written. It stays -1 until the first batch is created or looked
        /// up.
        /// </summary>
        int m_BatchIndexNew = -1;
        int m_BatchNumberNew = -1;
        /// <summary>
        /// Batch number from the last batch-number reply. AddStatusEntry resets it to -1 once a
        /// weight has been stored against it.
        /// </summary>
        int m_NewBatchNumber = -1;
        /// <summary>
        /// Lets GetBatchNumberRequestString send one batch-number query before the first full
        /// sequence has arrived.
        /// </summary>
        bool m_bInitBatchNumber = true;
        DateTime m_batchStartTime = DateTime.Now;
        int m_CounterRequestStage = 0;
        bool m_HasParameterRequestRunning = false;
        int m_ParameterRequestCount = 0;

        double m_WeightAvg = 0.0;
        double m_WeightPass = 0.0;
        double m_WeightTU1 = 0.0;
        double m_WeightTU2 = 0.0;
        double m_WeightTO1 = 0.0;
        double m_WeightTO2 = 0.0;
        double m_WeightTU1_raw = 0.0;
        double m_WeightTO1_raw = 0.0;
        double m_WeightTare = 0.0;
        double m_WeightSumPass = 0.0;
        double m_WeightSumCount = 0.0;
        double m_StdDev = 0.0;

        int m_CountPass = 0;
        int m_CountOver = 0;
        int m_CountUnder = 0;
        int m_CountMetal = 0;
        int m_CountInvalid = 0;
        int m_CountTotal = 0;
        /// <summary>
        /// Rows the file handler accepted for the current batch. AddStatusEntry compares it with
        /// m_CountTotalReceive to decide whether the weight file must be rebuilt.
        /// </summary>
        int m_CountTotalSave = 0;
        int m_CountTotalReceive = 0;
        int m_lastCountTotal = 0;
        bool m_newBatch = false;

        /// <summary>
        /// Batch index last announced to the device. SetBatchIndexTeltek sends a new number only
        /// when this differs from m_BatchIndexNew.
        /// </summary>
        int m_lastSetIndex = -1;
        bool m_InitNewBatch = false;
        bool m_IsRequestBatchNumber = false;
        /// <summary>
        /// Weight file path returned by the previous store. A different path from the handler
        /// forces the rebuild check in AddStatusEntry.
        /// </summary>
        string m_lastWeightFileName = "";
        /// <summary>
        /// In-memory rows of the current batch. The file handler receives it with every entry, and
        /// it is cleared whenever a batch starts or its file is rewritten.
        /// </summary>
        CWDataSet.ProductWeightsDataTable m_weightTable = new CWDataSet.ProductWeightsDataTable();
        UnitConfiguration _uc = null;

        // public attribute...
        public bool ReceiveCWSequenz = false;
        /// <summary>
        /// Last A message taken as the counter baseline, including corrected ones. It is empty when
        /// there is no baseline.
        /// </summary>
        public string LastAMsg = String.Empty;
        /// <summary>
        /// Grade that goes with LastAMsg. -2 means no grade.
        /// </summary>
        public int LastAGrade = -2;

        /// <summary>
        /// The parameter table is filled before the unit configuration is kept, so the first
        /// settings cycle asks for all 13 values.
        /// </summary>
        public Checkweigher(UnitConfiguration uc)
        {
            InitCWParameters();
            _uc = uc;
        }
        /// <summary>
        /// Reads the pass, under and over counters, and for long messages a fourth counter, from
        /// fixed columns of an A message into Arr[0..3]. Arr[4] is never written. The result is the
        /// AND of every parse, and false if Arr has fewer than 5 slots. Callers ignore the result
        /// and rely on the zero-filled array.
        /// </summary>
        bool GetCounterValues(String message, ref int[] Arr)
        {
            int offset_lang = 0;
            bool ret = true;

            if (Arr.Length >= 5)
            {
                // Messages of 64 or more characters put the counters at columns 46, 52, 56 and 60.
                // Messages of 36 to 63 characters drop 24 leading columns, so the three counters
                // sit at 22, 28 and 32.
                if (message.Length >= 64)
                {
                    offset_lang = 0;
                }
                else if (message.Length >= 36)
                {
                    offset_lang = 24;
                }

                ret &= Int32.TryParse(message.Substring(46 - offset_lang, 6), out Arr[0]);
                ret &= Int32.TryParse(message.Substring(52 - offset_lang, 4), out Arr[1]);
                ret &= Int32.TryParse(message.Substring(56 - offset_lang, 4), out Arr[2]);
                if (message.Length >= 64)
                {
                    ret &= Int32.TryParse(message.Substring(60 - offset_lang, 4), out Arr[3]);
                }
                return ret;
            }
            return false;
        }
        /// <summary>
        /// Builds a corrected A message when the counters have risen by more than one since
        /// LastMsg, which means products were counted without their own message. The correction
        /// adds one product to the baseline and returns it, with NextGrade set to that product's
        /// grade. It returns empty when there is nothing to fill in or no baseline and no pending
        /// weight. ProcessMessage calls it in a loop and feeds each result back in as the new
        /// baseline.
        /// </summary>
        public string GenCorrAMsg(int iGrade, String LastMsg, String CurrMsg, ref int NextGrade)
        {
            int[] LastArr = { 0, 0, 0, 0, 0 };
            int[] CurrArr = { 0, 0, 0, 0, 0 };
            // -2 stays the answer whenever no corrected message is produced.
            NextGrade = -2;
            if ((LastMsg == String.Empty) && (m_WeightCurrent == -1))
                return String.Empty;
            if (CurrMsg == String.Empty)
                return String.Empty;
            GetCounterValues(CurrMsg, ref CurrArr);
            // Without a baseline LastArr stays all zeros, so the difference becomes the whole
            // current total.
            if (LastMsg == String.Empty)
            {
                LastMsg = CurrMsg;
            }
            else
            {
                GetCounterValues(LastMsg, ref LastArr);
            }
            int currCountTotal = CurrArr[0] + CurrArr[1] + CurrArr[2];
            int lastCountTotal = LastArr[0] + LastArr[1] + LastArr[2];
            // The difference is taken before the grade adjustment below, so the product that owns
            // the pending weight still counts toward it.
            int diffCountTotal = currCountTotal - lastCountTotal;
            // The product already held in m_WeightCurrent is taken off its category, so only the
            // products without a weight can produce a correction.
            if (iGrade == (int)ClassifyResult.Okay)
                CurrArr[0] -= 1;
            else if (iGrade == (int)ClassifyResult.Under)
                CurrArr[1] -= 1;
            else if (iGrade == (int)ClassifyResult.Over)
                CurrArr[2] -= 1;
            // Example with baseline 10/2/1, current 12/2/1 and iGrade Okay: the difference is 2,
            // and the current pass count becomes 11 after the adjustment. Since 11 > 10, the new
            // counters are 11/2/1 and NextGrade is Okay.
            if (diffCountTotal > 1)
            {
                int[] NewArr = { 0, 0, 0, 0, 0 };
                for (int i = 0; i < 5; i++)
                    NewArr[i] = LastArr[i];
                // Only one category is filled per call, checked in the order pass, under, over.
                // The caller loops until the gap has closed.
                if (CurrArr[0] > LastArr[0])
                {
                    NewArr[0] += 1;
                    NextGrade = (int)ClassifyResult.Okay;
                }
                else if (CurrArr[1] > LastArr[1])
                {
                    NewArr[1] += 1;
                    NextGrade = (int)ClassifyResult.Under;
                }
                else if (CurrArr[2] > LastArr[2])
                {
                    NewArr[2] += 1;
                    NextGrade = (int)ClassifyResult.Over;
                }
                String newRest = "";
                if (CurrMsg.Length >= 64)
                    newRest = NewArr[0].ToString("D6") + NewArr[1].ToString("D4") + NewArr[2].ToString("D4") + NewArr[3].ToString("D4");
                else
                    newRest = NewArr[0].ToString("D6") + NewArr[1].ToString("D4") + NewArr[2].ToString("D4");
                // The header is kept (46 characters for long messages, 22 for short ones), the
                // counters are replaced, and the last character of the current message is
                // appended. The result is 65 characters for a long message and 37 for a short one.
                return CurrMsg.Substring(0, (CurrMsg.Length >= 64) ? 46 : 22) + newRest + CurrMsg.Substring(CurrMsg.Length - 1, 1);
            }
            return String.Empty;
        }
        /// <summary>
        /// Estimates a weight for a product that was counted but never weighed, by finding which
        /// counter rose from LastMsg to CurrMsg and deriving the value from CurrMsg's fields.
        /// Nothing happens without a baseline, when a weight is already pending, or when the
        /// current total is 0.
        /// </summary>
        public void CheckACmd(String LastMsg, String CurrMsg)
        {
            int[] LastArr = { 0, 0, 0, 0, 0 };
            int[] CurrArr = { 0, 0, 0, 0, 0 };
            int iTotal = 0;
            if (LastMsg == String.Empty)
                return;
            GetCounterValues(CurrMsg, ref CurrArr);
            iTotal = CurrArr[0] + CurrArr[1] + CurrArr[2];
            if ((LastMsg != CurrMsg) && (m_WeightCurrent == -1) && (iTotal > 0))
            {
                GetCounterValues(LastMsg, ref LastArr);
                double dw, dw_tu1, dw_to1;
                if (CurrArr[0] > LastArr[0])
                {
                    // A pass product takes the field at columns 4 to 9, scaled to the unit.
                    double.TryParse(CurrMsg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out dw);
                    m_WeightCurrent = ScaleWeight(dw);
                    m_Grade = (int)ClassifyResult.Okay;
                }
                else if (CurrArr[1] > LastArr[1])
                {
                    double.TryParse(CurrMsg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out dw);
                    double.TryParse(CurrMsg.Substring(10, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out dw_tu1);
                    // An under product is placed 0.5 below the field at 4 minus the field at 10.
                    // Example: 100.0 and 2.0 on a FINE unit with factor 1 give 98.0, and 97.5
                    // after the offset.
                    m_WeightCurrent = ScaleWeight(dw - dw_tu1);
                    m_WeightCurrent -= 0.5;
                    m_Grade = (int)ClassifyResult.Under;
                }
                else if (CurrArr[2] > LastArr[2])
                {
                    double.TryParse(CurrMsg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out dw);
                    // An over product is placed 0.5 above the sum of the field at 4 and the field
                    // at column 22, or column 16 in a short message.
                    double.TryParse(CurrMsg.Substring((CurrMsg.Length >= 64) ? 22 : 16, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out dw_to1);
                    m_WeightCurrent = ScaleWeight(dw + dw_to1);
                    m_WeightCurrent += 0.5;
                    m_Grade = (int)ClassifyResult.Over;
                }
            }
        }
        /// <summary>
        /// Logs a command that failed with the line endings and outer whitespace removed. An empty
        /// command writes nothing.
        /// </summary>
        public void LogCommandFault(String failed_cmd, UnitConfiguration _uc, String ExtStr = "")
        {
            if (failed_cmd != String.Empty)
            {
                string cmd = failed_cmd.TrimEnd('\r', '\n').TrimEnd('\r', '\n').Trim();
                Global.LogExceptionToFile("LogCommandFault(): " + ExtStr + " Command faulted - << " + cmd, _uc.sharkNetNr);
            }
        }
        /// <summary>
        /// Parses one incoming message and applies it to this unit's state, returning the parsed
        /// message type. FINE, ECO and ECO_x2 units use SplitMessageFine, and all other unit types
        /// use SplitMessageTeltek. A message that fails to parse only yields the thread. After a
        /// successful parse, a negative unit status is reset to NO_FAULT.
        /// </summary>
        public int ProcessMessage(String msg)
        {
            CWCommand sCmd = new CWCommand();
            sCmd.SeqCount = m_iCWSequenz;
            sCmd.IsRequestBatchNumber = m_IsRequestBatchNumber;
            if ((_uc.unitType == (int)UnitTypes.FINE) || (_uc.unitType == (int)UnitTypes.ECO) || (_uc.unitType == (int)UnitTypes.ECO_x2))
            {
                if (sCmd.SplitMessageFine(msg, _uc))
                {
                    if (_uc.status < 0)
                        _uc.status = (int)DOLError.NO_FAULT;
                    switch (sCmd.msgType)
                    {
                        case (int)CWCmdType.MSG_W: AddWeightEntry(sCmd); break;
                        case (int)CWCmdType.MSG_A:
                            {
                                // With FineCWAdjust on, gaps in the A counters are filled with
                                // estimated weights before the real message is stored. With it
                                // off, the baseline is dropped and every A message is stored as it
                                // is.
                                if (Properties.Settings.Default.FineCWAdjust)
                                {
                                    // The real pending weight and grade are saved here because
                                    // each corrected message in the loop overwrites them.
                                    double dblCurWeightSave = m_WeightCurrent;
                                    int iGradeSave = m_Grade;
                                    int[] Arr = { 0, 0, 0, 0, 0 };
                                    int NextGrade = -2;
                                    String aMsgCorr = String.Empty;
                                    bool lChanges = false;
                                    GetCounterValues(msg, ref Arr);
                                    int iTotal = Arr[0] + Arr[1] + Arr[2] + Arr[3] + Arr[4];
                                    // A missing batch, a product change, a zero total, a counter
                                    // drop or an active wait all mean a new run, so the baseline
                                    // is dropped. Gaps can then only be filled against an empty
                                    // baseline, and only when a weight is pending.
                                    if ((m_BatchIndexNew < 0) || (m_lastProductNumber < 0)
                                        || (m_ProductNumber != m_lastProductNumber) || (m_CountTotal == 0) || (m_CountTotal > iTotal) || m_WaitForWeight)
                                    {
                                        LastAMsg = String.Empty;
                                        LastAGrade = -2;
                                        m_WaitForWeight = true;
                                    }
                                    if (m_WeightCurrent != -1)
                                        m_WaitForWeight = false;
                                    {
                                        // Each pass stores one estimated product: the corrected
                                        // message is parsed into sCmd, CheckACmd estimates its
                                        // weight against the real message, the grade comes from
                                        // GenCorrAMsg, and AddStatusEntry stores it. Stopping when
                                        // the correction equals the baseline keeps a repeated
                                        // result from looping forever.
                                        do
                                        {
                                            aMsgCorr = GenCorrAMsg(iGradeSave, LastAMsg, msg, ref NextGrade);
                                            if (aMsgCorr != String.Empty)
                                            {
                                                lChanges = true;
                                                sCmd.SplitMessageFine(aMsgCorr, _uc);
                                                m_WeightCurrent = -1;
                                                CheckACmd(aMsgCorr, msg);
                                                m_Grade = NextGrade;
                                                AddStatusEntry(sCmd);
                                                m_lastProductNumber = m_ProductNumber;
                                                m_ProductNumber = sCmd.prodNr;
                                                if (LastAMsg == aMsgCorr)
                                                {
                                                    break;
                                                }
                                                LastAMsg = aMsgCorr;
                                                LastAGrade = NextGrade;
                                            }
                                        }
                                        while (aMsgCorr != String.Empty);
                                        // After corrections, sCmd, the weight and the grade are
                                        // put back to the real message, so the AddStatusEntry
                                        // below stores the real product.
                                        if (lChanges)
                                        {
                                            sCmd.SplitMessageFine(msg, _uc);
                                            m_WeightCurrent = dblCurWeightSave;
                                            m_Grade = iGradeSave;
                                            lChanges = false;
                                        }
                                    }
                                    // If no real weight is pending, this estimates one from the
                                    // step between the last baseline and this message.
                                    CheckACmd(LastAMsg, msg);
                                    LastAMsg = msg;
                                    LastAGrade = m_Grade;
                                }
                                else
                                {
                                    LastAMsg = String.Empty;
                                    LastAGrade = -2;
                                }
                                AddStatusEntry(sCmd);
                                break;
                            }
                        case (int)CWCmdType.MSG_C: AddNameEntry(sCmd); break;
                        default: break;
                    }
                }
                else
                {
                    Thread.Sleep(0); // Hibernate Thread
                }
            }
            else
            {
                // The Teltek parser receives this object as well as the configuration.
                if (sCmd.SplitMessageTeltek(msg, _uc, this))
                {
                    if (_uc.status < 0)
                        _uc.status = (int)DOLError.NO_FAULT;
                    switch (sCmd.msgType)
                    {
                        case (int)CWCmdType.MSG_MODEL: m_ModelName = sCmd.modelName; break;
                        // Each weight reply counts as one received product and is stored right
                        // away with its grade added to the local counters.
                        case (int)CWCmdType.MSG_WEIGHT: m_CountTotalReceive++; AddWeightEntry(sCmd); SetWeightCounter(m_Grade); AddStatusEntry(sCmd); m_lastProductNumber = m_ProductNumber; break;
                        case (int)CWCmdType.MSG_SEND_MODE: m_iSendMode = sCmd.send_mode; break;
                        case (int)CWCmdType.MSG_MOTOR_STATUS: m_iMotorStatus = sCmd.motor_status; break;
                        // TO1 and TU1 are kept as the pass weight plus or minus the raw offsets,
                        // so a new pass weight moves every limit. Example: pass 100 and TU1 offset
                        // 2 give TU1 98, and TU2 96 in mode 1 or 98 in mode 0.
                        case (int)CWCmdType.MSG_PASS_WEIGHT: m_WeightPass = sCmd.Weights[0];
                            m_WeightTO1 = m_WeightPass + m_WeightTO1_raw;
                            m_WeightTO2 = m_WeightTO1;
                            m_WeightTU1 = m_WeightPass - m_WeightTU1_raw;
                            m_WeightTU2 = ((m_TU2_Mode == 0) ? m_WeightTU1 : (m_WeightPass - 2.0 * m_WeightTU1_raw));
                            if (!m_ParameterRequestComplete) SetCWParameterOK("G");
                            break;
                        case (int)CWCmdType.MSG_TARE_WEIGHT: m_WeightTare = sCmd.Weights[6];
                            if (!m_ParameterRequestComplete) SetCWParameterOK("H");
                            break;
                        case (int)CWCmdType.MSG_TO1: m_WeightTO1_raw = sCmd.Weights[3];
                            m_WeightTO1 = m_WeightPass + sCmd.Weights[3];
                            m_WeightTO2 = m_WeightTO1;
                            if (!m_ParameterRequestComplete) SetCWParameterOK("I");
                            break;
                        case (int)CWCmdType.MSG_TU1: m_WeightTU1_raw = sCmd.Weights[1];
                            m_WeightTU1 = m_WeightPass - sCmd.Weights[1];
                            m_WeightTU2 = ((m_TU2_Mode == 0) ? m_WeightTU1 : (m_WeightPass - 2.0 * sCmd.Weights[1]));
                            if (!m_ParameterRequestComplete) SetCWParameterOK("J");
                            break;
                        case (int)CWCmdType.MSG_TU2_MODE: m_TU2_Mode = sCmd.tu2_mode;
                            m_WeightTU2 = ((m_TU2_Mode == 0) ? m_WeightTU1 : (m_WeightPass - 2.0 * m_WeightTU1_raw));
                            if (!m_ParameterRequestComplete) SetCWParameterOK("K");
                            break;
                        case (int)CWCmdType.MSG_BELT_SPEED: m_BeltSpeed = sCmd.belt_speed; break;
                        // Each counter reply rebuilds the total from the five counters. A total
                        // lower than before means the device has reset, so a new batch is started.
                        case (int)CWCmdType.MSG_UNDERCNT: m_CountUnder = sCmd.Counts[1];
                            m_lastCountTotal = m_CountTotal;
                            m_CountTotal = m_CountPass + m_CountUnder + m_CountOver + m_CountInvalid + m_CountMetal;
                            if (m_CountTotal < m_lastCountTotal) { Global.LogExceptionToFile("(11) Start New Batch.", _uc.sharkNetNr); StartNewBatch(); };
                            if (!m_ParameterRequestComplete) SetCWParameterOK("O");
                            break;
                        case (int)CWCmdType.MSG_OVERCNT: m_CountOver = sCmd.Counts[2];
                            m_lastCountTotal = m_CountTotal;
                            m_CountTotal = m_CountPass + m_CountUnder + m_CountOver + m_CountInvalid + m_CountMetal;
                            if (m_CountTotal < m_lastCountTotal) { Global.LogExceptionToFile("(12) Start New Batch.", _uc.sharkNetNr); StartNewBatch(); };
                            if (!m_ParameterRequestComplete) SetCWParameterOK("P");
                            break;
                        case (int)CWCmdType.MSG_PASSCNT: m_CountPass = sCmd.Counts[0];
                            m_lastCountTotal = m_CountTotal;
                            m_CountTotal = m_CountPass + m_CountUnder + m_CountOver + m_CountInvalid + m_CountMetal;
                            if (m_CountTotal < m_lastCountTotal) { Global.LogExceptionToFile("(13) Start New Batch.", _uc.sharkNetNr); StartNewBatch(); };
                            if (!m_ParameterRequestComplete) SetCWParameterOK("Q");
                            break;
                        case (int)CWCmdType.MSG_INVALIDCNT: m_CountInvalid = sCmd.Counts[3];
                            m_CountMetal = 0;
                            m_lastCountTotal = m_CountTotal;
                            m_CountTotal = m_CountPass + m_CountUnder + m_CountOver + m_CountInvalid + m_CountMetal;
                            if (m_CountTotal < m_lastCountTotal) { Global.LogExceptionToFile("(14) Start New Batch.", _uc.sharkNetNr); StartNewBatch(); };
                            if (!m_ParameterRequestComplete) SetCWParameterOK("S");
                            break;
                        // When the settings cycle has gone idle with answers still missing, the
                        // acknowledgement restarts it at the first missing setting and counts one
                        // more round.
                        case (int)CWCmdType.MSG_ACK: if (!m_ParameterRequestComplete) SetCWParameterOK("T");
                            if (!IsCWParametersOK() && (m_ParameterRequestStage == 0) && !m_ParameterRequestComplete) { m_ParameterRequestCount++; m_ParameterRequestStage = GetNextCWParameters(); };
                            // A product change while idle sets the stage to -1, so the full
                            // settings cycle starts again below for the new product.
                            if ((m_ProductNumber != sCmd.prodNr) && (m_ParameterRequestStage == 0))
                                m_ParameterRequestStage = -1;
                            m_ProductNumber = sCmd.prodNr;
                            if (m_ParameterRequestStage < 0)
                            {
                                InitCWParameters();
                                m_ParameterRequestStage = 1;
                            }
                            break;
                        case (int)CWCmdType.MSG_PRODNAME: m_ProductName = sCmd.prodName; m_IsNewBatch = true; if (!m_ParameterRequestComplete) SetCWParameterOK("U"); break;
                        case (int)CWCmdType.MSG_AVGWEIGH: m_WeightAvg = sCmd.Weights[5]; if (!m_ParameterRequestComplete) SetCWParameterOK("V"); break;
                        // A standard-deviation reply restarts the settings cycle from the
                        // beginning.
                        case (int)CWCmdType.MSG_STDDEV: m_StdDev = sCmd.Weights[7];
                            InitCWParameters();
                            m_ParameterRequestStage = 1;
                            break;
                        // The settings cycle restarts once as many product items have arrived as
                        // the last list-size reply announced.
                        case (int)CWCmdType.MSG_PRODITEM: _uc.productList.Add(new ProductEntry(sCmd.listNr, sCmd.listName));
                            if (++m_ProductListSize >= m_ProductRegSize)
                            {
                                InitCWParameters();
                                m_ParameterRequestStage = 1;
                            }
                            break;
                        // A list-size reply clears the product list, and the following item
                        // replies refill it.
                        case (int)CWCmdType.MSG_PRODLISTSIZE: m_ProductRegSize = sCmd.listCount;
                            m_ProductListSize = 0;
                            _uc.productList.Clear();
                            break;
                        // A new-batch reply zeroes all counters and sums. The batch file itself is
                        // created with the next stored weight.
                        case (int)CWCmdType.MSG_NEWBATCH: m_CountInvalid = m_CountMetal = m_CountPass = m_CountUnder = m_CountOver = m_CountTotal = 0;
                            m_CountTotalSave = 0;
                            m_CountTotalReceive = 0;
                            ResetCounter();
                            m_WeightSumPass = m_WeightSumCount = 0.0;
                            Global.LogExceptionToFile("(21) Start New Batch.", _uc.sharkNetNr);
                            m_newBatch = true;
                            break;
                        // Compares the device's batch number with the current batch. On a
                        // mismatch, or when a new batch was requested, the counters are cleared
                        // and the number is remembered for AddStatusEntry.
                        case (int)CWCmdType.MSG_BATCHNUMBEROK: m_BatchIndexNew = GetMaxBatchIndex(_uc.sharkNetNr);
                            m_BatchNumberNew = GetBatchNumberByIndex(m_BatchIndexNew);
                            m_lastSetIndex = m_BatchIndexNew;
                            if (m_BatchNumberNew != sCmd.batchNumber || m_InitNewBatch)
                            {
                                // New Batch has been detected...
                                if (m_NewBatchNumber != sCmd.batchNumber)
                                {
                                    Global.LogExceptionToFile("(22) Start New Batch.", _uc.sharkNetNr);
                                }
                                m_NewBatchNumber = sCmd.batchNumber;
                                m_CountInvalid = m_CountMetal = m_CountPass = m_CountUnder = m_CountOver = m_CountTotal = 0;
                                m_CountTotalSave = 0;
                                m_CountTotalReceive = 0;
                                ResetCounter();
                                m_WeightSumPass = m_WeightSumCount = 0.0;
                                m_newBatch = true;
                                m_InitNewBatch = false;
                            }
                            // The batch-number reply counts as a settings answer only when the
                            // cycle has reached its last query or has gone idle.
                            if (!m_ParameterRequestComplete)
                                if ((m_ParameterRequestStage >= 13) || (m_ParameterRequestStage == 0))
                                    SetCWParameterOK("Y");
                            break;
                    }
                }
                else
                {
                    Thread.Sleep(0); // Hibernate Thread
                }
            }
            // Once a message with sequence count 7 has been seen, the flag stays set until a
            // batch-number request clears it.
            if (!ReceiveCWSequenz)
                ReceiveCWSequenz = (sCmd.SeqCount == 7);
            m_iCWSequenz = sCmd.SeqCount;
            m_IsRequestBatchNumber = sCmd.IsRequestBatchNumber;
            return (sCmd.msgType);
        }
        /// <summary>
        /// Adds one product to the counter for its grade. -2 is counted as metal, and any other
        /// value changes nothing.
        /// </summary>
        void SetWeightCounter(int iGrade)
        {
            switch (iGrade)
            {
                case -2: m_CountMetal++; break;
                case (int)ClassifyResult.Invalid: m_CountInvalid++; break;
                case (int)ClassifyResult.Under: m_CountUnder++; break;
                case (int)ClassifyResult.Okay: m_CountPass++; break;
                case (int)ClassifyResult.Over: m_CountOver++; break;
            }
        }
        /// <summary>
        /// Returns the batch-number query once at startup and once after each completed sequence.
        /// The request flag is set so the parser knows the reply is expected. Otherwise it returns
        /// empty.
        /// </summary>
        public string GetBatchNumberRequestString()
        {
            if (ReceiveCWSequenz || m_bInitBatchNumber)
            {
                m_IsRequestBatchNumber = true;
                m_bInitBatchNumber = false;
                ReceiveCWSequenz = false;
                return ("Y?" + '\r' + '\n');
            }
            else
                return String.Empty;
        }
        public string GetAvgWeightRequestString()
        {
            return ("V?" + '\r' + '\n');
        }
        /// <summary>
        /// Marks all 13 settings as unanswered and resets the round count. The codes match the
        /// cases of GetAllSettingsTeltek, so K is 4 and J is 5.
        /// </summary>
        public void InitCWParameters()
        {
            m_ParameterRequestCount = 0;
            m_CWParameters.Clear();
            m_CWParameters.Add("G", 1);
            m_CWParameters.Add("H", 2);
            m_CWParameters.Add("I", 3);
            m_CWParameters.Add("K", 4);
            m_CWParameters.Add("J", 5);
            m_CWParameters.Add("O", 6);
            m_CWParameters.Add("P", 7);
            m_CWParameters.Add("Q", 8);
            m_CWParameters.Add("S", 9);
            m_CWParameters.Add("T", 10);
            m_CWParameters.Add("U", 11);
            m_CWParameters.Add("V", 12);
            m_CWParameters.Add("Y", 13);
        }
        public int GetNextCWParameters(String CurrentCommand = "")
        {
            if (!IsCWParametersOK())
            {
                Boolean iGetNext = (CurrentCommand == String.Empty);
                foreach (String name in m_CWParameters.Keys)
                {
                    if (iGetNext)
                    {
                        int iCode = m_CWParameters[name];
                        if (iCode != 0)
                            return iCode;
                    }
                    if (CurrentCommand == name)
                        iGetNext = true;
                }
            }
            return 0;
        }
        /// <summary>
        /// Marks one setting as answered. A letter that is not in the table is added with code 0.
        /// </summary>
        public void SetCWParameterOK(String CurrentCommand)
        {
            m_CWParameters[CurrentCommand] = 0;
        }
        public Boolean IsCWParametersOK()
        {
            foreach (String name in m_CWParameters.Keys)
            {
                if (m_CWParameters[name] > 0)
                    return false;
            }
            return true;
        }
        /// <summary>
        /// Returns one settings query per call and moves the stage to the next unanswered setting.
        /// Once the end is reached it returns to 0, and MSG_ACK replies restart from the first
        /// missing setting. Stage 13 asks for the batch number and marks the request so its reply
        /// is accepted.
        /// </summary>
        public string GetAllSettingsTeltek()
        {
            String cmd = "";
            if (m_ParameterRequestStage < 0)
            {
                InitCWParameters();
                m_ParameterRequestStage = 1;
            }
            switch (m_ParameterRequestStage)
            {
                case 1: m_ParameterRequestComplete = false;
                    cmd = ("G?" + '\r' + '\n');
                    m_ParameterRequestStage = 2;
                    m_ParameterRequestStage = GetNextCWParameters("G");
                    break;
                case 2: cmd = ("H?" + '\r' + '\n');
                    m_ParameterRequestStage = 3;
                    m_ParameterRequestStage = GetNextCWParameters("H");
                    break;
                case 3: cmd = ("I?" + '\r' + '\n');
                    m_ParameterRequestStage = 4;
                    m_ParameterRequestStage = GetNextCWParameters("I");
                    break;
                case 4: cmd = ("K?" + '\r' + '\n');
                    m_ParameterRequestStage = 5;
                    m_ParameterRequestStage = GetNextCWParameters("K");
                    break;
                case 5: cmd = ("J?" + '\r' + '\n');
                    m_ParameterRequestStage = 6;
                    m_ParameterRequestStage = GetNextCWParameters("J");
                    break;
                case 6: cmd = ("O?" + '\r' + '\n');
                    m_ParameterRequestStage = 7;
                    m_ParameterRequestStage = GetNextCWParameters("O");
                    break;
                case 7: cmd = ("P?" + '\r' + '\n');
                    m_ParameterRequestStage = 8;
                    m_ParameterRequestStage = GetNextCWParameters("P");
                    break;
                case 8: cmd = ("Q?" + '\r' + '\n');
                    m_ParameterRequestStage = 9;
                    m_ParameterRequestStage = GetNextCWParameters("Q");
                    break;
                case 9: cmd = ("S?" + '\r' + '\n');
                    m_ParameterRequestStage = 10;
                    m_ParameterRequestStage = GetNextCWParameters("S");
                    break;
                case 10: cmd = ("T?" + '\r' + '\n');
                    m_ParameterRequestStage = 11;
                    m_ParameterRequestStage = GetNextCWParameters("T");
                    break;
                case 11: cmd = ("U?" + '\r' + '\n');
                    m_ParameterRequestStage = 12;
                    m_ParameterRequestStage = GetNextCWParameters("U");
                    break;
                case 12: cmd = ("V?" + '\r' + '\n');
                    m_ParameterRequestStage = 13;
                    m_ParameterRequestStage = GetNextCWParameters("V");
                    break;
                case 13: ReceiveCWSequenz = false;
                    m_IsRequestBatchNumber = true;
                    cmd = ("Y?" + '\r' + '\n');
                    m_ParameterRequestStage = 0;
                    m_ParameterRequestStage = GetNextCWParameters("Y");
                    break;
                default: m_ParameterRequestStage = 0;
                    break;
            }
            // When every setting is answered, the cycle ends and m_HasParameterRequestRunning
            // tells AddStatusEntry to apply the new limits to the current batch.
            if (IsCWParametersOK() && !m_ParameterRequestComplete)
            {
                m_ParameterRequestComplete = true;
                m_HasParameterRequestRunning = true;
                m_ParameterRequestCount = 0;
            }
            // After five restarts without all answers the cycle is ended anyway and logged, so it
            // does not retry forever.
            if (m_ParameterRequestCount >= 5)
            {
                // The long time pattern is widened to hundredths of a second for the log
                // timestamp.
                string strfmt = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                String msg = "Error - Could not request all Settings from checkweigher.";
                _uc.LogMessage(String.Format("* {0}: " + msg, DateTime.Now.ToString("yyyy-MM-dd " + strfmt)));
                m_ParameterRequestCount = 0;
                m_ParameterRequestComplete = true;
                m_HasParameterRequestRunning = true;
            }
            return cmd;
        }
        /// <summary>
        /// Steps through the counter and average queries O, P, Q, S and V, one per call, starting
        /// from stage 1. At stage 0 or any other value it returns empty and stays at 0.
        /// </summary>
        public string GetCounterTeltek()
        {
            String cmd = "";
            switch (m_CounterRequestStage)
            {
                case 1: cmd = ("O?" + '\r' + '\n');
                    m_CounterRequestStage = 2;
                    break;
                case 2: cmd = ("P?" + '\r' + '\n');
                    m_CounterRequestStage = 3;
                    break;
                case 3: cmd = ("Q?" + '\r' + '\n');
                    m_CounterRequestStage = 4;
                    break;
                case 4: cmd = ("S?" + '\r' + '\n');
                    m_CounterRequestStage = 5;
                    break;
                case 5: cmd = ("V?" + '\r' + '\n');
                    m_CounterRequestStage = 0;
                    break;
                default: m_CounterRequestStage = 0;
                    break;
            }
            return cmd;
        }
        /// <summary>
        /// Returns a command that sets the device's batch number when the batch index has changed
        /// since the last one sent. Otherwise it returns empty.
        /// </summary>
        public string SetBatchIndexTeltek()
        {
            String cmd = "";
            if (m_lastSetIndex != m_BatchIndexNew)
            {
                cmd = ("Y" + m_BatchNumberNew.ToString() + '\r' + '\n');
                m_lastSetIndex = m_BatchIndexNew;
            }
            return cmd;
        }
        /// <summary>
        /// The request strings frame the product number, padded to at least two digits, and a
        /// command letter between STX and ETX. Example: product 7 gives STX, "07", "R" and ETX.
        /// </summary>
        public string GetRequestString()
        {
            return ((Char)CWOperations.STX + m_ProductNumber.ToString("D2")) + "R" + (Char)CWOperations.ETX;
        }
        public string GetNameRequestString()
        {
            return ((Char)CWOperations.STX + m_ProductNumber.ToString("D2")) + "N" + (Char)CWOperations.ETX;
        }
        public string GetResetString()
        {
            return ((Char)CWOperations.STX + m_ProductNumber.ToString("D2")) + "C" + (Char)CWOperations.ETX;
        }
        public string GetClearString()
        {
            return ((Char)CWOperations.STX + "CLR" + (Char)CWOperations.ETX);
        }
        public bool hasProductChanged()
        {
            return (!(m_lastProductNumber == m_ProductNumber));
        }
        public int GetCountTotal()
        {
            return m_CountTotal;
        }
        /// <summary>
        /// Minutes since the batch started, rounded to the nearest whole minute by Convert.ToInt32,
        /// with halves going to the even number.
        /// </summary>
        public int GetBatchTime()
        {
            return Convert.ToInt32((DateTime.Now - m_batchStartTime).TotalMinutes);
        }
        public void ResetBatchTime()
        {
            m_batchStartTime = DateTime.Now;
        }
        public void InitFromDB()
        {
        }
        public string ProductNameFromDB()
        {
            String ProductName = "";
            return ProductName;
        }
        /// <summary>
        /// A non-empty name from ProductNameFromDB wins and is cut to 12 characters. Otherwise the
        /// command's name is used unless it is blank, in which case the old name is kept.
        /// </summary>
        void AddNameEntry(CWCommand sCmd)
        {
            String sName = ProductNameFromDB();
            if (sName.Length == 0)
            {
                if (sCmd.prodName.Trim().Length != 0)
                {
                    m_ProductName = sCmd.prodName;
                }
            }
            else if (sName.Length > 12)
                m_ProductName = sName.Substring(0, 12);
            else
                m_ProductName = sName;
            m_IsNewBatch = false;
        }
        /// <summary>
        /// Converts a raw weight with the unit's scale factor through decimal arithmetic: FINE uses
        /// the factor, ECO the factor times 1000 and ECO_x2 the factor times 10. Other unit types
        /// keep the raw value. Example: 0.125 with factor 1 on ECO gives 125. Convert.ToDecimal
        /// throws for NaN, infinity and values outside the decimal range.
        /// </summary>
        double ScaleWeight(double weight)
        {
            decimal d1 = Convert.ToDecimal(weight);
            decimal d2 = Convert.ToDecimal(_uc.scale_factor);
            if (_uc.unitType == (int)UnitTypes.FINE)
            {
                d1 *= d2;
            }
            else if (_uc.unitType == (int)UnitTypes.ECO)
            {
                d1 *= d2 * 1000;
            }
            else if (_uc.unitType == (int)UnitTypes.ECO_x2)
            {
                d1 *= d2 * 10;
            }
            return Convert.ToDouble(d1);
        }
        /// <summary>
        /// Makes the weight pending with its grade. Pass weights are added to the running sum used
        /// for the average, and FINE-type units also take their product number from the message.
        /// </summary>
        void AddWeightEntry(CWCommand sCmd)
        {
            m_WeightCurrent = ScaleWeight(sCmd.Weights[0]);
            m_Grade = sCmd.grade;
            if ((_uc.unitType == (int)UnitTypes.FINE) || (_uc.unitType == (int)UnitTypes.ECO) || (_uc.unitType == (int)UnitTypes.ECO_x2))
            {
                m_lastProductNumber = m_ProductNumber;
                m_ProductNumber = sCmd.prodNr;
            }
            if (m_Grade == (int)ClassifyResult.Okay)
            {
                m_WeightSumPass += m_WeightCurrent;
                m_WeightSumCount += 1;
            }
        }
        /// <summary>
        /// Only resets the save bookkeeping and the average sums and sets m_newBatch. The counters
        /// stay as they are, and the batch is created by the next AddStatusEntry that stores a
        /// weight.
        /// </summary>
        void StartNewBatch()
        {
            m_newBatch = true;
            m_CountTotalSave = 0;
            m_CountTotalReceive = 0;
            m_WeightSumPass = m_WeightSumCount = 0.0;
        }
        int GetMaxBatchNumber(int sharkNetNr)
        {
            return 0;
        }
        /// <summary>
        /// There is no batch database here: a unit's latest batch is the one it writes, and before its first one a
        /// new index is taken; the batch number is the index.
        /// </summary>
        int GetMaxBatchIndex(int sharkNetNr)
        {
            return m_BatchIndexNew >= 0 ? m_BatchIndexNew : WeightFileHandler.NewBatchIndex(_uc.weightFilePath);
        }
        int GetBatchNumberByIndex(int iBatchIndex)
        {
            return iBatchIndex;
        }
        /// <summary>Each batch gets the next free index, so its weights go to a file of its own.</summary>
        bool CreateNewBatch(int iBatchNumber = -1)
        {
            m_BatchIndexNew = WeightFileHandler.NewBatchIndex(_uc.weightFilePath);
            m_BatchNumberNew = GetBatchNumberByIndex(m_BatchIndexNew);
            m_batchStartTime = DateTime.Now;
            m_weightTable.Clear();
            return true;
        }
        /// <summary>-1: no batch database here, so the batch file is never taken as rebuildable from it.</summary>
        public static int GetDBWeightDataCount(int BatchIndex)
        {
            return -1;
        }
        public static int GetCurrentDatabaseCacheSize()
        {
            return 0;
        }
        public static void DeleteBatchFromCache(int BatchIndex)
        {
        }
        public static int GetOldestBatchIndex()
        {
            return 0;
        }
        public static Boolean IsBatchExists(int BatchIndex)
        {
            return (0 == BatchIndex);
        }
        /// <summary>
        /// Removes the oldest batch while the cache is larger than the configured maximum, then
        /// returns the remaining room. Example: a maximum of 100 and a size of 40 return 60.
        /// </summary>
        public static int CheckBatchDataBaseCache()
        {
            int CacheSize = Properties.Settings.Default.CWSQLCacheSizeMax;
            int CurrentCacheSize = 0;
            while ((CurrentCacheSize = GetCurrentDatabaseCacheSize()) > CacheSize)
                DeleteBatchFromCache(GetOldestBatchIndex());
            return (CacheSize - CurrentCacheSize);
        }
        public static void LoadBatches(int BatchIndex, CWDataSet.ProductWeightsDataTable weightTable)
        {
        }
        public static void LoadTopBatches(int BatchIndex, CWDataSet.ProductWeightsDataTable weightTable)
        {
        }
        int UpdateWeightDataInDB(int iBatchIndex, int iProductNumber,
            double dblWeightPass, double dblWeightTU2, double dblWeightTU1, double dblWeightTO1, double dblWeightTO2, double dblWeightTare)
        {
            return 0;
        }
        int UpdateWeightDataInDBByBatchIndex(int iBatchIndex, int iProductNumber,
            double dblWeightPass, double dblWeightTU2, double dblWeightTU1, double dblWeightTO1, double dblWeightTO2, double dblWeightTare)
        {
            return 0;
        }
        void AddWeightDataToDB(int iBatchIndex, int iProductNumber, double dblWeightCurrent, int iGrade,
            double dblWeightPass, double dblWeightTU2, double dblWeightTU1, double dblWeightTO1, double dblWeightTO2, double dblWeightAvg, double dblWeightTare, int iCountPass, int iCountUnder, int iCountOver, int iCountMetal, int iCountInvalid, int iCountTotal)
        {
        }
        /// <summary>
        /// Writes every row of the given table through the file handler, using a fresh empty table
        /// as the handler's working table. Each accepted row adds to m_CountTotalSave.
        /// </summary>
        void AddAllWeightsDataTableEntry(CWDataSet.ProductWeightsDataTable _weightTable)
        {
            CWDataSet.ProductWeightsDataTable ColumnAnzeigenTable = new CWDataSet.ProductWeightsDataTable();
            foreach (CWDataSet.ProductWeightsRow dolWeightTableRow in _weightTable)
            {
                WeightEntry weightEntry = new WeightEntry();
                weightEntry.BatchIndex = dolWeightTableRow.BatchIndex;
                weightEntry.dateTime = dolWeightTableRow.DateTime;
                weightEntry.NumberProduct = dolWeightTableRow.NumberProduct;
                weightEntry.WeightProduct = dolWeightTableRow.WeightProduct;
                weightEntry.GradeProduct = dolWeightTableRow.GradeProduct;
                weightEntry.WeightPass = dolWeightTableRow.WeightPass;
                weightEntry.WeightTU2 = dolWeightTableRow.WeightTU2;
                weightEntry.WeightTU1 = dolWeightTableRow.WeightTU1;
                weightEntry.WeightTO1 = dolWeightTableRow.WeightTO1;
                weightEntry.WeightTO2 = dolWeightTableRow.WeightTO2;
                weightEntry.WeightAvg = dolWeightTableRow.WeightAvg;
                weightEntry.WeightTare = dolWeightTableRow.WeightTare;
                weightEntry.CountPass = dolWeightTableRow.CountPass;
                weightEntry.CountUnder = dolWeightTableRow.CountUnder;
                weightEntry.CountOver = dolWeightTableRow.CountOver;
                weightEntry.CountMetal = dolWeightTableRow.CountMetal;
                weightEntry.CountInvalid = dolWeightTableRow.CountInvalid;
                weightEntry.CountTotal = dolWeightTableRow.CountTotal;
                String LastFilePath = "";
                if (_uc.wfHandler.AddWeightsDataTableEntry(ColumnAnzeigenTable, weightEntry, _uc.weightFilePath, _uc.reportFilePath, ref LastFilePath))
                {
                    m_CountTotalSave++;
                }
            }
        }
        /// <summary>
        /// Brings the counters up to date from a status message and, when a weight is pending,
        /// stores it with the current limits, average and counters. A FINE-type status with
        /// unchanged counters is a duplicate and returns before anything is stored. Everything from
        /// the weight file onwards runs under the unit's dbLock.
        /// </summary>
        void AddStatusEntry(CWCommand sCmd)
        {
            if ((_uc.unitType == (int)UnitTypes.FINE) || (_uc.unitType == (int)UnitTypes.ECO) || (_uc.unitType == (int)UnitTypes.ECO_x2))
            {
                if ((m_CountPass == sCmd.Counts[0]) && (m_CountUnder == sCmd.Counts[1]) && (m_CountOver == sCmd.Counts[2]) && (m_CountMetal == sCmd.Counts[3]))
                {
                    return;
                }
                // FINE-type units report metal in the fourth counter and have no invalid counter.
                m_CountPass = sCmd.Counts[0];
                m_CountUnder = sCmd.Counts[1];
                m_CountOver = sCmd.Counts[2];
                m_CountMetal = sCmd.Counts[3];
                m_CountInvalid = 0;
            }
            m_lastCountTotal = m_CountTotal;
            m_CountTotal = m_CountPass + m_CountUnder + m_CountOver + m_CountInvalid + m_CountMetal;
            _uc.total_counter = m_CountTotal;
            // No batch yet, no previous product, a product change, a zero total or a falling total
            // all start a new batch before this weight is stored.
            if ((m_BatchIndexNew < 0) || (m_lastProductNumber < 0) || (m_ProductNumber != m_lastProductNumber)
                || (m_CountTotal == 0) || (m_CountTotal < m_lastCountTotal))
            { Global.LogExceptionToFile("(AddStatusEntry) Start New Batch.", _uc.sharkNetNr); StartNewBatch(); };
            // Only a pending weight with at least one counted product is stored, so the same
            // weight cannot be written twice.
            if ((m_WeightCurrent >= 0) && (m_CountTotal >= 1))
            {
                lock (_uc.dbLock)
                {
                    if ((_uc.unitType == (int)UnitTypes.FINE) || (_uc.unitType == (int)UnitTypes.ECO) || (_uc.unitType == (int)UnitTypes.ECO_x2))
                    {
                        m_WeightPass = ScaleWeight(sCmd.Weights[0]);
                        m_WeightTU2 = ScaleWeight(sCmd.Weights[2]);
                        // TU1 and TO1 come as offsets from the pass weight, while TU2, TO2 and
                        // tare are absolute values.
                        m_WeightTU1 = m_WeightPass - ScaleWeight(sCmd.Weights[1]);
                        m_WeightTO1 = m_WeightPass + ScaleWeight(sCmd.Weights[3]);
                        m_WeightTO2 = ScaleWeight(sCmd.Weights[4]);
                        m_WeightTare = ScaleWeight(sCmd.Weights[6]);
                        // A product with a negative grade and a zero weight is recorded at the
                        // pass weight.
                        if ((m_Grade < 0) && (m_WeightCurrent == 0))
                            m_WeightCurrent = m_WeightPass;
                    }

                    // Example: a pass sum of 301.5 over 3 products gives an average of 100.5. With
                    // no pass products the average is 0.
                    m_WeightAvg = (m_WeightSumCount >= 1) ? Convert.ToDouble(Convert.ToDecimal(m_WeightSumPass) / Convert.ToDecimal(m_WeightSumCount)) : 0.0;
                    try
                    {
                        if (m_newBatch)
                        {
                            m_newBatch = false;
                            m_IsNewBatch = true;
                            CreateNewBatch(m_NewBatchNumber);
                        }

                        if (m_BatchIndexNew < 0)
                        {
                            m_BatchIndexNew = GetMaxBatchIndex(_uc.sharkNetNr);
                            m_BatchNumberNew = GetBatchNumberByIndex(m_BatchIndexNew);
                            // When the batch number came from the device, the index is marked as
                            // already sent, so SetBatchIndexTeltek does not send it back.
                            if (m_NewBatchNumber != -1)
                            {
                                m_lastSetIndex = m_BatchIndexNew;
                            }
                        }
                        m_NewBatchNumber = -1;
                        try
                        {
                            if (_uc.unitType == (int)UnitTypes.TELTEK)
                            {
                                int Counts = 0;
                                // Settings arrived in mid-batch: the stored rows get the new
                                // limits and the file is deleted and rewritten from the database. Errors here
                                // are swallowed so the entry below is still stored.
                                if (m_HasParameterRequestRunning)
                                {
                                    Counts = UpdateWeightDataInDBByBatchIndex(m_BatchIndexNew, m_ProductNumber, m_WeightPass, m_WeightTU2, m_WeightTU1, m_WeightTO1, m_WeightTO2, m_WeightTare);
                                }
                                // The file is rewritten only when the update reports at least one
                                // changed row.
                                if (Counts > 0)
                                {
                                    m_HasParameterRequestRunning = false;
                                    if (IsBatchExists(m_BatchIndexNew))
                                    {
                                        m_weightTable.Clear();
                                        File.Delete(_uc.wfHandler.GetWeightFileName(_uc.weightFilePath, m_BatchIndexNew, false));
                                        TransferWeightDataFromDBInFile(m_BatchIndexNew);
                                    }
                                }
                            }
                        }
                        catch
                        {
                        }
                        AddWeightDataToDB(m_BatchIndexNew, m_ProductNumber, m_WeightCurrent, m_Grade,
                            m_WeightPass, m_WeightTU2, m_WeightTU1, m_WeightTO1, m_WeightTO2, m_WeightAvg, m_WeightTare,
                            m_CountPass, m_CountUnder, m_CountOver, m_CountMetal, m_CountInvalid, m_CountTotal);

                        WeightEntry weightEntry = new WeightEntry();
                        weightEntry.BatchIndex = m_BatchIndexNew;
                        weightEntry.dateTime = DateTime.Now;
                        weightEntry.NumberProduct = m_ProductNumber;
                        weightEntry.WeightProduct = m_WeightCurrent;
                        weightEntry.GradeProduct = m_Grade;
                        weightEntry.WeightPass = m_WeightPass;
                        weightEntry.WeightTU2 = m_WeightTU2;
                        weightEntry.WeightTU1 = m_WeightTU1;
                        weightEntry.WeightTO1 = m_WeightTO1;
                        weightEntry.WeightTO2 = m_WeightTO2;
                        weightEntry.WeightAvg = m_WeightAvg;
                        weightEntry.WeightTare = m_WeightTare;
                        weightEntry.CountPass = m_CountPass;
                        weightEntry.CountUnder = m_CountUnder;
                        weightEntry.CountOver = m_CountOver;
                        weightEntry.CountMetal = m_CountMetal;
                        weightEntry.CountInvalid = m_CountInvalid;
                        weightEntry.CountTotal = m_CountTotal;
                        String LastFilePath = "";
                        // The handler writes the entry to the weight file and returns in
                        // LastFilePath the file it used. Only accepted entries count as saved.
                        if (_uc.wfHandler.AddWeightsDataTableEntry(m_weightTable, weightEntry, _uc.weightFilePath, _uc.reportFilePath, ref LastFilePath))
                        {
                            m_CountTotalSave++;
                        }
                        _uc.newDBEntry = true;
                        CheckBatchDataBaseCache();

                        if (m_lastWeightFileName == String.Empty)
                            m_lastWeightFileName = LastFilePath;
                        // More products received than saved, or a switch to another file, triggers
                        // a check whether the file can be rebuilt from the stored batch data.
                        if ((m_CountTotalReceive > m_CountTotalSave) || (m_lastWeightFileName != LastFilePath))
                        {
                            m_CountTotalSave = 0;
                            int iNumberDBEntrys = GetDBWeightDataCount(m_BatchIndexNew);
                            // The file is replaced only when the stored row count matches the
                            // number of products received, so a partial copy never overwrites it.
                            if (m_CountTotalReceive == iNumberDBEntrys)
                            {
                                String wFile = _uc.wfHandler.GetWeightFileName(_uc.weightFilePath, m_BatchIndexNew, false);
                                try
                                {
                                    File.Delete(wFile);
                                }
                                catch { }
                                if (!File.Exists(wFile))
                                {
                                    m_weightTable.Clear();
                                    TransferWeightDataFromDBInFile(m_BatchIndexNew);
                                }
                            }
                        }
                        m_lastWeightFileName = LastFilePath;
                    }
                    catch (Exception Ex)
                    {
                        string strfmt = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                        _uc.LogMessage(String.Format("{0}: Unit# {1} AddStatusEntry(): {2}", DateTime.Now.ToString("yyyy-MM-dd " + strfmt), _uc.sharkNetNr, Ex.Message));
                        _uc.threadExMessage = String.Copy(Ex.Message);
                        _uc.sql_errors++;
                    }
                }
                // The weight is released even after an error, so one failed store does not block
                // the products that follow.
                m_WeightCurrent = -1;
            }
            else
            {
                Console.WriteLine("No Saved");
            }
        }
        void ResetCounter()
        {
            m_CountPass = 0;
            m_CountUnder = 0;
            m_CountOver = 0;
            m_CountMetal = 0;
            m_CountInvalid = 0;
        }
        /// <summary>
        /// File.Open with only a mode asks for read and write access with no sharing, so this is
        /// true only when no other handle has the file open. A missing file also returns false.
        /// </summary>
        bool CanOpenFile(string file)
        {
            try
            {
                // Attempt to open the file exclusively.
                using (File.Open(file, FileMode.Open))
                {
                    // If we got this far the file is ready
                    return true;
                }
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Loads the batch's rows into a temporary table, writes them to the weight file, and then
        /// copies them into m_weightTable so the in-memory batch matches the file again.
        /// </summary>
        void TransferWeightDataFromDBInFile(int BatchIndex)
        {
            CWDataSet.ProductWeightsDataTable _weightTable = new CWDataSet.ProductWeightsDataTable();
            LoadBatches(BatchIndex, _weightTable);
            AddAllWeightsDataTableEntry(_weightTable);
            foreach (CWDataSet.ProductWeightsRow tmp in _weightTable)
            {
                m_weightTable.ImportRow(tmp);
            }
        }
    }
}
