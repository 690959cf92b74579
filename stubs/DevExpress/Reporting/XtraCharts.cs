// Stands in for DevExpress XtraCharts and the report chart control XRChart: series and points bound to
// the report's data, an XY diagram with its axes and pane, palettes, numeric formats, and a plain bar
// drawing that records the pane's plot area in lastMappingBounds as the real chart does.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using DevExpress.XtraCharts;
using DevExpress.XtraPrinting;

namespace DevExpress.XtraCharts
{
    public enum NumericFormat { General, Number, Currency, Percent, Scientific, FixedPoint }

    public class NumericOptions
    {
        public NumericFormat Format { get; set; }
        public int Precision { get; set; } = 2;
    }

    public class PointOptions
    {
        public NumericOptions ValueNumericOptions { get; } = new NumericOptions();
    }

    public class SeriesViewBase
    {
        /// <summary>Empty means the chart's palette colour.</summary>
        public Color Color { get; set; } = Color.Empty;
    }

    public class SeriesPoint
    {
        public SeriesPoint() { Values = new double[0]; }
        public SeriesPoint(object argument, params double[] values) { Argument = argument; Values = values; }
        public object Argument { get; set; }
        public double[] Values { get; set; }
    }

    public class SeriesPointCollection : Collection<SeriesPoint> { }

    /// <summary>
    /// A series; with ArgumentDataMember and ValueDataMembersSerializable (columns, ";"-separated)
    /// its points are read from the chart's data each time it prints.
    /// </summary>
    public class Series
    {
        public Series() { }
        public Series(string name) { Name = name; }
        public string Name { get; set; }
        public SeriesPointCollection Points { get; } = new SeriesPointCollection();
        public PointOptions PointOptions { get; } = new PointOptions();
        public SeriesViewBase View { get; } = new SeriesViewBase();
        public string ArgumentDataMember { get; set; }
        public string ValueDataMembersSerializable { get; set; }
    }

    public class SeriesCollection : Collection<Series> { }

    public class Diagram { }

    /// <summary>The WinForms chart; the project only creates and disposes one to load the chart runtime.</summary>
    public class ChartControl : System.Windows.Forms.Control { }

    public class AxisRange
    {
        public double MinValueInternal { get; internal set; }
        public double MaxValueInternal { get; internal set; }
    }

    public class AxisLabel
    {
        public Font Font { get; set; } = new Font("Tahoma", 8f);
    }

    public class Axis
    {
        public AxisRange Range { get; } = new AxisRange();
        public NumericOptions NumericOptions { get; } = new NumericOptions();
        public AxisLabel Label { get; } = new AxisLabel();
    }

    public abstract class XYDiagramPaneBase
    {
        /// <summary>Plot area of the last drawing, in pixels of the chart.</summary>
        private Rectangle lastMappingBounds;
        internal Rectangle MappingBounds { get { return lastMappingBounds; } set { lastMappingBounds = value; } }
    }

    public class XYDiagramDefaultPane : XYDiagramPaneBase { }

    public class XYDiagram : Diagram
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public XYDiagramDefaultPane DefaultPane { get; } = new XYDiagramDefaultPane();
    }

    public class PaletteEntry
    {
        public PaletteEntry(Color color) { Color = color; }
        public Color Color { get; set; }
    }

    public class Palette : Collection<PaletteEntry>
    {
        public Palette(string name, params Color[] colors) { Name = name; foreach (var c in colors) Add(new PaletteEntry(c)); }
        public string Name { get; }

        /// <summary>Entries repeat when a chart has more series than the palette has colours.</summary>
        public new PaletteEntry this[int index] { get { return Items[index % Count]; } }
    }

    public class PaletteRepository
    {
        readonly List<Palette> palettes = new List<Palette>
        {
            new Palette("Default", Color.FromArgb(79, 129, 189), Color.FromArgb(192, 80, 77), Color.FromArgb(155, 187, 89), Color.FromArgb(128, 100, 162), Color.FromArgb(75, 172, 198), Color.FromArgb(247, 150, 70)),
            new Palette("Grayscale", Color.FromArgb(64, 64, 64), Color.FromArgb(112, 112, 112), Color.FromArgb(160, 160, 160), Color.FromArgb(200, 200, 200))
        };

        public Palette this[string name]
        {
            get
            {
                var p = palettes.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                if (p == null) throw new ArgumentException("There is no palette named '" + name + "'.");
                return p;
            }
        }
    }
}

namespace DevExpress.Charts.Native
{
    public static class NumericOptionsHelper
    {
        public static string GetValueText(object value, NumericOptions options)
        {
            if (value == null || value is DBNull) return "";
            double v = Convert.ToDouble(value, CultureInfo.InvariantCulture);
            string p = options.Precision.ToString(CultureInfo.InvariantCulture);
            switch (options.Format)
            {
                case NumericFormat.Number: return v.ToString("N" + p, CultureInfo.CurrentCulture);
                case NumericFormat.Currency: return v.ToString("C" + p, CultureInfo.CurrentCulture);
                case NumericFormat.Percent: return v.ToString("P" + p, CultureInfo.CurrentCulture);
                case NumericFormat.Scientific: return v.ToString("E" + p, CultureInfo.CurrentCulture);
                case NumericFormat.FixedPoint: return v.ToString("F" + p, CultureInfo.CurrentCulture);
                default: return v.ToString(CultureInfo.CurrentCulture);
            }
        }
    }
}

