/*
 * Carries one analysis record as plain int fields: raw, low-pass and band-pass X/Y signals, a
 * detection value, three levels of X/Y adjustment, digital input and output, speed, position and
 * flags. Shark2Command fills it from message 0x0800.
 */
namespace Shark2Interface
{
    public struct AnalysisData
    {
        public int unitNr;
        public int dataPos;
        public int SignalRawX, SignalRawY;
        public int SignalLowPassX, SignalLowPassY;
        public int SignalBandPassX, SignalBandPassY;
        public int DetectM;
        public int AdjustMicroX, AdjustMicroY;
        public int AdjustFineX, AdjustFineY;
        public int AdjustCoarseX, AdjustCoarseY;
        public int DigitalInput, DigitalOutput;
        public int Speed_mmps, Position_mm;
        public int Flags;
        
        /// <summary>
        /// Sets every field to init_value except Flags, which is always 0. For example, new
        /// AnalysisData(-1) gives -1 everywhere but Flags.
        /// </summary>
        public AnalysisData(int init_value)
        {

            unitNr = init_value; 
            dataPos = init_value;
            SignalRawX = init_value; SignalRawY = init_value;
            SignalLowPassX = init_value; SignalLowPassY = init_value;
            SignalBandPassX = init_value; SignalBandPassY = init_value;
            DetectM = init_value;
            AdjustMicroX = init_value; AdjustMicroY = init_value;
            AdjustFineX = init_value; AdjustFineY = init_value;
            AdjustCoarseX = init_value; AdjustCoarseY = init_value;
            DigitalInput = init_value; DigitalOutput = init_value;
            Speed_mmps  = init_value; Position_mm = init_value;
            Flags = 0;
        }
    }
}
