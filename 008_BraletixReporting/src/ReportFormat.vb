''' <summary>
''' Output format of afReport.SaveReport and afReportAR.SaveReport. Pdf and PDF are one name in VB;
''' Excel is XLS, so an XLS request reaches afReportAR's Excel export.
''' </summary>
Public Enum ReportFormat
    PDF
    XLS
    HTML
    CSV
    IMAGE
    MHT
    RTF
    TEXT
    Excel = XLS
End Enum