namespace DevExpress.XtraReports.UI
{
    /// <summary>
    /// Prints its series as side-by-side bars over the arguments; the data is its DataSource or,
    /// without one, the report's. Draw is raised after each drawing.
    /// </summary>
    public class XRChart : XRControl
    {
        public SeriesCollection Series { get; } = new SeriesCollection();
        public Diagram Diagram { get; set; } = new XYDiagram();
        public PaletteRepository PaletteRepository { get; } = new PaletteRepository();
        public string PaletteName { get; set; } = "Default";
        public object DataSource { get; set; }
        public event EventHandler Draw;

        protected override VisualBrick CreateBrick(VisualBrick[] childrenBricks) { return new ImageBrick(); }

        protected override void PutStateToBrick(VisualBrick brick, PrintingSystem ps)
        {
            base.PutStateToBrick(brick, ps);
            BindSeries();
            int w = Math.Max(1, (int)GraphicsUnitConverter.DocToPixel(brick.Rect.Width)), h = Math.Max(1, (int)GraphicsUnitConverter.DocToPixel(brick.Rect.Height));
            var bmp = new Bitmap(w, h);
            using (var g = Graphics.FromImage(bmp)) DrawChart(g, w, h);
            ((ImageBrick)brick).Image = bmp;
            Draw?.Invoke(this, EventArgs.Empty);
        }

        void BindSeries()
        {
            var source = DataSource ?? Report?.DataSource;
            var table = source is DataSet ds ? (ds.Tables.Count > 0 ? ds.Tables[0] : null) : source is DataView dv ? dv.ToTable() : source as DataTable;
            if (table == null) return;
            foreach (var s in Series.Where(x => !string.IsNullOrEmpty(x.ArgumentDataMember) && !string.IsNullOrEmpty(x.ValueDataMembersSerializable)))
            {
                var members = s.ValueDataMembersSerializable.Split(';');
                s.Points.Clear();
                foreach (DataRow row in table.Rows)
                    s.Points.Add(new SeriesPoint(row[s.ArgumentDataMember], members.Select(m => row.IsNull(m) ? 0 : Convert.ToDouble(row[m])).ToArray()));
            }
        }

        void DrawChart(Graphics g, int w, int h)
        {
            g.Clear(Color.White);
            var diagram = Diagram as XYDiagram;
            if (diagram == null) return;
            int count = Series.Count == 0 ? 0 : Series.Max(s => s.Points.Count);
            var values = Series.SelectMany(s => s.Points).Select(p => p.Values.Length == 0 ? 0 : p.Values[p.Values.Length - 1]).ToList();
            double max = values.Count == 0 ? 1 : Math.Max(values.Max(), 0), min = values.Count == 0 ? 0 : Math.Min(values.Min(), 0);
            if (max - min <= 0) max = min + 1;
            diagram.AxisX.Range.MinValueInternal = -0.5;
            diagram.AxisX.Range.MaxValueInternal = count - 0.5;
            diagram.AxisY.Range.MinValueInternal = min;
            diagram.AxisY.Range.MaxValueInternal = max;
            var font = diagram.AxisY.Label.Font;
            int labelWidth = (int)Math.Ceiling(g.MeasureString(DevExpress.Charts.Native.NumericOptionsHelper.GetValueText(max, diagram.AxisY.NumericOptions), font).Width) + 6;
            var plot = new Rectangle(labelWidth, 8, Math.Max(1, w - labelWidth - 8), Math.Max(1, h - 8 - font.Height - 6));
            diagram.DefaultPane.MappingBounds = plot;
            Func<double, float> ty = v => (float)(plot.Bottom - (v - min) / (max - min) * plot.Height);
            g.DrawLine(Pens.Gray, plot.Left, plot.Top, plot.Left, plot.Bottom);
            g.DrawLine(Pens.Gray, plot.Left, ty(0), plot.Right, ty(0));
            g.DrawString(DevExpress.Charts.Native.NumericOptionsHelper.GetValueText(max, diagram.AxisY.NumericOptions), font, Brushes.Black, 2, plot.Top - font.Height / 2);
            if (count == 0) return;
            float slot = plot.Width / (float)count, bar = slot * 0.8f / Series.Count;
            for (int i = 0; i < Series.Count; i++)
            {
                var color = Series[i].View.Color.IsEmpty ? PaletteRepository[PaletteName][i].Color : Series[i].View.Color;
                using (var brush = new SolidBrush(color))
                    for (int j = 0; j < Series[i].Points.Count; j++)
                    {
                        var v = Series[i].Points[j].Values;
                        float y0 = ty(v.Length > 1 ? v[0] : 0), y1 = ty(v.Length == 0 ? 0 : v[v.Length - 1]);
                        g.FillRectangle(brush, plot.Left + j * slot + slot * 0.1f + i * bar, Math.Min(y0, y1), bar, Math.Abs(y1 - y0));
                    }
            }
            var first = Series.First(s => s.Points.Count == count);
            using (var sf = new StringFormat { Alignment = StringAlignment.Center })
                for (int j = 0; j < count; j++)
                    g.DrawString(Convert.ToString(first.Points[j].Argument, CultureInfo.CurrentCulture), diagram.AxisX.Label.Font, Brushes.Black, new RectangleF(plot.Left + j * slot, plot.Bottom + 3, slot, font.Height + 3), sf);
        }
    }
}
