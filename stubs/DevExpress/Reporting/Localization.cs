// Stands in for DevExpress WinForms (the localizer bases of XtraPrinting, XtraReports and
// XtraCharts): the project's localizers derive from these and override GetLocalizedString.
using DevExpress.Utils.Localization;

namespace DevExpress.XtraPrinting.Localization
{
    public enum PreviewStringId { None }
    public class PreviewLocalizer : XtraLocalizer<PreviewStringId> { }
}

namespace DevExpress.XtraReports.Localization
{
    public enum ReportStringId { None }
    public class ReportLocalizer : XtraLocalizer<ReportStringId> { }
}

namespace DevExpress.XtraCharts.Localization
{
    public enum ChartStringId { None }
    public class ChartLocalizer : XtraLocalizer<ChartStringId> { }
}
