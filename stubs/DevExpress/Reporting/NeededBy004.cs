// Stands in for DevExpress WinForms (DevExpress.XtraPrinting): the members 004 (Braletix.Win)
// calls that the reporting part of this stand-in does not define, written from those callers.
using System.ComponentModel;
using System.Drawing.Printing;

namespace DevExpress.XtraPrinting
{
    /// <summary>Prints a control (a grid or pivot grid): ShowPreview opens its print preview.</summary>
    public class PrintableComponentLink : Component
    {
        public PrintableComponentLink() : this(new PrintingSystem()) { }
        public PrintableComponentLink(PrintingSystem printingSystem) { PrintingSystem = printingSystem; }
        public PrintingSystem PrintingSystem { get; private set; }
        public object Component { get; set; }
        public PaperKind PaperKind { get; set; } = PaperKind.A4;
        public bool Landscape { get; set; }
        public void CreateDocument() { }
        public void ShowPreview()
        {
            if (Component is DevExpress.XtraGrid.GridControl grid) grid.ShowPrintPreview();
            else if (Component is DevExpress.XtraPivotGrid.PivotGridControl pivot) pivot.ShowPrintPreview();
        }
    }
}
