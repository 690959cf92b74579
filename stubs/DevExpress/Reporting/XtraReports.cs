// Stands in for DevExpress XtraReports: the report, its bands and controls, parameters, and
// CreateDocument, which prints the bands over the report's data into bricks, lays them out on pages
// and hands the pages to the printing system and the exports. Layouts use the stand-in's own XML
// format (see ReportLayout.cs).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraPrinting;
using DevExpress.XtraReports.Parameters;
using StandIn.Pages;

namespace DevExpress.XtraReports.UI
{
    public enum ReportUnit { HundredthsOfAnInch, TenthsOfAMillimeter }

    public enum LineDirection { Horizontal, Vertical, Slant, BackSlant }

    public class PrintOnPageEventArgs : EventArgs
    {
        public PrintOnPageEventArgs(int pageIndex, int pageCount) { PageIndex = pageIndex; PageCount = pageCount; }
        public int PageIndex { get; }
        public int PageCount { get; }
    }

    public delegate void PrintOnPageEventHandler(object sender, PrintOnPageEventArgs e);

    public class XRControlCollection : Collection<XRControl>
    {
        readonly XRControl owner;
        internal XRControlCollection(XRControl owner) { this.owner = owner; }
        protected override void InsertItem(int index, XRControl item) { item.parent = owner; base.InsertItem(index, item); }
        public XRControl this[string name] { get { return this.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)); } }
    }

    /// <summary>A report control; Location and Size are in the report's ReportUnit.</summary>
    public class XRControl : Component
    {
        internal static readonly Font DefaultFont = new Font("Arial", 9.75f);

        internal XRControl parent;
        Font font;

        /// <summary>Column whose value of the current row the control prints as its Text (layout attribute Field).</summary>
        internal string Field;
        /// <summary>Composite format of that value, e.g. {0:d} (layout attribute Format).</summary>
        internal string Format;
        internal BorderSide Borders;
        internal TextAlignment TextAlignment = TextAlignment.TopLeft;

        public XRControl() { Controls = new XRControlCollection(this); }

        public string Name { get; set; }
        public virtual string Text { get; set; } = "";
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public Point Location { get; set; }
        public Size Size { get; set; }
        public int Width { get { return Size.Width; } set { Size = new Size(value, Size.Height); } }
        public int Height { get { return Size.Height; } set { Size = new Size(Size.Width, value); } }
        public Font Font { get { return font ?? parent?.Font ?? DefaultFont; } set { font = value; } }
        internal bool HasOwnFont { get { return font != null; } }
        public Color BackColor { get; set; } = Color.Transparent;
        public Color BorderColor { get; set; } = Color.Black;
        public Color ForeColor { get; set; } = Color.Black;
        public XRControlCollection Controls { get; }

        /// <summary>The report whose band holds the control (for a report, itself).</summary>
        public XtraReport Report
        {
            get
            {
                for (var c = this; c != null; c = c.parent)
                    if (c is XtraReport r) return r;
                return null;
            }
        }

        public event PrintEventHandler BeforePrint;
        public event PrintOnPageEventHandler PrintOnPage;

        internal bool Print()
        {
            var e = new PrintEventArgs();
            BeforePrint?.Invoke(this, e);
            return !e.Cancel && Visible;
        }

        internal bool HasPrintOnPage { get { return PrintOnPage != null; } }
        internal void RaisePrintOnPage(int index, int count) { PrintOnPage?.Invoke(this, new PrintOnPageEventArgs(index, count)); }
        internal void RaiseBeforeReportPrint()
        {
            BeforeReportPrint();
            foreach (var c in Controls) c.RaiseBeforeReportPrint();
        }

        protected virtual void BeforeReportPrint() { }

        protected virtual VisualBrick CreateBrick(VisualBrick[] childrenBricks) { return new VisualBrick(); }

        /// <summary>Gives the brick the control's style and, for a text brick, its Text.</summary>
        protected virtual void PutStateToBrick(VisualBrick brick, PrintingSystem ps)
        {
            var s = brick.Style;
            s.Font = Font; s.ForeColor = ForeColor; s.BackColor = BackColor; s.BorderColor = BorderColor;
            s.Sides = Borders; s.TextAlignment = TextAlignment;
            if (brick is TextBrick tb) tb.Text = Text;
        }

        /// <summary>The brick of one printing of the control, its Rect set before PutStateToBrick.</summary>
        internal VisualBrick MakeBrick(RectangleF rect, PrintingSystem ps)
        {
            var brick = CreateBrick(new VisualBrick[0]);
            brick.Rect = rect;
            brick.Owner = this;
            PutStateToBrick(brick, ps);
            return brick;
        }
    }

    public class XRLabel : XRControl
    {
        protected override VisualBrick CreateBrick(VisualBrick[] childrenBricks) { return new TextBrick(); }
    }

    public class XRPictureBox : XRControl
    {
        public Image Image { get; set; }
        protected override VisualBrick CreateBrick(VisualBrick[] childrenBricks) { return new ImageBrick(); }
        protected override void PutStateToBrick(VisualBrick brick, PrintingSystem ps)
        {
            base.PutStateToBrick(brick, ps);
            ((ImageBrick)brick).Image = Image;
        }
    }

    /// <summary>Prints the body of ReportSource below its top edge; the band grows to hold it.</summary>
    public class XRSubreport : XRControl
    {
        public XtraReport ReportSource { get; set; }
    }

    public class Band : XRControl { }
    public class TopMarginBand : Band { }
    public class BottomMarginBand : Band { }
    public class ReportHeaderBand : Band { }
    public class ReportFooterBand : Band { }
    public class PageHeaderBand : Band { }
    public class PageFooterBand : Band { }
    public class DetailBand : Band { }

    public class BandCollection : Collection<Band>
    {
        readonly XtraReport owner;
        internal BandCollection(XtraReport owner) { this.owner = owner; }
        protected override void InsertItem(int index, Band item) { item.parent = owner; base.InsertItem(index, item); }
        public Band this[string name] { get { return this.FirstOrDefault(b => string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)); } }
    }

    public class DefaultPrinterSettingsUsing
    {
        public bool UseMargins { get; set; }
        public bool UsePaperKind { get; set; }
        public bool UseLandscape { get; set; }
    }

    /// <summary>One printing of a band: its height and bricks in document units.</summary>
    internal sealed class BandBlock
    {
        public float Height;
        public bool ReportHeader;
        public readonly List<VisualBrick> Bricks = new List<VisualBrick>();

        public void Place(List<KeyValuePair<VisualBrick, PointF>> page, float x, float y)
        {
            foreach (var b in Bricks) page.Add(new KeyValuePair<VisualBrick, PointF>(b, new PointF(x, y)));
        }
    }

    public class XtraReport : XRControl
    {
        PrintingSystem ps;
        DataView rows;
        int position = -1;
        bool created;

        public XtraReport()
        {
            Bands = new BandCollection(this);
        }

        public BandCollection Bands { get; }
        public object DataSource { get; set; }
        public string DataMember { get; set; }
        public ParameterCollection Parameters { get; } = new ParameterCollection();
        public string[] ScriptReferences { get; set; } = new string[0];
        public ReportUnit ReportUnit { get; set; }
        public Margins Margins { get; set; } = new Margins(100, 100, 100, 100);
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public bool Landscape { get; set; }
        public DefaultPrinterSettingsUsing DefaultPrinterSettingsUsing { get; } = new DefaultPrinterSettingsUsing();
        /// <summary>The stand-in's preview has no parameters panel, so this only keeps the value.</summary>
        public bool RequestParameters { get; set; } = true;
        public PrintingSystem PrintingSystem { get { return ps ?? (ps = new PrintingSystem()); } }

        public void LoadLayout(Stream stream) { ReportLayout.Load(this, stream); }
        public void SaveLayout(Stream stream) { ReportLayout.Save(this, stream); }

        public object GetCurrentRow()
        {
            return rows != null && position >= 0 && position < rows.Count ? rows[position] : null;
        }

        public object GetCurrentColumnValue(string fieldName)
        {
            var row = (DataRowView)GetCurrentRow();
            return row != null && row.Row.Table.Columns.Contains(fieldName) ? row[fieldName] : null;
        }

        internal float ToDoc(int value)
        {
            return ReportUnit == ReportUnit.HundredthsOfAnInch ? value * 3f : value * 300f / 254f;
        }

        RectangleF DocBounds(XRControl c)
        {
            return new RectangleF(ToDoc(c.Location.X), ToDoc(c.Location.Y), ToDoc(c.Width), ToDoc(c.Height));
        }

        internal BandBlock RenderBand(Band band)
        {
            if (band == null || !band.Print()) return null;
            var block = new BandBlock { Height = ToDoc(band.Height) };
            foreach (var c in band.Controls)
            {
                if (!c.Print()) continue;
                var r = DocBounds(c);
                if (c is XRSubreport sub)
                {
                    if (sub.ReportSource == null) continue;
                    float y = r.Top;
                    foreach (var b in sub.ReportSource.RenderBody())
                    {
                        foreach (var brick in b.Bricks) brick.Rect = new RectangleF(brick.Rect.X + r.Left, brick.Rect.Y + y, brick.Rect.Width, brick.Rect.Height);
                        block.Bricks.AddRange(b.Bricks);
                        y += b.Height;
                    }
                    block.Height = Math.Max(block.Height, y);
                    continue;
                }
                if (!string.IsNullOrEmpty(c.Field))
                {
                    var v = GetCurrentColumnValue(c.Field);
                    c.Text = v == null || v is DBNull ? "" : string.IsNullOrEmpty(c.Format) ? Convert.ToString(v, CultureInfo.CurrentCulture) : string.Format(CultureInfo.CurrentCulture, c.Format, v);
                }
                block.Bricks.Add(c.MakeBrick(r, PrintingSystem));
            }
            return block;
        }

        /// <summary>Report header, one detail a row of the data, report footer.</summary>
        internal List<BandBlock> RenderBody()
        {
            var table = DataSource is DataSet ds ? (ds.Tables.Count == 0 ? null : string.IsNullOrEmpty(DataMember) ? ds.Tables[0] : ds.Tables[DataMember])
                      : DataSource is DataView dv ? dv.Table : DataSource as DataTable;
            rows = DataSource is DataView view ? view : table?.DefaultView;
            var blocks = new List<BandBlock>();
            Action<Func<Band, bool>> render = kind =>
            {
                foreach (var b in Bands.Where(kind))
                {
                    var block = RenderBand(b);
                    if (block != null) blocks.Add(block);
                }
            };
            position = 0;
            render(b => b is ReportHeaderBand);
            foreach (var b in blocks) b.ReportHeader = true;
            if (rows == null) render(b => b is DetailBand);
            else
                for (position = 0; position < rows.Count; position++) render(b => b is DetailBand);
            position = rows == null ? 0 : rows.Count - 1;
            render(b => b is ReportFooterBand);
            return blocks;
        }

        SizeF PaperSize()
        {
            SizeF s;
            switch (PaperKind)
            {
                case PaperKind.A4: s = new SizeF(210 / 25.4f, 297 / 25.4f); break;
                case PaperKind.A3: s = new SizeF(297 / 25.4f, 420 / 25.4f); break;
                case PaperKind.A5: s = new SizeF(148 / 25.4f, 210 / 25.4f); break;
                case PaperKind.Legal: s = new SizeF(8.5f, 14f); break;
                default: s = new SizeF(8.5f, 11f); break;
            }
            return Landscape ? new SizeF(s.Height * 300, s.Width * 300) : new SizeF(s.Width * 300, s.Height * 300);
        }

        /// <summary>
        /// Prints the report into pages: margin bands in the margins, the report header and then the
        /// page header at the top of the first page, the page header and footer on every page, and the
        /// body between them; then raises PrintOnPage for each printed control.
        /// </summary>
        public void CreateDocument()
        {
            RaiseBeforeReportPrint();
            foreach (var band in Bands) band.RaiseBeforeReportPrint();
            var body = RenderBody();
            var size = PaperSize();
            float left = ToDoc(Margins.Left), top = ToDoc(Margins.Top), bottom = size.Height - ToDoc(Margins.Bottom);
            Band pageHeader = Bands.FirstOrDefault(b => b is PageHeaderBand), pageFooter = Bands.FirstOrDefault(b => b is PageFooterBand);
            Band topMargin = Bands.FirstOrDefault(b => b is TopMarginBand), bottomMargin = Bands.FirstOrDefault(b => b is BottomMarginBand);
            float footerTop = bottom - (pageFooter != null && pageFooter.Visible ? ToDoc(pageFooter.Height) : 0);
            var pages = new List<List<KeyValuePair<VisualBrick, PointF>>>();
            List<KeyValuePair<VisualBrick, PointF>> page = null;
            float y = 0, contentTop = 0;
            Action newPage = () =>
            {
                page = new List<KeyValuePair<VisualBrick, PointF>>();
                pages.Add(page);
                RenderBand(topMargin)?.Place(page, left, 0);
                y = top;
                if (pages.Count == 1)
                    foreach (var rb in body.TakeWhile(b => b.ReportHeader)) { rb.Place(page, left, y); y += rb.Height; }
                var hb = RenderBand(pageHeader);
                if (hb != null) { hb.Place(page, left, y); y += hb.Height; }
                contentTop = y;
            };
            Action endPage = () =>
            {
                RenderBand(pageFooter)?.Place(page, left, footerTop);
                RenderBand(bottomMargin)?.Place(page, left, bottom);
            };
            newPage();
            foreach (var b in body.SkipWhile(x => x.ReportHeader))
            {
                if (y + b.Height > footerTop && y > contentTop) { endPage(); newPage(); }
                b.Place(page, left, y);
                y += b.Height;
            }
            endPage();

            var result = new List<Page>();
            for (int i = 0; i < pages.Count; i++)
            {
                var p = new Page(size.Width * VisualBrick.Pt, size.Height * VisualBrick.Pt);
                foreach (var placed in pages[i])
                {
                    var owner = placed.Key.Owner;
                    if (owner != null && owner.HasPrintOnPage)
                    {
                        owner.RaisePrintOnPage(i, pages.Count);
                        if (placed.Key is TextBrick tb) tb.Text = owner.Text;
                    }
                    placed.Key.Draw(p.Ops, placed.Value);
                }
                result.Add(p);
            }
            created = true;
            PrintingSystem.SetPages(result);
        }

        List<Page> Document()
        {
            if (!created) CreateDocument();
            return PrintingSystem.Pages;
        }

        public DialogResult PrintDialog()
        {
            return Painter.Print(Document(), true, Name) ? DialogResult.OK : DialogResult.Cancel;
        }

        public void ExportToPdf(string path) { Exporter.ToFile(path, ExportToPdf); }
        public void ExportToPdf(Stream stream) { Exporter.Pdf(stream, Document()); }
        public void ExportToXls(string path) { Exporter.ToFile(path, ExportToXls); }
        public void ExportToXls(Stream stream) { Exporter.Xls(stream, Document()); }
        public void ExportToHtml(string path) { Exporter.ToFile(path, ExportToHtml); }
        public void ExportToHtml(Stream stream) { Exporter.Html(stream, Document()); }
        public void ExportToMht(string path) { Exporter.ToFile(path, ExportToMht); }
        public void ExportToMht(Stream stream) { Exporter.Mht(stream, Document()); }
        public void ExportToCsv(string path) { Exporter.ToFile(path, ExportToCsv); }
        public void ExportToCsv(Stream stream) { Exporter.Csv(stream, Document()); }
        public void ExportToText(string path) { Exporter.ToFile(path, ExportToText); }
        public void ExportToText(Stream stream) { Exporter.Text(stream, Document()); }
        public void ExportToRtf(string path) { Exporter.ToFile(path, ExportToRtf); }
        public void ExportToRtf(Stream stream) { Exporter.Rtf(stream, Document()); }
        /// <summary>All pages in one PNG image.</summary>
        public void ExportToImage(string path) { Exporter.ToFile(path, ExportToImage); }
        public void ExportToImage(Stream stream) { Exporter.Png(stream, Document()); }
    }
}

namespace DevExpress.XtraReports.Parameters
{
    public enum ParameterType { String, DateTime, Int16, Int32, Int64, Float, Double, Decimal, Boolean }

    public class Parameter
    {
        public string Name { get; set; }
        public object Value { get; set; }
        public ParameterType ParameterType { get; set; }
        public bool Visible { get; set; } = true;
        public string Description { get; set; }
    }

    public class ParameterCollection : Collection<Parameter>
    {
        /// <summary>The parameter of that name, or Nothing.</summary>
        public Parameter this[string name] { get { return this.FirstOrDefault(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)); } }
    }
}
