// Stands in for ActiveReports (DataDynamics.ActiveReports): the report controls (label, text box,
// picture, subreport, chart) and how each prints into its section.
using System;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using StandIn.Pages;

namespace DataDynamics.ActiveReports
{
    public class ARControl
    {
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public object Tag { get; set; }
        /// <summary>Position and size in inches within the section.</summary>
        public RectangleF Bounds { get; set; }
        public Font Font { get; set; }
        internal int Alignment;

        internal RectangleF Points { get { var b = Bounds; return new RectangleF(b.X * 72, b.Y * 72, b.Width * 72, b.Height * 72); } }

        internal virtual void Render(ActiveReport report, Block block) { }

        internal void RenderText(Block block, string text)
        {
            block.Ops.Add(new TextOp { R = Points, Text = text, Font = Font ?? Layout.Font(null), HAlign = Alignment });
        }

        internal static ARControl FromXml(XElement e)
        {
            ARControl c;
            switch (e.Name.LocalName)
            {
                case "Label": c = new Label { Text = (string)e.Attribute("Text") }; break;
                case "TextBox": c = new TextBox { Text = (string)e.Attribute("Text"), DataField = (string)e.Attribute("DataField"), OutputFormat = (string)e.Attribute("OutputFormat") }; break;
                case "Picture": c = new Picture(); break;
                case "SubReport": c = new SubReport { ReportName = (string)e.Attribute("ReportName") }; break;
                case "ChartControl": c = new ChartControl(); break;
                default: throw new FormatException("Unknown report control '" + e.Name.LocalName + "'.");
            }
            c.Name = (string)e.Attribute("Name");
            c.Tag = (string)e.Attribute("Tag");
            c.Visible = (bool?)e.Attribute("Visible") ?? true;
            var b = Layout.Floats((string)e.Attribute("Bounds"));
            if (b.Length == 4) c.Bounds = new RectangleF(b[0], b[1], b[2], b[3]);
            if (e.Attribute("Font") != null) c.Font = Layout.Font((string)e.Attribute("Font"));
            var align = (string)e.Attribute("Alignment");
            c.Alignment = align == null ? 0 : Array.IndexOf(new[] { "left", "center", "right" }, align.ToLowerInvariant());
            if (c.Alignment < 0) c.Alignment = 0;
            return c;
        }
    }

    public class Label : ARControl
    {
        public string Text { get; set; }
        internal override void Render(ActiveReport report, Block block) { RenderText(block, Text); }
    }

    /// <summary>Prints its DataField's value of the current record, or its Text when it has no field.</summary>
    public class TextBox : ARControl
    {
        public string Text { get; set; }
        public string DataField { get; set; }
        public string OutputFormat { get; set; }

        internal override void Render(ActiveReport report, Block block)
        {
            if (!string.IsNullOrEmpty(DataField))
            {
                var v = report.Fields[DataField].Value;
                Text = v == null ? "" : string.IsNullOrEmpty(OutputFormat) ? Convert.ToString(v, CultureInfo.CurrentCulture) : string.Format("{0:" + OutputFormat + "}", v);
            }
            RenderText(block, Text);
        }
    }

    public class Picture : ARControl
    {
        public Image Image { get; set; }
        internal override void Render(ActiveReport report, Block block)
        {
            if (Image != null) block.Ops.Add(new ImageOp { R = Points, Image = Image });
        }
    }

    /// <summary>Prints its report's sections below its top edge; the section grows to hold them.</summary>
    public class SubReport : ARControl
    {
        public string ReportName { get; set; }
        public ActiveReport Report { get; set; }

        internal override void Render(ActiveReport report, Block block)
        {
            if (Report == null) return;
            var p = Points;
            float y = p.Top;
            foreach (var b in Report.RenderBody())
            {
                b.Place(block.Ops, p.Left, y);
                y += b.Height;
            }
            block.Height = Math.Max(block.Height, y);
        }
    }

    /// <summary>
    /// Prints its data source as bars: the first numeric column gives the values and the first other
    /// column the captions.
    /// </summary>
    public class ChartControl : ARControl
    {
        public object DataSource { get; set; }

        internal override void Render(ActiveReport report, Block block)
        {
            var r = Points;
            block.Ops.Add(new RectOp { R = r, BorderWidth = 0.5f, Sides = 15 });
            var table = Layout.Table(DataSource, null);
            if (table == null || table.Rows.Count == 0) return;
            // ActiveReports charts draw the series defined on the chart, with their own value and
            // caption members. This stub has no series and always takes the first numeric column
            // for values.
            var value = table.Columns.Cast<DataColumn>().FirstOrDefault(c => IsNumber(c.DataType));
            if (value == null) return;
            var caption = table.Columns.Cast<DataColumn>().FirstOrDefault(c => c != value);
            var values = table.Rows.Cast<DataRow>().Select(row => row.IsNull(value) ? 0.0 : Convert.ToDouble(row[value])).ToArray();
            double max = Math.Max(values.Max(), 0);
            double min = Math.Min(values.Min(), 0);
            var font = Font ?? new Font("Arial", 7f);
            float captionHeight = caption == null ? 0 : 12, slot = r.Width / values.Length;
            float plotTop = r.Top + 4, plotHeight = r.Height - 8 - captionHeight;
            if (plotHeight <= 0 || max - min <= 0) return;
            float zero = plotTop + (float)(max / (max - min)) * plotHeight;
            for (int i = 0; i < values.Length; i++)
            {
                float y = plotTop + (float)((max - values[i]) / (max - min)) * plotHeight;
                block.Ops.Add(new RectOp { R = new RectangleF(r.Left + i * slot + slot * 0.15f, Math.Min(y, zero), slot * 0.7f, Math.Abs(zero - y)), Fill = Color.SteelBlue });
                if (caption != null)
                    block.Ops.Add(new TextOp { R = new RectangleF(r.Left + i * slot, r.Bottom - captionHeight, slot, captionHeight), Text = Convert.ToString(table.Rows[i][caption]), Font = font, HAlign = 1 });
            }
        }

        static bool IsNumber(Type t)
        {
            return t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(decimal) || t == typeof(double) || t == typeof(float) || t == typeof(byte);
        }
    }
}

namespace DataDynamics.ActiveReports.Chart
{
    /// <summary>
    /// This is an empty class here. The ActiveReports chart axis carries scale, title and label
    /// settings, none of which exist in this stub.
    /// </summary>
    public class Axis : System.ComponentModel.Component { }
}
