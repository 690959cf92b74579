// Helper of the reporting stand-ins (DevExpress XtraPrinting and ActiveReports): the printed
// page as a list of drawing operations in points, painted with GDI+ (viewers, printing, image
// export) and written as PDF, and the document's rows of text written as spreadsheet (Excel 2003
// XML), CSV, text, HTML, MHT and RTF. It stands in for the vendors' export engines; it is compiled
// into both stand-in assemblies and is internal to each.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace StandIn.Pages
{
    internal abstract class PageOp { public RectangleF R; }

    /// <summary>Sides: 1 left, 2 top, 4 right, 8 bottom.</summary>
    internal sealed class RectOp : PageOp { public Color Fill = Color.Empty, Border = Color.Black; public float BorderWidth; public int Sides; }

    /// <summary>HAlign and VAlign: 0 near, 1 centre, 2 far.</summary>
    internal sealed class TextOp : PageOp { public string Text; public Font Font; public Color Color = Color.Black; public int HAlign, VAlign; }

    internal sealed class ImageOp : PageOp { public Image Image; }

    internal sealed class LineOp : PageOp { public PointF A, B; public Color Color = Color.Black; public float Width = 1; public bool Dash; }

    internal sealed class PolyOp : PageOp { public PointF[] Points; public Color Fill = Color.Black; }

    internal static class Ops
    {
        /// <summary>A copy of the operation moved by dx, dy.</summary>
        public static PageOp Offset(this PageOp op, float dx, float dy)
        {
            var r = op.R;
            r.Offset(dx, dy);
            if (op is RectOp ro) return new RectOp { R = r, Fill = ro.Fill, Border = ro.Border, BorderWidth = ro.BorderWidth, Sides = ro.Sides };
            if (op is TextOp to) return new TextOp { R = r, Text = to.Text, Font = to.Font, Color = to.Color, HAlign = to.HAlign, VAlign = to.VAlign };
            if (op is ImageOp io) return new ImageOp { R = r, Image = io.Image };
            if (op is LineOp lo) return new LineOp { R = r, A = new PointF(lo.A.X + dx, lo.A.Y + dy), B = new PointF(lo.B.X + dx, lo.B.Y + dy), Color = lo.Color, Width = lo.Width, Dash = lo.Dash };
            var po = (PolyOp)op;
            return new PolyOp { R = r, Fill = po.Fill, Points = po.Points.Select(p => new PointF(p.X + dx, p.Y + dy)).ToArray() };
        }
    }

    internal sealed class Page
    {
        public float Width, Height;
        public readonly List<PageOp> Ops = new List<PageOp>();
        public Page(float width, float height) { Width = width; Height = height; }
    }

    internal static class Painter
    {
        static readonly Graphics measure = Graphics.FromImage(new Bitmap(1, 1));

        public static SizeF Measure(string text, Font font)
        {
            lock (measure)
            {
                measure.PageUnit = GraphicsUnit.Point;
                return measure.MeasureString(text ?? "", font);
            }
        }

        /// <summary>Paints a page at the graphics' current transform, one unit per point.</summary>
        public static void Paint(Graphics g, Page page)
        {
            foreach (var op in page.Ops)
            {
                var r = op.R;
                if (op is RectOp ro)
                {
                    if (!ro.Fill.IsEmpty && ro.Fill.A > 0) using (var b = new SolidBrush(ro.Fill)) g.FillRectangle(b, r);
                    if (ro.Sides != 0 && ro.BorderWidth > 0 && !ro.Border.IsEmpty)
                        using (var p = new Pen(ro.Border, ro.BorderWidth))
                        {
                            if ((ro.Sides & 1) != 0) g.DrawLine(p, r.Left, r.Top, r.Left, r.Bottom);
                            if ((ro.Sides & 2) != 0) g.DrawLine(p, r.Left, r.Top, r.Right, r.Top);
                            if ((ro.Sides & 4) != 0) g.DrawLine(p, r.Right, r.Top, r.Right, r.Bottom);
                            if ((ro.Sides & 8) != 0) g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Bottom);
                        }
                }
                else if (op is TextOp to)
                {
                    using (var b = new SolidBrush(to.Color))
                    using (var sf = new StringFormat { Alignment = (StringAlignment)to.HAlign, LineAlignment = (StringAlignment)to.VAlign })
                        g.DrawString(to.Text ?? "", to.Font, b, r, sf);
                }
                else if (op is ImageOp io) g.DrawImage(io.Image, r);
                else if (op is LineOp lo)
                    using (var p = new Pen(lo.Color, lo.Width)) { if (lo.Dash) p.DashStyle = DashStyle.Dash; g.DrawLine(p, lo.A, lo.B); }
                else if (op is PolyOp po)
                    using (var b = new SolidBrush(po.Fill)) g.FillPolygon(b, po.Points);
            }
        }

        /// <summary>All pages one below the other in one bitmap at the given resolution.</summary>
        public static Bitmap ToBitmap(IList<Page> pages, float dpi)
        {
            float scale = dpi / 72f;
            int w = (int)Math.Ceiling(pages.Count == 0 ? 1 : pages.Max(p => p.Width) * scale);
            int h = (int)Math.Ceiling(Math.Max(1, pages.Sum(p => p.Height) * scale));
            var bmp = new Bitmap(w, h);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                float y = 0;
                foreach (var p in pages)
                {
                    g.ResetTransform();
                    g.ScaleTransform(scale, scale);
                    g.TranslateTransform(0, y);
                    Paint(g, p);
                    y += p.Height;
                }
            }
            return bmp;
        }

        /// <summary>Prints the pages on the default printer, or one chosen in the print dialog.</summary>
        public static bool Print(IList<Page> pages, bool showDialog, string name)
        {
            using (var doc = new PrintDocument { DocumentName = name ?? "Report" })
            {
                if (showDialog)
                    using (var dlg = new PrintDialog { Document = doc, UseEXDialog = true })
                        if (dlg.ShowDialog() != DialogResult.OK) return false;
                int index = 0;
                doc.PrintPage += (s, e) =>
                {
                    e.Graphics.PageUnit = GraphicsUnit.Point;
                    if (index < pages.Count) Paint(e.Graphics, pages[index]);
                    index++;
                    e.HasMorePages = index < pages.Count;
                };
                doc.Print();
            }
            return true;
        }
    }

    /// <summary>Shows pages one below the other, scrolled; the viewers of both stand-ins hold one.</summary>
    internal sealed class PageView : ScrollableControl
    {
        IList<Page> pages = new List<Page>();
        const float Scale = 96f / 72f;

        public PageView()
        {
            AutoScroll = true;
            BackColor = SystemColors.AppWorkspace;
            DoubleBuffered = true;
            ResizeRedraw = true;
        }

        public IList<Page> Pages
        {
            get { return pages; }
            set
            {
                pages = value ?? new List<Page>();
                AutoScrollMinSize = new Size((int)((pages.Count == 0 ? 0 : pages.Max(p => p.Width)) * Scale) + 20,
                                             (int)(pages.Sum(p => p.Height + 10) * Scale) + 10);
                Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            float y = 10;
            foreach (var p in pages)
            {
                var state = e.Graphics.Save();
                e.Graphics.TranslateTransform(AutoScrollPosition.X + 10, AutoScrollPosition.Y + y);
                e.Graphics.ScaleTransform(Scale, Scale);
                e.Graphics.FillRectangle(Brushes.White, 0, 0, p.Width, p.Height);
                Painter.Paint(e.Graphics, p);
                e.Graphics.Restore(state);
                y += (p.Height + 10) * Scale;
            }
        }
    }

    /// <summary>A cell of the rows read off the pages: text, or an image.</summary>
    internal sealed class Cell { public string Text; public Image Image; }

    internal static class Exporter
    {
        /// <summary>
        /// The document as rows: the text and images of each page grouped by their top edge (within
        /// two points) and ordered left to right.
        /// </summary>
        public static List<List<Cell>> Rows(IList<Page> pages)
        {
            var rows = new List<List<Cell>>();
            foreach (var page in pages)
            {
                var items = page.Ops.Where(o => (o is TextOp t && !string.IsNullOrEmpty(t.Text)) || o is ImageOp)
                                    .OrderBy(o => o.R.Top).ThenBy(o => o.R.Left);
                var row = new List<PageOp>();
                foreach (var o in items)
                {
                    if (row.Count > 0 && o.R.Top - row[0].R.Top > 2) { rows.Add(Cells(row)); row = new List<PageOp>(); }
                    row.Add(o);
                }
                if (row.Count > 0) rows.Add(Cells(row));
            }
            return rows;
        }

        static List<Cell> Cells(List<PageOp> row)
        {
            return row.OrderBy(x => x.R.Left).Select(c => c is TextOp t ? new Cell { Text = t.Text } : new Cell { Image = ((ImageOp)c).Image }).ToList();
        }

        static IEnumerable<List<string>> TextRows(IList<Page> pages)
        {
            return Rows(pages).Select(r => r.Where(c => c.Text != null).Select(c => c.Text).ToList()).Where(r => r.Count > 0);
        }

        static void WriteText(Stream s, string text, Encoding enc)
        {
            var bytes = enc.GetBytes(text);
            s.Write(bytes, 0, bytes.Length);
            s.Flush();
        }

        static readonly Encoding Utf8 = new UTF8Encoding(false);

        public static void ToFile(string path, Action<Stream> write)
        {
            using (var fs = File.Create(path)) write(fs);
        }

        public static void Csv(Stream s, IList<Page> pages)
        {
            var sb = new StringBuilder();
            foreach (var r in TextRows(pages))
                sb.Append(string.Join(",", r.Select(c => c.IndexOfAny(new[] { ',', '"', '\n', '\r' }) >= 0 ? "\"" + c.Replace("\"", "\"\"") + "\"" : c))).Append("\r\n");
            WriteText(s, sb.ToString(), new UTF8Encoding(true));
        }

        public static void Text(Stream s, IList<Page> pages)
        {
            var sb = new StringBuilder();
            foreach (var r in TextRows(pages)) sb.Append(string.Join("\t", r)).Append("\r\n");
            WriteText(s, sb.ToString(), new UTF8Encoding(true));
        }

        static string Html(string s) { return System.Net.WebUtility.HtmlEncode(s ?? ""); }

        static string HtmlDocument(IList<Page> pages, Func<Image, string> imageSource)
        {
            // The HTML is a bare table of the rows' text and images, with no styles, positions,
            // fills or borders, whereas the vendors' HTML exports keep the report's layout and
            // formatting.
            var sb = new StringBuilder("<!DOCTYPE html>\r\n<html><head><meta charset=\"utf-8\"><title>Report</title></head><body>\r\n<table>\r\n");
            foreach (var r in Rows(pages))
            {
                sb.Append("<tr>");
                foreach (var c in r)
                    sb.Append("<td>").Append(c.Image != null ? "<img src=\"" + imageSource(c.Image) + "\">" : Html(c.Text).Replace("\n", "<br>")).Append("</td>");
                sb.Append("</tr>\r\n");
            }
            return sb.Append("</table>\r\n</body></html>\r\n").ToString();
        }

        static byte[] Png(Image img)
        {
            using (var ms = new MemoryStream()) { img.Save(ms, ImageFormat.Png); return ms.ToArray(); }
        }

        public static void Html(Stream s, IList<Page> pages)
        {
            WriteText(s, HtmlDocument(pages, img => "data:image/png;base64," + Convert.ToBase64String(Png(img))), Utf8);
        }

        /// <summary>MIME HTML: the page as the first part, each image as a further part.</summary>
        public static void Mht(Stream s, IList<Page> pages)
        {
            const string boundary = "----=_StandIn_Report_Part";
            var images = new List<byte[]>();
            string html = HtmlDocument(pages, img => { images.Add(Png(img)); return "image" + images.Count + ".png"; });
            var sb = new StringBuilder();
            sb.Append("MIME-Version: 1.0\r\nContent-Type: multipart/related; boundary=\"" + boundary + "\"; type=\"text/html\"\r\n\r\n");
            sb.Append("--" + boundary + "\r\nContent-Type: text/html; charset=\"utf-8\"\r\nContent-Transfer-Encoding: base64\r\nContent-Location: report.html\r\n\r\n");
            sb.Append(Convert.ToBase64String(Utf8.GetBytes(html), Base64FormattingOptions.InsertLineBreaks)).Append("\r\n\r\n");
            for (int i = 0; i < images.Count; i++)
            {
                sb.Append("--" + boundary + "\r\nContent-Type: image/png\r\nContent-Transfer-Encoding: base64\r\nContent-Location: image" + (i + 1) + ".png\r\n\r\n");
                sb.Append(Convert.ToBase64String(images[i], Base64FormattingOptions.InsertLineBreaks)).Append("\r\n\r\n");
            }
            sb.Append("--" + boundary + "--\r\n");
            WriteText(s, sb.ToString(), Encoding.ASCII);
        }

        static string Rtf(string s)
        {
            var sb = new StringBuilder();
            foreach (char c in s ?? "")
            {
                if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                else if (c == '\n') sb.Append("\\line ");
                else if (c == '\r') { }
                else if (c > 127) sb.Append("\\u").Append((int)(short)c).Append('?');
                else sb.Append(c);
            }
            return sb.ToString();
        }

        public static void Rtf(Stream s, IList<Page> pages)
        {
            // Each row becomes one RTF paragraph of tab-separated cells in Arial 10 pt, whatever
            // the page's fonts, positions and borders; the vendors' RTF exports keep the report's
            // layout.
            var sb = new StringBuilder("{\\rtf1\\ansi\\deff0{\\fonttbl{\\f0 Arial;}}\\f0\\fs20\r\n");
            foreach (var r in Rows(pages))
            {
                foreach (var c in r)
                {
                    if (c.Image != null)
                    {
                        sb.Append("{\\pict\\pngblip\\picw").Append(c.Image.Width).Append("\\pich").Append(c.Image.Height).Append("\r\n");
                        foreach (byte b in Png(c.Image)) sb.Append(b.ToString("x2"));
                        sb.Append("}");
                    }
                    else sb.Append(Rtf(c.Text));
                    sb.Append("\\tab ");
                }
                sb.Append("\\par\r\n");
            }
            WriteText(s, sb.Append("}\r\n").ToString(), Encoding.ASCII);
        }

        /// <summary>Excel 2003 XML (SpreadsheetML), which Excel and LibreOffice open as a workbook.</summary>
        public static void Xls(Stream s, IList<Page> pages)
        {
            // Writes an XML spreadsheet, not the binary Excel 97-2003 workbook that the vendors'
            // XLS exports produce. Only the text of each row reaches the sheet; fills, borders,
            // fonts and images are dropped, and a cell is typed Number whenever its text parses as
            // an invariant-culture double.
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n<?mso-application progid=\"Excel.Sheet\"?>\r\n");
            sb.Append("<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">\r\n<Worksheet ss:Name=\"Report\">\r\n<Table>\r\n");
            foreach (var r in TextRows(pages))
            {
                sb.Append("<Row>");
                foreach (var c in r)
                {
                    bool number = double.TryParse(c, NumberStyles.Float, CultureInfo.InvariantCulture, out _);
                    sb.Append("<Cell><Data ss:Type=\"").Append(number ? "Number" : "String").Append("\">").Append(System.Security.SecurityElement.Escape(c)).Append("</Data></Cell>");
                }
                sb.Append("</Row>\r\n");
            }
            WriteText(s, sb.Append("</Table>\r\n</Worksheet>\r\n</Workbook>\r\n").ToString(), Utf8);
        }

        public static void Png(Stream s, IList<Page> pages)
        {
            using (var bmp = Painter.ToBitmap(pages, 96)) bmp.Save(s, ImageFormat.Png);
        }

        static string F(float v) { return v.ToString("0.##", CultureInfo.InvariantCulture); }

        static string PdfString(string text)
        {
            var sb = new StringBuilder("(");
            foreach (char c in text)
            {
                char ch = c < 256 ? c : '?';
                if (ch == '(' || ch == ')' || ch == '\\') sb.Append('\\').Append(ch);
                else if (ch < 32 || ch > 126) sb.Append('\\').Append(Convert.ToString(ch, 8).PadLeft(3, '0'));
                else sb.Append(ch);
            }
            return sb.Append(')').ToString();
        }

        static string Rgb(Color c) { return F(c.R / 255f) + " " + F(c.G / 255f) + " " + F(c.B / 255f); }

        /// <summary>
        /// A PDF 1.4 file written by hand: one content stream a page, text in Helvetica (WinAnsi),
        /// rectangles, lines and polygons as paths, images as JPEG XObjects.
        /// </summary>
        public static void Pdf(Stream output, IList<Page> pages)
        {
            var objects = new List<byte[]>();
            Func<string, int> add = body => { objects.Add(Encoding.ASCII.GetBytes(body)); return objects.Count; };
            // Fonts are named in the file, not embedded. Every text operation is drawn in
            // Helvetica or Helvetica-Bold whatever its Font, italics and other faces are lost, and
            // PdfString turns any character above 255 into '?'. The vendors' PDF exports draw text
            // in the report's own fonts.
            int fontRegular = add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>");
            int fontBold = add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>");
            int pagesId = objects.Count + 1;
            objects.Add(null);
            var kids = new List<int>();
            var raw = new Dictionary<int, byte[]>();
            foreach (var page in pages)
            {
                var c = new StringBuilder();
                var xobjects = new StringBuilder();
                float H = page.Height;
                foreach (var op in page.Ops)
                {
                    var r = op.R;
                    if (op is RectOp ro)
                    {
                        if (!ro.Fill.IsEmpty && ro.Fill.A > 0)
                            c.Append(Rgb(ro.Fill)).Append(" rg ").Append(F(r.X)).Append(' ').Append(F(H - r.Bottom)).Append(' ').Append(F(r.Width)).Append(' ').Append(F(r.Height)).Append(" re f\n");
                        if (ro.Sides != 0 && ro.BorderWidth > 0 && !ro.Border.IsEmpty)
                        {
                            c.Append(Rgb(ro.Border)).Append(" RG ").Append(F(ro.BorderWidth)).Append(" w\n");
                            if ((ro.Sides & 1) != 0) c.Append(Line(r.Left, r.Top, r.Left, r.Bottom, H));
                            if ((ro.Sides & 2) != 0) c.Append(Line(r.Left, r.Top, r.Right, r.Top, H));
                            if ((ro.Sides & 4) != 0) c.Append(Line(r.Right, r.Top, r.Right, r.Bottom, H));
                            if ((ro.Sides & 8) != 0) c.Append(Line(r.Left, r.Bottom, r.Right, r.Bottom, H));
                        }
                    }
                    else if (op is TextOp to && !string.IsNullOrEmpty(to.Text))
                    {
                        var font = to.Font ?? SystemFonts.DefaultFont;
                        float size = font.SizeInPoints;
                        var lines = to.Text.Replace("\r", "").Split('\n');
                        float lineHeight = size * 1.15f;
                        float block = lines.Length * lineHeight;
                        float y0 = to.VAlign == 1 ? r.Top + (r.Height - block) / 2 : to.VAlign == 2 ? r.Bottom - block : r.Top;
                        c.Append(Rgb(to.Color)).Append(" rg\n");
                        for (int i = 0; i < lines.Length; i++)
                        {
                            float tw = Painter.Measure(lines[i], font).Width;
                            float x = to.HAlign == 1 ? r.Left + (r.Width - tw) / 2 : to.HAlign == 2 ? r.Right - tw : r.Left;
                            float baseline = y0 + i * lineHeight + size * 0.9f;
                            c.Append("BT /").Append(font.Bold ? "F2 " : "F1 ").Append(F(size)).Append(" Tf ")
                             .Append(F(Math.Max(0, x))).Append(' ').Append(F(H - baseline)).Append(" Td ").Append(PdfString(lines[i])).Append(" Tj ET\n");
                        }
                    }
                    else if (op is ImageOp io && io.Image != null && r.Width > 0 && r.Height > 0)
                    {
                        byte[] jpeg;
                        using (var flat = new Bitmap(Math.Max(1, io.Image.Width), Math.Max(1, io.Image.Height)))
                        {
                            using (var g = Graphics.FromImage(flat)) { g.Clear(Color.White); g.DrawImage(io.Image, 0, 0, flat.Width, flat.Height); }
                            using (var ms = new MemoryStream()) { flat.Save(ms, ImageFormat.Jpeg); jpeg = ms.ToArray(); }
                        }
                        int id = add("<< /Type /XObject /Subtype /Image /Width " + io.Image.Width + " /Height " + io.Image.Height +
                                     " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " + jpeg.Length + " >>");
                        raw[id] = jpeg;
                        xobjects.Append("/Im").Append(id).Append(' ').Append(id).Append(" 0 R ");
                        c.Append("q ").Append(F(r.Width)).Append(" 0 0 ").Append(F(r.Height)).Append(' ').Append(F(r.X)).Append(' ').Append(F(H - r.Bottom)).Append(" cm /Im").Append(id).Append(" Do Q\n");
                    }
                    else if (op is LineOp lo)
                    {
                        c.Append(Rgb(lo.Color)).Append(" RG ").Append(F(lo.Width)).Append(" w ").Append(lo.Dash ? "[3 2] 0 d\n" : "\n")
                         .Append(Line(lo.A.X, lo.A.Y, lo.B.X, lo.B.Y, H)).Append(lo.Dash ? "[] 0 d\n" : "");
                    }
                    else if (op is PolyOp po && po.Points.Length > 2)
                    {
                        c.Append(Rgb(po.Fill)).Append(" rg ").Append(F(po.Points[0].X)).Append(' ').Append(F(H - po.Points[0].Y)).Append(" m ");
                        foreach (var p in po.Points.Skip(1)) c.Append(F(p.X)).Append(' ').Append(F(H - p.Y)).Append(" l ");
                        c.Append("h f\n");
                    }
                }
                var content = Encoding.ASCII.GetBytes(c.ToString());
                int contentId = add("<< /Length " + content.Length + " >>");
                raw[contentId] = content;
                kids.Add(add("<< /Type /Page /Parent " + pagesId + " 0 R /MediaBox [0 0 " + F(page.Width) + " " + F(page.Height) + "] " +
                             "/Resources << /Font << /F1 " + fontRegular + " 0 R /F2 " + fontBold + " 0 R >> /XObject << " + xobjects + ">> >> /Contents " + contentId + " 0 R >>"));
            }
            objects[pagesId - 1] = Encoding.ASCII.GetBytes("<< /Type /Pages /Kids [" + string.Join(" ", kids.Select(k => k + " 0 R")) + "] /Count " + kids.Count + " >>");
            int catalog = add("<< /Type /Catalog /Pages " + pagesId + " 0 R >>");

            var ms2 = new MemoryStream();
            Action<string> w = t => { var b = Encoding.ASCII.GetBytes(t); ms2.Write(b, 0, b.Length); };
            w("%PDF-1.4\n");
            ms2.Write(new byte[] { 0x25, 0xE2, 0xE3, 0xCF, 0xD3, 0x0A }, 0, 6);
            var offsets = new long[objects.Count];
            for (int i = 0; i < objects.Count; i++)
            {
                offsets[i] = ms2.Position;
                w((i + 1) + " 0 obj\n");
                ms2.Write(objects[i], 0, objects[i].Length);
                if (raw.TryGetValue(i + 1, out var data)) { w("\nstream\n"); ms2.Write(data, 0, data.Length); w("\nendstream"); }
                w("\nendobj\n");
            }
            long xref = ms2.Position;
            w("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
            foreach (var o in offsets) w(o.ToString("0000000000") + " 00000 n \n");
            w("trailer\n<< /Size " + (objects.Count + 1) + " /Root " + catalog + " 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            ms2.Position = 0;
            ms2.CopyTo(output);
            output.Flush();
        }

        static string Line(float x1, float y1, float x2, float y2, float H)
        {
            return F(x1) + " " + F(H - y1) + " m " + F(x2) + " " + F(H - y2) + " l S\n";
        }
    }
}
