using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using SharkNet2cs;
using SharkNet2cs.EmailPushService;
using SharkUnits;

namespace Shark2Interface
{
    /// <summary>
    /// Puts the replies of a SHARK-200 unit into its UnitConfiguration; called on the unit's worker
    /// thread for each received frame. Frame readings not fixed by Shark2Command are in Shark2Protocol.
    /// </summary>
    public class Shark2
    {
        public const string ANALYSIS_CSV_HEADER =
            "DateTime;UnitNr;DataPos;RawX;RawY;LPX;LPY;BPX;BPY;DetectM;AdjMicroX;AdjMicroY;AdjFineX;AdjFineY;AdjCoarseX;AdjCoarseY;DigIn;DigOut;Speed;Position";

        private UnitConfiguration _uc;
        private Shark2Command _cmd = new Shark2Command();
        private byte[] _rows = new byte[Shark2Protocol.SCREEN_BYTES_PER_ROW * Shark2Protocol.SCREEN_HEIGHT];
        private int _oldSheetCount;

        public Shark2(UnitConfiguration uc)
        {
            _uc = uc;
        }

        public void ProcessMessage(string msg)
        {
            // SplitMessage fills the 0x0701 text fields only for a line of six fields; null marks a line to skip.
            _cmd.event_text1 = null;
            if (!_cmd.SplitMessage(msg, _uc))
            {
                _uc.parse_errors++;
                return;
            }
            // A run of 0x000A frames is one old parameter sheet; the first other frame ends it.
            if (_cmd.id != 0x000A && _oldSheetCount > 0)
            {
                _oldSheetCount = 0;
                _uc.oldParamSheetData.TransferBuf();
            }

            switch (_cmd.id)
            {
                case 0x0000:
                    _uc.uid = _cmd.unique_id;
                    _uc.sw_version = _cmd.sw_version;
                    _uc.metal_counter = _cmd.value1;
                    _uc.total_counter = _cmd.value2;
                    _uc.status = Shark2Protocol.UnitStatus(_cmd.status);
                    break;
                case 0x0001:    // parameter changed on the unit; Coordinator.CheckActiveParameterChange spreads it
                    _uc.par_menu_idx = _cmd.index;
                    _uc.par_menu_global_nr = _cmd.value2;
                    _uc.par_menu_value = _cmd.value1;
                    break;
                case 0x0004:
                    MetalEvent();
                    break;
                case 0x000A:
                    if (_oldSheetCount++ == 0) _uc.oldParamSheetData.ClearBuf();
                    _uc.oldParamSheetData.AddBuf(_cmd.index, _cmd.value1, _cmd.event_text1, _cmd.event_text2, _oldSheetCount - 1, DateTime.Now, DateTime.Now);
                    break;
                case 0x000B:
                    ScreenRows(_cmd.value1, _cmd.value2, _cmd.value3);
                    break;
                case 0x000D:    // teach started on the unit; Coordinator.CheckTeachAllUnits spreads it
                    _uc.teach_status = 1;
                    _uc.start_teach = 2;
                    break;
                case 0x0012:    // teach stopped on the unit
                    _uc.stop_teach = 1;
                    _uc.start_teach = 0;
                    _uc.teach_status = 0;
                    break;
                case 0x0011:    // freeze mode changed; Coordinator.CheckFreezeAllUnits spreads it
                    _uc.freeze_mode = _cmd.value1;
                    _uc.freeze_status = 2;
                    break;
                case 0x000E:    // product name entered on the unit
                    _uc.current_product_name = _cmd.event_text1;
                    _uc.new_product_name = 1;
                    break;
                case 0x0014:    // password entered on the unit
                    _uc.pw_par_idx = _cmd.index;
                    _uc.pw_par_hash = _cmd.value1;
                    _uc.new_password = 1;
                    break;
                case 0x0104:
                    if (_uc.configPos >= 0 && !_uc.saveConfig && _cmd.value1 >= 0 && (_cmd.value1 + 1) * 64 <= _uc.configData.Length)
                    {
                        Array.Copy(_cmd.config_buffer, 0, _uc.configData, _cmd.value1 * 64, 64);
                        _uc.configPos = (_cmd.value1 + 1) * 64;
                    }
                    break;
                case 0x0200:    // login on the unit: grant the level asked for and spread it (CheckUserLevelChangeAllUnits)
                    bool valid = _cmd.value1 >= 0 && _cmd.value1 <= Shark2Protocol.MAX_USER_LEVEL;
                    _uc.authentication_valid = valid ? 1 : 0;
                    _uc.authentication_name = valid ? Shark2Protocol.LoginName(_cmd.value1) : "";
                    _uc.send_authentication_reply = true;
                    if (valid)
                    {
                        _uc.user_level = _cmd.value1;
                        _uc.new_user_level = 1;
                    }
                    break;
                case 0x0700:
                    _uc.paramSheetData.ClearBuf();
                    _uc.parameter_sheet_StartDateTime = DateTime.Now;
                    break;
                case 0x0701:
                    if (_cmd.event_text1 != null)
                        _uc.paramSheetData.AddBuf(DateTime.Now, _cmd.value3, _cmd.event_text3, _cmd.event_text4, _cmd.value2,
                            _cmd.event_text1, _cmd.event_text2, _uc.sharkNetNr, _uc.orderID);
                    break;
                case 0x0702:
                    _uc.paramSheetData.TransferBuf();
                    _uc.parameter_sheet_EndDateTime = DateTime.Now;
                    _uc.parameter_sheet_SetId = _uc.paramSheetData.SetID;
                    _uc.parameter_sheet_ready = true;
                    break;
                case 0x0703:    // device and project number of the sheet that follows
                    _uc.parameter_sheet_num_device_no = _cmd.value1;
                    _uc.parameter_sheet_num_project_no = _cmd.value2;
                    _uc.parameter_sheet_device_no = _cmd.value1.ToString();
                    _uc.parameter_sheet_project_no = _cmd.value2.ToString();
                    break;
                case 0x0800:
                    WriteAnalysisData(_cmd.ad);
                    break;
                case 0x0900:    // board change: the finished board ran from the previous change to this one
                    if (_cmd.value1 != _uc.board_id)
                    {
                        _uc.board_id_datetime_last_roll = _uc.board_id_datetime_next_roll;
                        _uc.board_id_datetime_next_roll = Shark2Protocol.FromUnitTime(_cmd.value2);
                        _uc.board_id = _cmd.value1;
                        _uc.board_end_detected = 1;
                    }
                    break;
            }
        }

