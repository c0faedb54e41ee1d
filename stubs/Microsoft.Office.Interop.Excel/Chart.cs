// Stands in for the chart objects of Microsoft.Office.Interop.Excel (Excel COM server, not to be had under Mono):
// a chart sheet keeps what the code sets on it, its series and axes, and which element is selected. It is kept
// plain: nothing is drawn, printed or written to the file.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public class Chart : ISheet
    {
        private readonly Dictionary<int, Series> series = new Dictionary<int, Series>();
        private readonly Dictionary<int, Axis> axes = new Dictionary<int, Axis>();
        private int plotBy, categoryLabels;

        internal Chart(Workbook wb, string name)
        {
            Parent = wb;
            Name = name;
            Selection = ChartArea = new ChartArea(this);
            PageSetup = new PageSetup();
        }

        public Workbook Parent { get; private set; }

        public string Name { get; set; }

        public object Visible { get; set; } = true;

        internal object Selection { get; set; }

        public object ChartType { get; set; }

        public object HasDataTable { get; set; }

        public ChartArea ChartArea { get; private set; }

        public PageSetup PageSetup { get; private set; }

        public Range Source { get; private set; }

        public object Title { get; private set; }

        public void Select(object Replace = null) { Parent.Activate(this); }

        public void Activate() { Parent.Activate(this); }

        // Only the new-sheet location (1) is used: the chart stays the sheet it is.
        public Chart Location(object Where, object Name = null) { return this; }

        public void ChartWizard(object Source = null, object Gallery = null, object Format = null, object PlotBy = null,
            object CategoryLabels = null, object SeriesLabels = null, object HasLegend = null, object Title = null,
            object CategoryTitle = null, object ValueTitle = null, object ExtraTitle = null)
        {
            // ChartWizard only records the source, title, plot order and label rows or columns
            // here, where Excel builds the chart's series and titles from them.
            this.Source = Source as Range;
            this.Title = Title;
            plotBy = PlotBy == null ? 2 : System.Convert.ToInt32(PlotBy);
            categoryLabels = CategoryLabels == null ? 1 : System.Convert.ToInt32(CategoryLabels);
        }

        // With an index one series, without it the collection.
        public object SeriesCollection(object Index = null)
        {
            return Index == null ? new SeriesCollection(this) : (object)Series(System.Convert.ToInt32(Index));
        }

        internal Series Series(int i)
        {
            // An index with no series yet gives a new, empty series in this stub, where Excel
            // raises an error for an index beyond the chart's series.
            if (!series.TryGetValue(i, out Series s)) series[i] = s = new Series(this);
            return s;
        }

        // As the chart wizard lays out the source: one series per column (PlotBy 2) or row (PlotBy 1), less the
        // columns or rows that hold the category labels.
        internal int SeriesCount
        {
            get
            {
                if (Source == null) return series.Count;
                int n = plotBy == 1 ? Source.r2 - Source.r1 + 1 : Source.c2 - Source.c1 + 1;
                return n - categoryLabels;
            }
        }

        public Axis Axes(object Type, object AxisGroup = null)
        {
            int i = System.Convert.ToInt32(Type);
            if (!axes.TryGetValue(i, out Axis a)) axes[i] = a = new Axis(this);
            return a;
        }

        /// <summary>
        /// Nothing is printed here, and the call gives true, where Excel's PrintOut sends the chart
        /// to the printer.
        /// </summary>
        public object PrintOut(object From = null, object To = null, object Copies = null, object Preview = null) { return true; }

        /// <summary>
        /// Paste ignores the clipboard in this stub, unlike Excel, which pastes the clipboard
        /// contents into the chart.
        /// </summary>
        public void Paste(object Type = null) { }
    }

    public class SeriesCollection
    {
        private readonly Chart chart;

        internal SeriesCollection(Chart chart) { this.chart = chart; }

        public int Count { get { return chart.SeriesCount; } }

        [System.Runtime.CompilerServices.IndexerName("Item")]
        public Series this[object Index] { get { return chart.Series(System.Convert.ToInt32(Index)); } }
    }

    // A chart part that can be selected; its formats are kept as set.
    public abstract class ChartPart
    {
        internal readonly FormatBag formats = new FormatBag();
        private readonly Chart chart;

        internal ChartPart(Chart chart) { this.chart = chart; }

        public object Select(object Replace = null)
        {
            chart.Selection = this;
            return true;
        }

        public Border Border { get { return new Border(formats, 0); } }

        public Interior Interior { get { return new Interior(formats); } }
    }

    public class ChartArea : ChartPart
    {
        internal ChartArea(Chart chart) : base(chart) { }

        /// <summary>
        /// Copy puts nothing on the clipboard here, unlike Excel, which copies the chart area
        /// there.
        /// </summary>
        public object Copy() { return true; }
    }

    public class Series : ChartPart
    {
        private readonly DataLabels labels;

        internal Series(Chart chart) : base(chart) { labels = new DataLabels(chart); }

        public object Shadow { get; set; }

        public object InvertIfNegative { get; set; }

        public object ApplyDataLabels(object Type = null, object LegendKey = null, object AutoText = null)
        {
            labels.Type = Type;
            return true;
        }

        public DataLabels DataLabels(object Index = null) { return labels; }
    }

    public class DataLabels : ChartPart
    {
        internal DataLabels(Chart chart) : base(chart) { }

        public object Type { get; set; }

        public object NumberFormat { get; set; }
    }

    public class Axis : ChartPart
    {
        internal Axis(Chart chart) : base(chart)
        {
            MajorGridlines = new Gridlines(chart);
            MinorGridlines = new Gridlines(chart);
            TickLabels = new TickLabels();
        }

        public object HasMajorGridlines { get; set; }

        public object HasMinorGridlines { get; set; }

        public Gridlines MajorGridlines { get; private set; }

        public Gridlines MinorGridlines { get; private set; }

        public object MinimumScale { get; set; }

        public object MaximumScale { get; set; }

        public object MinorUnit { get; set; }

        public object MajorUnit { get; set; }

        public object Crosses { get; set; }

        public object ReversePlotOrder { get; set; }

        public object ScaleType { get; set; }

        public TickLabels TickLabels { get; private set; }
    }

    public class Gridlines : ChartPart
    {
        internal Gridlines(Chart chart) : base(chart) { }
    }

    public class TickLabels
    {
        public object NumberFormat { get; set; }
    }

    public class PageSetup
    {
        public object Orientation { get; set; }

        public object CenterHeader { get; set; }

        public object CenterFooter { get; set; }
    }
}
