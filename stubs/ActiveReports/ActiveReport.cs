// Stands in for ActiveReports (DataDynamics.ActiveReports): the report with its sections, fields and
// page settings, the stand-in's layout format, and Run, which formats the sections over the data
// source and lays them out on pages.
//
// Layout format (LoadLayout), lengths in inches:
//   <ActiveReportsLayout PaperWidth="8.5" PaperHeight="11" Margins="left,right,top,bottom">
//     <Section Type="ReportHeader|PageHeader|GroupHeader|Detail|GroupFooter|PageFooter|ReportFooter"
//              Name="..." Height="0.5" [Visible="false"]>
//       <Label Name="cReportTitle" Bounds="left,top,width,height" Text="..." [Font="Arial,14,Bold"] [Alignment="Left|Center|Right"] />
//       <TextBox Name="..." Bounds="..." DataField="Column" [OutputFormat="d"] [Text="..."] />
//       <Picture Name="cLogo" Bounds="..." />
//       <SubReport Name="..." Bounds="..." ReportName="stored report id" [Tag="Column=&lt;%Field%&gt;"] />
//       <ChartControl Name="..." Bounds="..." [Tag="table name"] />
//     </Section>
//   </ActiveReportsLayout>
// Every control takes Name, Bounds, Tag, Visible, Font and Alignment.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using StandIn.Pages;

namespace DataDynamics.ActiveReports
{
    public enum SectionType { ReportHeader, PageHeader, GroupHeader, Detail, GroupFooter, PageFooter, ReportFooter }

    public class Section
    {
        public string Name { get; set; }
        public SectionType Type { get; internal set; }
        public bool Visible { get; set; } = true;
        /// <summary>Height in inches; a subreport can make the printed section taller.</summary>
        public float Height { get; set; }
        public ControlCollection Controls { get; } = new ControlCollection();
        public event EventHandler Format;

        internal Block Render(ActiveReport report)
        {
            if (!Visible) return null;
            Format?.Invoke(this, EventArgs.Empty);
            if (!Visible) return null;
            var block = new Block { Height = Height * 72 };
            foreach (var c in Controls)
                if (c.Visible) c.Render(report, block);
            return block;
        }
    }

