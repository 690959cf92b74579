// Stands in for ActiveReports (DataDynamics.ActiveReports): the document that Run fills with pages,
// its printing, the viewer control that shows it, and the PDF and Excel exports.
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using StandIn.Pages;

namespace DataDynamics.ActiveReports.Document
{
    public class Document
    {
        internal List<StandIn.Pages.Page> pages = new List<StandIn.Pages.Page>();
        internal event EventHandler PagesChanged;

        public string Name { get; set; }
        public PagesCollection Pages { get { return new PagesCollection(pages); } }

        internal void SetPages(List<StandIn.Pages.Page> value)
        {
            pages = value;
            PagesChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Prints the pages; False when the print dialog is cancelled.</summary>
        public bool Print(bool showPrintDialog, bool showPrintProgressDialog, bool usePrintingThread)
        {
            // showPrintProgressDialog and usePrintingThread are ignored here. ActiveReports can
            // show a progress dialog and print on a separate thread.
            return Painter.Print(pages, showPrintDialog, Name);
        }
    }

    /// <summary>A printed page; its size in inches.</summary>
    public class Page
    {
        internal Page(StandIn.Pages.Page page) { Width = page.Width / 72; Height = page.Height / 72; }
        public float Width { get; }
        public float Height { get; }
    }

    public class PagesCollection : IEnumerable<Page>
    {
        readonly List<StandIn.Pages.Page> pages;
        internal PagesCollection(List<StandIn.Pages.Page> pages) { this.pages = pages; }
        public int Count { get { return pages.Count; } }
        public Page this[int index] { get { return new Page(pages[index]); } }
        public IEnumerator<Page> GetEnumerator() { foreach (var p in pages) yield return new Page(p); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}

namespace DataDynamics.ActiveReports.Viewer
{
    /// <summary>Shows the pages of its Document, again each time the report runs.</summary>
    public class Viewer : UserControl
    {
        readonly PageView view = new PageView { Dock = DockStyle.Fill };
        global::DataDynamics.ActiveReports.Document.Document document;

        public Viewer() { Controls.Add(view); }

        public global::DataDynamics.ActiveReports.Document.Document Document
        {
            get { return document; }
            set
            {
                if (document != null) document.PagesChanged -= OnPagesChanged;
                document = value;
                if (document != null) document.PagesChanged += OnPagesChanged;
                OnPagesChanged(this, EventArgs.Empty);
            }
        }

        void OnPagesChanged(object sender, EventArgs e)
        {
            if (InvokeRequired) { BeginInvoke(new EventHandler(OnPagesChanged), sender, e); return; }
            view.Pages = document?.pages;
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Pdf
{
    public class PdfExport
    {
        public void Export(global::DataDynamics.ActiveReports.Document.Document document, string filePath)
        {
            Exporter.ToFile(filePath, s => Export(document, s));
        }

        public void Export(global::DataDynamics.ActiveReports.Document.Document document, Stream stream)
        {
            Exporter.Pdf(stream, document.pages);
        }
    }
}

namespace DataDynamics.ActiveReports.Export.Xls
{
    public enum FileFormat { Xls95, Xls97Plus }

    /// <summary>Writes the document's rows as an Excel 2003 XML workbook whichever FileFormat is set.</summary>
    public class XlsExport
    {
        public FileFormat FileFormat { get; set; } = FileFormat.Xls97Plus;

        public void Export(global::DataDynamics.ActiveReports.Document.Document document, string filePath)
        {
            Exporter.ToFile(filePath, s => Export(document, s));
        }

        public void Export(global::DataDynamics.ActiveReports.Document.Document document, Stream stream)
        {
            // ActiveReports writes a binary Excel file in the format that FileFormat names.
            Exporter.Xls(stream, document.pages);
        }
    }
}
