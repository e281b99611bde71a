/*
 * Converts positions between millimetres, screen pixels and detector pixels. MMtoPixelX and
 * MMtoPixelY scale a millimetre value onto an axis set by SetScreenAxisX or SetScreenAxisY, clamp
 * it, optionally mirror it and add the border, and MMtoScreenPoint applies both to a point.
 * PixelToMM converts a detector point to millimetres using the constructor's values and the
 * application settings.
 */
namespace SharkNet2cs
{
    using System;
    using System.Drawing;

    public class WideXrayPosConverter
    {
        private bool x_flipped;
        private bool y_flipped;
        private int numDetectors = 5;
        private int PixelsPerDetector = 1024;
        private double ScaleX = 0.8;
        private int x_size = 1520;
        private int x_border = 64;
        private int y_size = 800;
        private int y_border = 64;
        private int x_max_mm = 6500;
        private int y_max_mm = 3500;

        /// <summary>
        /// ppd is the pixel width of one detector; nd is the highest detector number that receives
        /// a tank offset in PixelToMM.
        /// </summary>
        public WideXrayPosConverter(double sx, int ppd, int nd)
        {
            ScaleX = sx;
            PixelsPerDetector = ppd;
            numDetectors = nd;
        }

        public void SetScreenAxisX(int sx, int bx, int max_mm, bool flipped)
        {
            x_size = sx;
            x_border = bx;
            x_max_mm = max_mm;
            x_flipped = flipped;
        }

        public void SetScreenAxisY(int sy, int by, int max_mm, bool flipped)
        {
            y_size = sy;
            y_border = by;
            y_max_mm = max_mm;
            y_flipped = flipped;
        }

        public int MMtoPixelX(int mm_x)
        {
            try
            {
                // Integer math truncates: with the defaults, 3250 mm gives 3250 * 1520 / 6500 =
                // 760, plus the 64 border = 824. The value is clamped to 0 .. x_size - 1 before
                // mirroring. A zero x_max_mm throws, and the exception is logged and rethrown.
                int new_x = mm_x * x_size / x_max_mm;
                if (new_x < 0)
                    new_x = 0;
                if (new_x >= x_size)
                    new_x = x_size - 1;
                if (x_flipped)
                    new_x = (x_size - 1) - new_x;
                return new_x + x_border;
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }

        public int MMtoPixelY(int mm_y)
        {
            try
            {
                // Applies the same steps as the X axis, using the Y settings.
                int new_y = mm_y * y_size / y_max_mm;
                if (new_y < 0)
                    new_y = 0;
                if (new_y >= y_size)
                    new_y = y_size - 1;
                if (y_flipped)
                    new_y = (y_size - 1) - new_y;
                return new_y + y_border;
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }

        public Point MMtoScreenPoint(Point p)
        {
            try
            {
                int x = this.MMtoPixelX(p.X);
                int y = this.MMtoPixelY(p.Y);
                return new Point(x, y);
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
        }

        public Point PixelToMM(Point p, int detectorNr)
        {
            double pixelX = p.X;
            double pixelY = p.Y;
            try
            {
                // The orientation setting holds one character per detector, indexed by detectorNr
                // - 1, and '-' mirrors X within the detector. A detectorNr of 0 or beyond the
                // string's end throws; the exception is logged and rethrown.
                if (Properties.Settings.Default.WideXrayDetectorOrientation[detectorNr-1] == '-')
                    pixelX = PixelsPerDetector - 1 - pixelX;

                double b = Math.Atan(409.5 / (Properties.Settings.Default.WideXrayBoardDetectorDistance + Properties.Settings.Default.WideXrayTankBoard));
                // mmFactor is zero at the detector centre: with 1024 pixels, pixel 512 gives
                // tan(0) = 0, leaving 512 * ScaleX.
                double mmFactor = Math.Tan((PixelsPerDetector - 2 * pixelX) / PixelsPerDetector * b) * Properties.Settings.Default.WideXrayBoardDetectorDistance;
                pixelX = (pixelX * ScaleX) + mmFactor;

                // Detector 1, and numbers above numDetectors, get no tank offset; detector n
                // otherwise shifts by (n - 1) tank distances.
                if ((detectorNr > 1) && (detectorNr <= numDetectors))
                {
                    pixelX = pixelX + ((detectorNr - 1) * Properties.Settings.Default.WideXrayTankDistance);
                }

                pixelX -= Properties.Settings.Default.WideXrayBoardOffset;
                if (pixelX < 0)
                {
                    pixelX = 0;
                }

                pixelY = Properties.Settings.Default.WideXrayScaleEncoder * pixelY;
                // Odd detector numbers use the odd pre-trigger distance and even ones the even
                // distance; Y is not clamped.
                if ((detectorNr & 1) == 1)
                {
                    pixelY -= Properties.Settings.Default.WideXrayPreTriggerDistOdd;
                }
                else
                {
                    pixelY -= Properties.Settings.Default.WideXrayPreTriggerDistEven;
                }
                
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                throw;
            }
            // Convert.ToInt32 rounds halves to the even integer, so 2.5 becomes 2 and 3.5 becomes
            // 4.
            return new Point(Convert.ToInt32(pixelX), Convert.ToInt32(pixelY));
        }
    }
}