        private void MetalEvent()
        {
            DateTime t = Shark2Protocol.FromUnitTime(_cmd.time);
            _uc.metal_amplitude = _cmd.value1;
            _uc.metal_phase = _cmd.value2;
            _uc.metal_counter = _cmd.value3;
            _uc.exist_metal_counter = _cmd.value3;
            if (_cmd.value4 > 0) _uc.total_counter = _cmd.value4;
            _uc.MetalSignalList.Add(new BasisEmailPushServiceControl.MetalSignal(_uc.sharkNetNr, _cmd.value3, t));
            _uc.newDBEntry = true;
        }

        /// <summary>Draws the decoded rows into screenBMP; a frame that does not decode to whole rows is dropped.</summary>
        private void ScreenRows(int firstRow, int rows, int rleLength)
        {
            int bpr = Shark2Protocol.SCREEN_BYTES_PER_ROW;
            if (firstRow < 0 || rows <= 0 || firstRow + rows > Shark2Protocol.SCREEN_HEIGHT) return;
            if (Shark2Protocol.RleDecode(_cmd.rle_buffer, rleLength, _rows, firstRow * bpr) != rows * bpr) return;

            lock (_uc.bmpLock)
            {
                for (int y = firstRow; y < firstRow + rows; y++)
                    for (int x = 0; x < Shark2Protocol.SCREEN_WIDTH; x++)
                    {
                        bool dark = (_rows[y * bpr + x / 8] & (0x80 >> (x & 7))) != 0;
                        _uc.screenBMP.SetPixel(x, y, dark ? Color.Black : Color.White);
                    }
            }
        }

        /// <summary>
        /// One CSV file per unit and hour under DiagnosticsData, in the layout Shark2Diagnostics reads:
        /// a header line, then 20 ';' fields a sample.
        /// </summary>
        private void WriteAnalysisData(AnalysisData ad)
        {
            try
            {
                DateTime now = DateTime.Now;
                string dir = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "DiagnosticsData";
                if (!Directory.Exists(dir)) Directory.CreateDirectory(dir);
                string file = dir + "\\Unit" + _uc.sharkNetNr.ToString("D3") + "_" + now.ToString("yyyyMMdd_HH") + ".csv";
                bool header = !File.Exists(file);
                using (StreamWriter w = new StreamWriter(file, true))
                {
                    if (header) w.WriteLine(ANALYSIS_CSV_HEADER);
                    w.WriteLine(string.Join(";", new string[] {
                        now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture), ad.unitNr.ToString(), ad.dataPos.ToString(),
                        ad.SignalRawX.ToString(), ad.SignalRawY.ToString(), ad.SignalLowPassX.ToString(), ad.SignalLowPassY.ToString(),
                        ad.SignalBandPassX.ToString(), ad.SignalBandPassY.ToString(), ad.DetectM.ToString(),
                        ad.AdjustMicroX.ToString(), ad.AdjustMicroY.ToString(), ad.AdjustFineX.ToString(), ad.AdjustFineY.ToString(),
                        ad.AdjustCoarseX.ToString(), ad.AdjustCoarseY.ToString(), ad.DigitalInput.ToString(), ad.DigitalOutput.ToString(),
                        ad.Speed_mmps.ToString(), ad.Position_mm.ToString() }));
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex), _uc.sharkNetNr);
            }
        }
    }
}
