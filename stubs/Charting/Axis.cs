// Stand-in for the framework's Charting controls (Mono's copy does not work): axes, labels, grids, strip lines.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public class LabelStyle
    {
        public bool Enabled { get; set; } = true;
        public Font Font { get; set; }
        public double Interval { get; set; }
        public bool TruncatedLabels { get; set; }
        public bool IsStaggered { get; set; }
    }

    public class Grid
    {
        public bool Enabled { get; set; } = true;
        public int LineWidth { get; set; } = 1;
        /// <summary>
        /// Gridlines default to silver in this stub, whereas the library's Grid.LineColor defaults
        /// to black.
        /// </summary>
        public Color LineColor { get; set; } = Color.Silver;
    }

    public class CustomLabel
    {
        public CustomLabel() { }
        public CustomLabel(double fromPosition, double toPosition, string text, int rowIndex, LabelMarkStyle markStyle)
        {
            FromPosition = fromPosition; ToPosition = toPosition; Text = text; RowIndex = rowIndex; LabelMark = markStyle;
        }

        public double FromPosition { get; set; }
        public double ToPosition { get; set; }
        public string Text { get; set; }
        public int RowIndex { get; set; }
        public LabelMarkStyle LabelMark { get; set; }
    }

    public class CustomLabelsCollection : Collection<CustomLabel> { }

    /// <summary>A band (StripWidth &gt; 0) or a line (StripWidth 0) at IntervalOffset, repeated every Interval when Interval &gt; 0.</summary>
    public class StripLine
    {
        public double Interval { get; set; }
        public double IntervalOffset { get; set; }
        public DateTimeIntervalType IntervalType { get; set; }
        public DateTimeIntervalType IntervalOffsetType { get; set; }
        public double StripWidth { get; set; }
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Color BorderColor { get; set; }
        public int BorderWidth { get; set; } = 1;
        public ChartDashStyle BorderDashStyle { get; set; } = ChartDashStyle.Solid;
    }

    public class StripLinesCollection : Collection<StripLine> { }

    public class AxisScaleView
    {
        readonly Axis axis;
        internal AxisScaleView(Axis axis) { this.axis = axis; }
        /// <summary>
        /// ViewMinimum and ViewMaximum always equal the axis Minimum and Maximum here, because this
        /// stub has no zoom or scroll. In the library the scale view can be zoomed to a range
        /// narrower than the axis.
        /// </summary>
        public double ViewMinimum { get { return axis.Minimum; } }
        public double ViewMaximum { get { return axis.Maximum; } }
    }

    public class Axis
    {
        internal ChartArea Area;
        internal bool IsX;
        double minimum = double.NaN, maximum = double.NaN;
        internal double Lo = 0, Hi = 1, Step = 1;            // scale of the last layout; Step in transformed units
        internal List<double> GridValues = new List<double>();
        internal List<KeyValuePair<double, string>> Labels = new List<KeyValuePair<double, string>>();
        Font autoFont;

        internal Axis(ChartArea area, bool isX)
        {
            Area = area; IsX = isX;
            LabelStyle = new LabelStyle(); MajorGrid = new Grid(); ScaleView = new AxisScaleView(this);
            CustomLabels = new CustomLabelsCollection(); StripLines = new StripLinesCollection();
        }

        /// <summary>The set minimum, or the one the last layout computed when not set.</summary>
        public double Minimum { get { return double.IsNaN(minimum) ? Laid().Lo : minimum; } set { minimum = value; } }
        public double Maximum { get { return double.IsNaN(maximum) ? Laid().Hi : maximum; } set { maximum = value; } }
        public double Interval { get; set; }
        public bool IsLogarithmic { get; set; }
        public double LogarithmBase { get; set; } = 10;
        public bool IsStartedFromZero { get; set; } = true;
        public string Title { get; set; } = "";
        public Font TitleFont { get; set; } = new Font("Microsoft Sans Serif", 8);
        public TextOrientation TextOrientation { get; set; }
        public int LabelAutoFitMaxFontSize { get; set; } = 10;
        public int LabelAutoFitMinFontSize { get; set; } = 6;
        public LabelAutoFitStyles LabelAutoFitStyle { get; set; }
        public LabelStyle LabelStyle { get; set; }
        public Grid MajorGrid { get; set; }
        public AxisScaleView ScaleView { get; private set; }
        public CustomLabelsCollection CustomLabels { get; private set; }
        public StripLinesCollection StripLines { get; private set; }

        Axis Laid()
        {
            if (Area.Chart != null) Area.Chart.EnsureLayout();
            return this;
        }

        internal Font LabelFont
        {
            get
            {
                if (LabelStyle.Font != null) return LabelStyle.Font;
                // Auto-fit here only picks one size, 8 clamped between the minimum and maximum
                // auto-fit sizes, and never measures the labels. LabelAutoFitStyle is ignored,
                // whereas the library's auto-fit resizes label fonts to fit the available space.
                float size = Math.Max(LabelAutoFitMinFontSize, Math.Min(8, LabelAutoFitMaxFontSize));
                if (autoFont == null || autoFont.Size != size) autoFont = new Font("Microsoft Sans Serif", size);
                return autoFont;
            }
        }

        internal double T(double v)
        {
            if (!IsLogarithmic) return v;
            return Math.Log(v > 0 ? v : Lo, LogarithmBase);
        }

        double Fraction(double v) { return (T(v) - T(Lo)) / (T(Hi) - T(Lo)); }

        /// <summary>Pixel of the chart control at which the value lies.</summary>
        public double ValueToPixelPosition(double axisValue)
        {
            RectangleF r = Laid().Area.Plot;
            double f = Fraction(axisValue);
            return IsX ? r.Left + f * r.Width : r.Bottom - f * r.Height;
        }

        public double PixelPositionToValue(double position)
        {
            RectangleF r = Laid().Area.Plot;
            double f = IsX ? (position - r.Left) / r.Width : (r.Bottom - position) / r.Height;
            double t = T(Lo) + f * (T(Hi) - T(Lo));
            return IsLogarithmic ? Math.Pow(LogarithmBase, t) : t;
        }

        /// <summary>Position of the value in percent of the chart's width (X) or height (Y).</summary>
        public double ValueToPosition(double axisValue)
        {
            double px = ValueToPixelPosition(axisValue);
            Size s = Area.Chart.ClientSize;
            return px * 100 / Math.Max(1, IsX ? s.Width : s.Height);
        }

        static double Nice(double raw)
        {
            if (!(raw > 0) || double.IsInfinity(raw)) return 1;
            double p = Math.Pow(10, Math.Floor(Math.Log10(raw)));
            double m = raw / p;
            return (m <= 1 ? 1 : m <= 2 ? 2 : m <= 5 ? 5 : 10) * p;
        }

        /// <summary>Sets Lo, Hi and Step from the set values or the series' data, for an axis lengthPx long.</summary>
        internal void ComputeRange(List<Series> series, float lengthPx)
        {
            double a = double.MaxValue, b = double.MinValue, minStep = double.MaxValue;
            bool columns = false;
            foreach (Series s in series)
            {
                columns |= s.ChartType == SeriesChartType.Column || s.ChartType == SeriesChartType.RangeColumn;
                if (IsX)
                {
                    double[] xs = s.XValues();
                    for (int i = 0; i < xs.Length; i++)
                    {
                        a = Math.Min(a, xs[i]); b = Math.Max(b, xs[i]);
                        if (i > 0 && xs[i] != xs[i - 1]) minStep = Math.Min(minStep, Math.Abs(xs[i] - xs[i - 1]));
                    }
                }
                else
                {
                    foreach (DataPoint p in s.Points)
                        foreach (double y in p.YValues)
                            if (!double.IsNaN(y) && (!IsLogarithmic || y > 0)) { a = Math.Min(a, y); b = Math.Max(b, y); }
                }
            }
            if (a > b) { a = IsLogarithmic ? 1 : 0; b = IsLogarithmic ? LogarithmBase : 1; }
            if (IsX && columns) { double half = (minStep == double.MaxValue ? 1 : minStep) / 2; a -= half; b += half; }
            if (!IsX && !IsLogarithmic && IsStartedFromZero) { a = Math.Min(a, 0); b = Math.Max(b, 0); }
            if (!double.IsNaN(minimum)) a = minimum;
            if (!double.IsNaN(maximum)) b = maximum;
            if (IsLogarithmic && !(a > 0)) a = 1;
            if (b <= a) b = IsLogarithmic ? a * LogarithmBase : a + 1;

            double fontH = LabelFont.Height;
            double count = Math.Max(1, IsX ? lengthPx / 80 : lengthPx / (fontH * 1.8));
            if (IsLogarithmic)
            {
                double ta = Math.Floor(Math.Log(a, LogarithmBase) + 1e-9), tb = Math.Ceiling(Math.Log(b, LogarithmBase) - 1e-9);
                Lo = double.IsNaN(minimum) ? Math.Pow(LogarithmBase, ta) : a;
                Hi = double.IsNaN(maximum) ? Math.Pow(LogarithmBase, Math.Max(tb, ta + 1)) : b;
                Step = Interval > 0 ? Interval : Math.Max(1, Math.Ceiling((T(Hi) - T(Lo)) / count));
            }
            else
            {
                Step = Interval > 0 ? Interval : Nice((b - a) / count);
                Lo = double.IsNaN(minimum) && !IsX ? Math.Floor(a / Step + 1e-9) * Step : a;
                Hi = double.IsNaN(maximum) && !IsX ? Math.Ceiling(b / Step - 1e-9) * Step : b;
            }
            MakeTicks(series);
        }

        List<double> Ticks(double step)
        {
            var list = new List<double>();
            double tLo = T(Lo), tHi = T(Hi);
            for (double t = Math.Ceiling(tLo / step - 1e-9) * step; t <= tHi + step * 1e-9 && list.Count < 500; t += step)
                list.Add(IsLogarithmic ? Math.Pow(LogarithmBase, t) : Math.Round(t, 10));
            return list;
        }

        void MakeTicks(List<Series> series)
        {
            GridValues = Ticks(Step);
            Labels.Clear();
            if (CustomLabels.Count > 0)
            {
                foreach (CustomLabel c in CustomLabels)
                    Labels.Add(new KeyValuePair<double, string>((c.FromPosition + c.ToPosition) / 2, c.Text));
                return;
            }
            Series named = IsX ? series.FirstOrDefault(s => s.Points.Any(p => !string.IsNullOrEmpty(p.AxisLabel))) : null;
            if (named != null)
            {
                double[] xs = named.XValues();
                int every = Math.Max(1, (int)Math.Round(LabelStyle.Interval > 0 ? LabelStyle.Interval : 1));
                for (int i = 0; i < xs.Length; i += every)
                    Labels.Add(new KeyValuePair<double, string>(xs[i], named.Points[i].AxisLabel));
                return;
            }
            foreach (double v in LabelStyle.Interval > 0 ? Ticks(LabelStyle.Interval) : GridValues)
                Labels.Add(new KeyValuePair<double, string>(v, v.ToString(IsLogarithmic ? "G6" : "G10")));
        }

        internal float MaxLabelWidth(Graphics g)
        {
            float w = 0;
            foreach (var l in Labels) w = Math.Max(w, g.MeasureString(l.Value ?? "", LabelFont).Width);
            return w;
        }
    }
}
