// Stand-in for the framework's Charting controls (Mono's copy does not work): series, points, legends, titles.
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public abstract class ChartNamedElement
    {
        internal Chart Chart;
        public string Name { get; set; }
    }

    /// <summary>A list of chart elements that can also be indexed by name; changes repaint the chart.</summary>
    public class ChartNamedElementCollection<T> : Collection<T> where T : ChartNamedElement
    {
        readonly Chart chart;
        internal ChartNamedElementCollection(Chart chart) { this.chart = chart; }

        public T this[string name]
        {
            get
            {
                T item = this.FirstOrDefault(e => e.Name == name);
                if (item == null) throw new ArgumentException("No chart element named '" + name + "'.");
                return item;
            }
        }

        /// <summary>
        /// There is no name check here. The framework's collection throws when an element whose
        /// name already exists is added. This stub keeps both elements, and the name indexer finds
        /// the first one.
        /// </summary>
        protected override void InsertItem(int index, T item) { item.Chart = chart; base.InsertItem(index, item); chart.Changed(); }
        protected override void SetItem(int index, T item) { item.Chart = chart; base.SetItem(index, item); chart.Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); chart.Changed(); }
        protected override void ClearItems() { base.ClearItems(); chart.Changed(); }
    }

    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea> { internal ChartAreaCollection(Chart c) : base(c) { } }
    public class SeriesCollection : ChartNamedElementCollection<Series> { internal SeriesCollection(Chart c) : base(c) { } }
    public class LegendCollection : ChartNamedElementCollection<Legend> { internal LegendCollection(Chart c) : base(c) { } }
    public class TitleCollection : ChartNamedElementCollection<Title> { internal TitleCollection(Chart c) : base(c) { } }

    public class Series : ChartNamedElement
    {
        public Series() { Points = new DataPointCollection(this); }

        public string ChartArea { get; set; }
        public string Legend { get; set; }
        public string LegendText { get; set; }
        public bool IsVisibleInLegend { get; set; } = true;
        public Color Color { get; set; }
        public Color BorderColor { get; set; }
        public int BorderWidth { get; set; } = 1;
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public int YValuesPerPoint { get; set; } = 1;
        public ChartValueType XValueType { get; set; }
        public ChartValueType YValueType { get; set; }
        public DataPointCollection Points { get; private set; }

        /// <summary>The X of each point; a series whose X values are all 0 is indexed 1, 2, 3...</summary>
        internal double[] XValues()
        {
            bool indexed = Points.All(p => p.XValue == 0);
            return Points.Select((p, i) => indexed ? i + 1 : p.XValue).ToArray();
        }
    }

    public class DataPoint
    {
        public DataPoint() { YValues = new double[] { 0 }; }
        public DataPoint(double xValue, double yValue) { XValue = xValue; YValues = new double[] { yValue }; }

        public double XValue { get; set; }
        public double[] YValues { get; set; }
        public string AxisLabel { get; set; } = "";
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        readonly Series series;
        internal DataPointCollection(Series series) { this.series = series; }

        public int AddXY(double xValue, double yValue)
        {
            Add(new DataPoint(xValue, yValue));
            return Count - 1;
        }

        /// <summary>A string X becomes the point's axis label (the point is then indexed); several Y values make a range.</summary>
        public int AddXY(object xValue, params object[] yValues)
        {
            var p = new DataPoint { YValues = yValues.Select(y => Convert.ToDouble(y)).ToArray() };
            if (xValue is string) p.AxisLabel = (string)xValue;
            else p.XValue = Convert.ToDouble(xValue);
            Add(p);
            return Count - 1;
        }

        public int AddY(params object[] yValues) { return AddXY(0.0, yValues); }

        public DataPoint Add(params double[] y)
        {
            var p = new DataPoint { YValues = y };
            Add(p);
            return p;
        }

        void Changed() { if (series.Chart != null) series.Chart.Changed(); }
        protected override void InsertItem(int index, DataPoint item) { base.InsertItem(index, item); Changed(); }
        protected override void SetItem(int index, DataPoint item) { base.SetItem(index, item); Changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed(); }
        protected override void ClearItems() { base.ClearItems(); Changed(); }
    }

    /// <summary>
    /// This legend has only a name. The framework's Legend also has docking, alignment, font and
    /// other layout properties, and callers cannot set those on this stub.
    /// </summary>
    public class Legend : ChartNamedElement
    {
    }

    public class Title : ChartNamedElement
    {
        public string Text { get; set; }
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8);
        public Color ForeColor { get; set; } = Color.Black;
        public bool Visible { get; set; } = true;
        public bool IsDockedInsideChartArea { get; set; } = true;
        public string DockedToChartArea { get; set; }
    }
}