    public class SectionCollection : Collection<Section>
    {
        public Section this[string name] { get { return this.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); } }
    }

    public class ControlCollection : Collection<ARControl>
    {
        public ARControl this[string name] { get { return this.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)); } }
    }

    public class Field
    {
        public Field(string name) { Name = name; }
        public string Name { get; }
        /// <summary>The current record's value; a database null reads as Nothing.</summary>
        public object Value { get; set; }
    }

    /// <summary>The fields of the current record, one per column of the data source.</summary>
    public class FieldCollection : IEnumerable<Field>
    {
        readonly Dictionary<string, Field> fields = new Dictionary<string, Field>(StringComparer.OrdinalIgnoreCase);

        public Field this[string name]
        {
            get
            {
                if (fields.TryGetValue(name, out var f)) return f;
                throw new ArgumentException("Field '" + name + "' is not in the data source.");
            }
        }

        public int Count { get { return fields.Count; } }

        internal void Load(DataTable table, DataRow row)
        {
            fields.Clear();
            if (table == null) return;
            foreach (DataColumn col in table.Columns)
                fields[col.ColumnName] = new Field(col.ColumnName) { Value = row == null || row.IsNull(col) ? null : row[col] };
        }

        public IEnumerator<Field> GetEnumerator() { return fields.Values.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Margins
    {
        public float Left { get; set; } = 1;
        public float Right { get; set; } = 1;
        public float Top { get; set; } = 1;
        public float Bottom { get; set; } = 1;
    }

    public class PageSettings
    {
        public Margins Margins { get; } = new Margins();
        public float PaperWidth { get; set; } = 8.5f;
        public float PaperHeight { get; set; } = 11f;
    }

    /// <summary>One formatted section: its height and drawing in points, relative to its top left.</summary>
    internal sealed class Block
    {
        public float Height;
        public bool ReportHeader;
        public readonly List<PageOp> Ops = new List<PageOp>();

        public void Place(List<PageOp> target, float dx, float dy)
        {
            foreach (var op in Ops) target.Add(op.Offset(dx, dy));
        }
    }

    public class ActiveReport : Component
    {
        public ActiveReport() { }

        public SectionCollection Sections { get; } = new SectionCollection();
        public FieldCollection Fields { get; } = new FieldCollection();
        public PageSettings PageSettings { get; } = new PageSettings();
        public global::DataDynamics.ActiveReports.Document.Document Document { get; } = new global::DataDynamics.ActiveReports.Document.Document();
        public object DataSource { get; set; }
        public string DataMember { get; set; }

        /// <summary>
        /// Reads only the layout format described at the top of this file. ActiveReports' own
        /// LoadLayout reads the RPX layout its designer saves, which this method cannot parse.
        /// </summary>
        public void LoadLayout(XmlReader reader)
        {
            var root = XElement.Load(reader);
            Sections.Clear();
            var ps = PageSettings;
            ps.PaperWidth = Layout.Float(root, "PaperWidth", ps.PaperWidth);
            ps.PaperHeight = Layout.Float(root, "PaperHeight", ps.PaperHeight);
            var m = Layout.Floats((string)root.Attribute("Margins"));
            if (m.Length == 4) { ps.Margins.Left = m[0]; ps.Margins.Right = m[1]; ps.Margins.Top = m[2]; ps.Margins.Bottom = m[3]; }
            foreach (var se in root.Elements("Section"))
            {
                var section = new Section
                {
                    Name = (string)se.Attribute("Name"),
                    Type = (SectionType)Enum.Parse(typeof(SectionType), (string)se.Attribute("Type") ?? "Detail", true),
                    Height = Layout.Float(se, "Height", 0),
                    Visible = (bool?)se.Attribute("Visible") ?? true
                };
                foreach (var ce in se.Elements()) section.Controls.Add(ARControl.FromXml(ce));
                Sections.Add(section);
            }
        }

        public void Run() { Run(false); }

        /// <summary>Formats the sections over the data source and lays them out on the pages of Document.</summary>
        public void Run(bool syncDocument)
        {
            // syncDocument is not read in this stub, so all pages reach Document together when the
            // run ends. ActiveReports can hand pages to the document while they are still being
            // generated.
            var body = RenderBody();
            var ps = PageSettings;
            float pw = ps.PaperWidth * 72, ph = ps.PaperHeight * 72, left = ps.Margins.Left * 72, top = ps.Margins.Top * 72;
            float bottom = ph - ps.Margins.Bottom * 72;
            var header = Sections.FirstOrDefault(s => s.Type == SectionType.PageHeader);
            var footer = Sections.FirstOrDefault(s => s.Type == SectionType.PageFooter);
            float footerTop = bottom - (footer != null && footer.Visible ? footer.Height * 72 : 0);
            var pages = new List<Page>();
            Page page = null;
            float y = 0, contentTop = 0;
            Action newPage = () =>
            {
                page = new Page(pw, ph);
                pages.Add(page);
                y = top;
                if (pages.Count == 1)
                    foreach (var rb in body.TakeWhile(b => b.ReportHeader)) { rb.Place(page.Ops, left, y); y += rb.Height; }
                var hb = header?.Render(this);
                if (hb != null) { hb.Place(page.Ops, left, y); y += hb.Height; }
                contentTop = y;
            };
            Action endPage = () => footer?.Render(this)?.Place(page.Ops, left, footerTop);
            newPage();
            foreach (var b in body.SkipWhile(x => x.ReportHeader))
            {
                if (y + b.Height > footerTop && y > contentTop) { endPage(); newPage(); }
                b.Place(page.Ops, left, y);
                y += b.Height;
            }
            endPage();
            Document.SetPages(pages);
        }

        /// <summary>
        /// Report header, group header, one detail a record, group footer, report footer. On the first
        /// page Run puts the report header above the page header.
        /// </summary>
        internal List<Block> RenderBody()
        {
            var table = Layout.Table(DataSource, DataMember);
            var blocks = new List<Block>();
            Action<SectionType> render = t =>
            {
                foreach (var s in Sections.Where(x => x.Type == t))
                {
                    var b = s.Render(this);
                    if (b != null) blocks.Add(b);
                }
            };
            Fields.Load(table, table != null && table.Rows.Count > 0 ? table.Rows[0] : null);
            render(SectionType.ReportHeader);
            foreach (var b in blocks) b.ReportHeader = true;
            // Each group header and group footer prints only once here, around all the records.
            // ActiveReports repeats them each time the value of the group header's DataField
            // changes.
            render(SectionType.GroupHeader);
            if (table == null) render(SectionType.Detail);
            else
                foreach (DataRow row in table.Rows)
                {
                    Fields.Load(table, row);
                    render(SectionType.Detail);
                }
            render(SectionType.GroupFooter);
            render(SectionType.ReportFooter);
            return blocks;
        }
    }

    /// <summary>Parsing and geometry shared by the stand-in's classes.</summary>
    internal static class Layout
    {
        public static float Float(XElement e, string name, float fallback)
        {
            var a = (string)e.Attribute(name);
            return a == null ? fallback : float.Parse(a, CultureInfo.InvariantCulture);
        }

        public static float[] Floats(string s)
        {
            return string.IsNullOrEmpty(s) ? new float[0] : s.Split(',').Select(x => float.Parse(x.Trim(), CultureInfo.InvariantCulture)).ToArray();
        }

        /// <summary>"Family,size[,Bold|Italic...]"</summary>
        public static System.Drawing.Font Font(string s)
        {
            if (string.IsNullOrEmpty(s)) return new System.Drawing.Font("Arial", 10f);
            var parts = s.Split(',');
            var style = System.Drawing.FontStyle.Regular;
            foreach (var p in parts.Skip(2)) style |= (System.Drawing.FontStyle)Enum.Parse(typeof(System.Drawing.FontStyle), p.Trim(), true);
            return new System.Drawing.Font(parts[0].Trim(), parts.Length > 1 ? float.Parse(parts[1], CultureInfo.InvariantCulture) : 10f, style);
        }

        public static DataTable Table(object source, string member)
        {
            if (source is DataSet ds) return ds.Tables.Count == 0 ? null : string.IsNullOrEmpty(member) ? ds.Tables[0] : ds.Tables[member];
            if (source is DataTable dt) return dt;
            if (source is DataView dv) return dv.ToTable();
            // Any other source, such as a data reader, gives no table in this stub, so the report
            // prints as unbound. ActiveReports binds data readers as well.
            return null;
        }
    }
}
