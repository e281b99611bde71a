// Stand-in for the framework's Charting controls (Mono's copy does not work): chart areas, their layout and drawing.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>Position in percent of the chart; Auto (the default until a value is set) stacks the areas.</summary>
    public class ElementPosition
    {
        float x, y, width, height;
        public bool Auto { get; set; } = true;
        public float X { get { return x; } set { x = value; Auto = false; } }
        public float Y { get { return y; } set { y = value; Auto = false; } }
        public float Width { get { return width; } set { width = value; Auto = false; } }
        public float Height { get { return height; } set { height = value; Auto = false; } }
    }

    public class ChartArea : ChartNamedElement
    {
        internal RectangleF Outer, Plot;       // pixels of the chart control, from the last layout

        public ChartArea()
        {
            AxisX = new Axis(this, true);
            AxisY = new Axis(this, false);
            Position = new ElementPosition();
        }

        public Axis AxisX { get; private set; }
        public Axis AxisY { get; private set; }
        public ElementPosition Position { get; private set; }
        public string AlignWithChartArea { get; set; }
        public AreaAlignmentOrientations AlignmentOrientation { get; set; } = AreaAlignmentOrientations.Vertical;

        public void RecalculateAxesScale()
        {
            if (Chart == null) return;
            Chart.Changed();
            Chart.EnsureLayout();
        }

        internal List<Series> MySeries()
        {
            return Chart.Series.Where(s => s.ChartArea == Name
                || (string.IsNullOrEmpty(s.ChartArea) && Chart.ChartAreas.Count > 0 && Chart.ChartAreas[0] == this)).ToList();
        }

        static float TextHeight(Graphics g, string text, Font f) { return string.IsNullOrEmpty(text) ? 0 : g.MeasureString(text, f).Height; }

        /// <summary>Plot rectangle inside Outer, leaving room for the labels and titles; scales Y.</summary>
        internal void LayoutOwn(Graphics g)
        {
            float bottom = 4 + (AxisX.LabelStyle.Enabled ? AxisX.LabelFont.GetHeight(g) + 4 : 0) + TextHeight(g, AxisX.Title, AxisX.TitleFont);
            float top = 6, height = Math.Max(1, Outer.Height - top - bottom);
            AxisY.ComputeRange(MySeries(), height);
            float left = 6 + (AxisY.LabelStyle.Enabled ? AxisY.MaxLabelWidth(g) + 4 : 0);
            if (!string.IsNullOrEmpty(AxisY.Title))
                left += AxisY.TextOrientation == TextOrientation.Horizontal
                    ? g.MeasureString(AxisY.Title, AxisY.TitleFont).Width + 2 : TextHeight(g, AxisY.Title, AxisY.TitleFont) + 2;
            Plot = new RectangleF(Outer.X + left, Outer.Y + top, Math.Max(1, Outer.Width - left - 10), height);
        }

        static float Px(double v) { return (float)Math.Max(-100000, Math.Min(100000, v)); }

        static DashStyle Dash(ChartDashStyle s)
        {
            switch (s)
            {
                case ChartDashStyle.Dash: return DashStyle.Dash;
                case ChartDashStyle.DashDot: return DashStyle.DashDot;
                case ChartDashStyle.DashDotDot: return DashStyle.DashDotDot;
                case ChartDashStyle.Dot: return DashStyle.Dot;
                default: return DashStyle.Solid;
            }
        }

        internal void Draw(Graphics g, IList<Color> palette)
        {
            RectangleF r = Plot;
            foreach (Axis ax in new[] { AxisX, AxisY })
            {
                if (ax.MajorGrid.Enabled && ax.MajorGrid.LineWidth > 0)
                    using (var pen = new Pen(ax.MajorGrid.LineColor, ax.MajorGrid.LineWidth))
                        foreach (double v in ax.GridValues) Line(g, pen, ax, v);
                foreach (StripLine s in ax.StripLines) DrawStrip(g, ax, s);
            }

            GraphicsState state = g.Save();
            g.SetClip(RectangleF.Inflate(r, 1, 1));
            foreach (Series s in MySeries())
                DrawSeries(g, s, s.Color.IsEmpty ? palette[Chart.Series.IndexOf(s) % palette.Count] : s.Color);
            g.Restore(state);

            g.DrawLine(Pens.Black, r.Left, r.Top, r.Left, r.Bottom);
            g.DrawLine(Pens.Black, r.Left, r.Bottom, r.Right, r.Bottom);

            var right = new StringFormat { Alignment = StringAlignment.Far, LineAlignment = StringAlignment.Center };
            var center = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Near };
            if (AxisY.LabelStyle.Enabled)
                foreach (var l in AxisY.Labels)
                {
                    double p = AxisY.ValueToPixelPosition(l.Key);
                    if (p >= r.Top - 1 && p <= r.Bottom + 1) g.DrawString(l.Value, AxisY.LabelFont, Brushes.Black, r.Left - 3, (float)p, right);
                }
            float below = r.Bottom + 3;
            if (AxisX.LabelStyle.Enabled)
            {
                foreach (var l in AxisX.Labels)
                {
                    double p = AxisX.ValueToPixelPosition(l.Key);
                    if (p >= r.Left - 1 && p <= r.Right + 1) g.DrawString(l.Value, AxisX.LabelFont, Brushes.Black, (float)p, below, center);
                }
                below += AxisX.LabelFont.GetHeight(g) + 2;
            }
            if (!string.IsNullOrEmpty(AxisX.Title))
                g.DrawString(AxisX.Title, AxisX.TitleFont, Brushes.Black, r.Left + r.Width / 2, below, center);
            if (!string.IsNullOrEmpty(AxisY.Title))
            {
                if (AxisY.TextOrientation == TextOrientation.Horizontal)
                    g.DrawString(AxisY.Title, AxisY.TitleFont, Brushes.Black, Outer.Left + 2, r.Top + r.Height / 2,
                        new StringFormat { LineAlignment = StringAlignment.Center });
                else
                {
                    GraphicsState s = g.Save();
                    g.TranslateTransform(Outer.Left + 2, r.Top + r.Height / 2);
                    g.RotateTransform(-90);
                    g.DrawString(AxisY.Title, AxisY.TitleFont, Brushes.Black, 0, 0, center);
                    g.Restore(s);
                }
            }
            float titleY = r.Top + 2;
            foreach (Title t in Chart.Titles)
                if (t.Visible && !string.IsNullOrEmpty(t.Text) && t.DockedToChartArea == Name)
                {
                    using (var b = new SolidBrush(t.ForeColor)) g.DrawString(t.Text, t.Font, b, r.Left + r.Width / 2, titleY, center);
                    titleY += g.MeasureString(t.Text, t.Font).Height;
                }
        }

        /// <summary>A line across the plot at the axis value (vertical for X, horizontal for Y).</summary>
        void Line(Graphics g, Pen pen, Axis ax, double v)
        {
            float p = Px(ax.ValueToPixelPosition(v));
            if (ax.IsX) { if (p >= Plot.Left - 0.5f && p <= Plot.Right + 0.5f) g.DrawLine(pen, p, Plot.Top, p, Plot.Bottom); }
            else if (p >= Plot.Top - 0.5f && p <= Plot.Bottom + 0.5f) g.DrawLine(pen, Plot.Left, p, Plot.Right, p);
        }

        void DrawStrip(Graphics g, Axis ax, StripLine s)
        {
            var starts = new List<double>();
            if (s.Interval > 0)
            {
                double v = s.IntervalOffset + Math.Ceiling((ax.Minimum - s.IntervalOffset) / s.Interval) * s.Interval;
                for (; v <= ax.Maximum && starts.Count < 1000; v += s.Interval) starts.Add(v);
            }
            else starts.Add(s.IntervalOffset);
            foreach (double v in starts)
            {
                if (s.StripWidth > 0 && !s.BackColor.IsEmpty)
                {
                    float p1 = Px(ax.ValueToPixelPosition(v)), p2 = Px(ax.ValueToPixelPosition(v + s.StripWidth));
                    RectangleF band = ax.IsX
                        ? RectangleF.FromLTRB(Math.Max(Plot.Left, Math.Min(p1, p2)), Plot.Top, Math.Min(Plot.Right, Math.Max(p1, p2)), Plot.Bottom)
                        : RectangleF.FromLTRB(Plot.Left, Math.Max(Plot.Top, Math.Min(p1, p2)), Plot.Right, Math.Min(Plot.Bottom, Math.Max(p1, p2)));
                    if (band.Width > 0 && band.Height > 0)
                        using (var b = new SolidBrush(s.BackColor)) g.FillRectangle(b, band);
                }
                if (!s.BorderColor.IsEmpty && s.BorderWidth > 0)
                    using (var pen = new Pen(s.BorderColor, s.BorderWidth) { DashStyle = Dash(s.BorderDashStyle) })
                    {
                        Line(g, pen, ax, v);
                        if (s.StripWidth > 0) Line(g, pen, ax, v + s.StripWidth);
                    }
            }
        }

        void DrawSeries(Graphics g, Series s, Color color)
        {
            double[] xs = s.XValues();
            if (xs.Length == 0) return;
            if (s.ChartType == SeriesChartType.Column || s.ChartType == SeriesChartType.RangeColumn)
            {
                DrawColumns(g, s, xs, color);
                return;
            }
            var pts = new List<PointF>();
            for (int i = 0; i < xs.Length; i++)
            {
                double y = s.Points[i].YValues.Length > 0 ? s.Points[i].YValues[0] : double.NaN;
                if (!double.IsNaN(y)) pts.Add(new PointF(Px(AxisX.ValueToPixelPosition(xs[i])), Px(AxisY.ValueToPixelPosition(y))));
            }
            using (var pen = new Pen(color, Math.Max(1, s.BorderWidth)))
            using (var brush = new SolidBrush(color))
            {
                if (s.ChartType == SeriesChartType.Point || pts.Count == 1)
                    foreach (PointF p in pts) g.FillEllipse(brush, p.X - 2.5f, p.Y - 2.5f, 5, 5);
                else if (pts.Count > 1) g.DrawLines(pen, pts.ToArray());
            }
        }

        /// <summary>Columns from the baseline (Column) or from the first to the second Y value (RangeColumn),
        /// 0.8 of the point spacing wide; when columns are too thin for gaps, equal neighbours are joined.</summary>
        void DrawColumns(Graphics g, Series s, double[] xs, Color color)
        {
            bool range = s.ChartType == SeriesChartType.RangeColumn;
            double baseline = AxisY.IsLogarithmic ? AxisY.Minimum : Math.Max(AxisY.Minimum, Math.Min(AxisY.Maximum, 0));
            double spacing = double.MaxValue;
            for (int i = 1; i < xs.Length; i++)
            {
                double d = Math.Abs(AxisX.ValueToPixelPosition(xs[i]) - AxisX.ValueToPixelPosition(xs[i - 1]));
                if (d > 0) spacing = Math.Min(spacing, d);
            }
            if (spacing == double.MaxValue) spacing = Plot.Width / 2;
            float w = (float)Math.Max(1, spacing * 0.8);
            bool join = spacing < 3;
            var rects = new List<RectangleF>();
            double lastFrom = double.NaN, lastTo = double.NaN;
            for (int i = 0; i < xs.Length; i++)
            {
                double[] y = s.Points[i].YValues;
                double from = range ? (y.Length > 0 ? y[0] : 0) : baseline, to = range ? (y.Length > 1 ? y[1] : from) : (y.Length > 0 ? y[0] : 0);
                if (double.IsNaN(from) || double.IsNaN(to)) continue;
                float x = Px(AxisX.ValueToPixelPosition(xs[i])) - w / 2;
                float p1 = Px(AxisY.ValueToPixelPosition(from)), p2 = Px(AxisY.ValueToPixelPosition(to));
                var rect = RectangleF.FromLTRB(x, Math.Min(p1, p2), x + w, Math.Max(Math.Max(p1, p2), Math.Min(p1, p2) + 1));
                if (join && rects.Count > 0 && from == lastFrom && to == lastTo && x <= rects[rects.Count - 1].Right + 2)
                    rects[rects.Count - 1] = RectangleF.FromLTRB(rects[rects.Count - 1].Left, rect.Top, rect.Right, rect.Bottom);
                else rects.Add(rect);
                lastFrom = from; lastTo = to;
            }
            if (rects.Count == 0) return;
            using (var b = new SolidBrush(color)) g.FillRectangles(b, rects.ToArray());
            if (!join && w >= 4 && !s.BorderColor.IsEmpty)
                using (var pen = new Pen(s.BorderColor, s.BorderWidth))
                    foreach (RectangleF rc in rects) g.DrawRectangle(pen, rc.X, rc.Y, rc.Width, rc.Height);
        }
    }
}
