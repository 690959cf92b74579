-- Reports: the stored layouts and record sources that Braletix.Reporting reads (afReport for XtraReports,
-- afReportAR for ActiveReports), their parameters, the logo and the page settings. Layouts are text in the
-- plain XML formats of the stand-ins (stubs/DevExpress/Reporting/ReportLayout.cs and
-- stubs/ActiveReports/ActiveReport.cs); RecordSource is an afReportRecordSourceCollection as XML.
-- A subreport control names the ReportID of the report it prints; subreports are left out of the
-- list of reports (stbv_WinClient_Reports) that a user opens.

CREATE TABLE dbo.stbl_WinClient_Reports (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_Reports_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_Reports PRIMARY KEY,
    ReportID nvarchar(128) NOT NULL CONSTRAINT UQ_stbl_WinClient_Reports UNIQUE,
    ShortID int NOT NULL,
    Title nvarchar(200) NOT NULL,
    IsAR bit NOT NULL CONSTRAINT DF_stbl_WinClient_Reports_IsAR DEFAULT 0,
    IsSubReport bit NOT NULL CONSTRAINT DF_stbl_WinClient_Reports_IsSubReport DEFAULT 0,
    Version int NOT NULL CONSTRAINT DF_stbl_WinClient_Reports_Version DEFAULT 1,
    DisableActivityLog bit NOT NULL CONSTRAINT DF_stbl_WinClient_Reports_DisableActivityLog DEFAULT 0,
    MenuUsage int NOT NULL CONSTRAINT DF_stbl_WinClient_Reports_MenuUsage DEFAULT 0,
    Layout nvarchar(max) NOT NULL,
    RecordSource nvarchar(max) NOT NULL
);
GO
CREATE VIEW dbo.stbv_WinClient_Reports AS
SELECT PrimKey, ReportID, ShortID, Title, IsAR, Version, DisableActivityLog, MenuUsage FROM dbo.stbl_WinClient_Reports
 WHERE IsSubReport = 0
GO
CREATE VIEW dbo.stbv_WinClient_ReportsVersions AS
SELECT PrimKey, ReportID, Version, RecordSource FROM dbo.stbl_WinClient_Reports
GO

-- The launcher's parameter editors: a lookup when RecordSource (an afRecordSource as XML) and
-- ValueMember are given, a list when Items (one per line) is, else a text or date editor by DataType
-- (String, Integer, Date, Double, Boolean). A where clause takes a value as '?Name'.
CREATE TABLE dbo.stbl_WinClient_ReportsParameters (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_ReportsParameters_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_ReportsParameters PRIMARY KEY,
    ReportID nvarchar(128) NOT NULL,
    Name nvarchar(128) NOT NULL,
    DataType nvarchar(20) NOT NULL,
    Label nvarchar(200) NULL,
    Description nvarchar(400) NULL,
    RecordSource nvarchar(max) NULL,
    ValueMember nvarchar(128) NULL,
    Items nvarchar(max) NULL,
    DefaultValue nvarchar(400) NULL,
    SortOrder int NOT NULL CONSTRAINT DF_stbl_WinClient_ReportsParameters_SortOrder DEFAULT 0,
    CONSTRAINT UQ_stbl_WinClient_ReportsParameters UNIQUE (ReportID, Name)
);
GO
CREATE VIEW dbo.sviw_WinClient_ReportsParameters AS
SELECT PrimKey, ReportID, Name, DataType, Label, Description, RecordSource, ValueMember, Items, DefaultValue, SortOrder
  FROM dbo.stbl_WinClient_ReportsParameters
GO

CREATE TABLE dbo.stbl_WinClient_ReportsLogo (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_ReportsLogo_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_ReportsLogo PRIMARY KEY,
    Logo varbinary(max) NULL
);
GO
CREATE VIEW dbo.stbv_WinClient_ReportsLogo AS
SELECT PrimKey, Logo FROM dbo.stbl_WinClient_ReportsLogo
GO

-- The example's persons with their department's name, for the reports' record sources.
CREATE VIEW dbo.sviw_Example_PersonsWithDepartment AS
SELECT P.PrimKey, P.FirstName, P.LastName, P.Email, P.Salary, P.DepartmentRef, D.Name AS DepartmentName
  FROM dbo.stbl_Example_Persons P
  LEFT JOIN dbo.stbl_Example_Departments D ON D.PrimKey = P.DepartmentRef
GO

-- Page margins in millimetres for every report (NULL keeps the layout's), and the left footer text.
CREATE TABLE dbo.stbl_WinClient_ReportsSettings (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_ReportsSettings_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_ReportsSettings PRIMARY KEY,
    MarginLeft int NULL,
    MarginRight int NULL,
    MarginTop int NULL,
    MarginBottom int NULL,
    ReportLeftFooter nvarchar(400) NULL
);
GO
CREATE VIEW dbo.stbv_WinClient_ReportsSettings AS
SELECT PrimKey, MarginLeft, MarginRight, MarginTop, MarginBottom, ReportLeftFooter FROM dbo.stbl_WinClient_ReportsSettings
GO

-- Table 0: the report; table 1: the user's domain and the footer text.
CREATE PROCEDURE dbo.sstp_WinClient_GetReport
    @ReportID nvarchar(128),
    @IncrementMenuUsage bit = 0
AS
SET NOCOUNT ON
IF @IncrementMenuUsage = 1
    UPDATE dbo.stbl_WinClient_Reports SET MenuUsage = MenuUsage + 1 WHERE ReportID = @ReportID
SELECT ReportID, ShortID, Title, IsAR, Layout, RecordSource, DisableActivityLog
  FROM dbo.stbl_WinClient_Reports
 WHERE ReportID = @ReportID
SELECT (SELECT CurrentDomain FROM dbo.stbl_System_Users WHERE Login = SUSER_SNAME()) AS CurrentDomainName,
       (SELECT TOP (1) ReportLeftFooter FROM dbo.stbl_WinClient_ReportsSettings) AS ReportLeftFooter
GO

CREATE PROCEDURE dbo.sstp_WinClient_ReportsGetInfo
    @ReportID nvarchar(128)
AS
SET NOCOUNT ON
SELECT ReportID, ShortID, Title, IsAR, Layout, RecordSource
  FROM dbo.stbl_WinClient_Reports
 WHERE ReportID = @ReportID
GO

INSERT INTO dbo.stbl_WinClient_ReportsSettings (MarginLeft, MarginRight, MarginTop, MarginBottom, ReportLeftFooter)
VALUES (15, 15, 15, 15, N'Example Ltd.');
GO
INSERT INTO dbo.stbl_WinClient_ReportsLogo (Logo) VALUES (0x89504e470d0a1a0a0000000d49484452000000780000002410020000009ddab54a000003ac4944415478daed9c4148545114868f1181601ba1421c500c29b124044d98ad22d6d0460b528c095a481218418fc031d336069110868b40492c28db5912ba152c41c2128d6830504283d92804ae5afc939ce1785fa3e39438ffb7780c77ee7bf7bc7bff73ee397760b20a8a2fd4df691742f6050738058482268482268482268482261434211434211434211434211434c9400efedfe1fbbcdbf9975babc72bee9774a3e566516fe065cfdb91c99acf3daebbbe94bf1ae88ae996bac1b6a5c73fa265cb919fa5bb6549eacf241917a1df7c9b1cfc94a35b2a864afa0b23aefee71a82e3a73cdd325133dd3e1fe142923d21e8858ec5a9952bbaa531581baadc70f5b772874b308e923d9172408813de74fe7cc2768f486c130f2bf7b84b8c48444a8b66f3bb8fccdd1a6eeaaf7ea29f069e4fbe1bfd7068e8ebd899f7dfb7eb00aed4e8fcf160f8f4ba6e3f3173f16a472e3efbdb83bde561d370cbc4756dcfdd5fd7ea43ebfa4d5d69982b4d3ad9555875ec99b5cdcec6bdeca7af477352795fbc456bcf83e5177d8cd0cec40313974cb20129e0dbb1706fe0469e6b092111f481d452b1f951b46de9926797565beb6f0fdaad3d7039ff7d09fdede8980df4778dab67c35623c9bfaf7e0b3800051dc7c61e4c935e662b71ed06986e5b26eaabfe16513375cb11b7109593b1073dfded89ef5aca3decbed45c5cf7f16c816e41a4c7e7e9e6f996c56e3da2bedaaac3060b0bee72d9efef3c197a6c874d50b760eb744d19dcc0156b21117ddddd05b0694032f62092b9ecd1f7ae76c6aad67a5cb23bda993b75d8b3c99bb604b3870406e3bae2a87f216ec3877539bd6f64740eadc156db18ae95cabc84a8dc2083e2495444bc84cd7d4644fa3645bf24de76258b05d85941a973f72d9d7007f66890dd364a6da832a667636176b16565ae3a5c11f8f3b47820c8de22035e2af124282222e31292941cd8f5be2c0aff52204ab90c482c410435221291e816d1a26673a2c32292b7ed32a54c4472d3726eb34bf6e05ecc03aeab9db1d1b502094a4036b4f475148f4bd9517aa28f4d8a786cf78f120f57b261b75ad7f6adc1168c6b1addd2d863f354588876573260cb659d4f277f06afadb2d508059df6c42379b9eb8c56b7e0f40055bcbe42103607dd5dac3d8888da1258e81f29fd7f31b5727795d770188cbb770ab88c10b4abe0f0973b1612d5b77fdc824be83381f49ddbf8db83f664ec71b9b14bee765c8818cfb1ceb69fc8e2df181046684228684228684228684241134241134241134241134241130a9a100a9a100a9a9074f01b147835c3135071a10000000049454e44ae426082);
GO

-- XtraReports: the persons whose salary is at least MinSalary, each with its department (subreport).
INSERT INTO dbo.stbl_WinClient_Reports (ReportID, ShortID, Title, IsAR, Layout, RecordSource) VALUES (N'rpt_ExamplePersons', 1, N'Persons', 0,
N'<XtraReport Name="rpt_ExamplePersons" ReportUnit="HundredthsOfAnInch" PaperKind="A4" Margins="60,60,60,60">
  <Parameters><Parameter Name="MinSalary" ParameterType="Int32" Value="0" Description="Minimum salary" /></Parameters>
  <TopMarginBand Name="TopMargin" Height="60" />
  <ReportHeaderBand Name="ReportHeader" Height="80">
    <XRPictureBox Name="cLogo" Bounds="0,0,120,36" />
    <XRLabel Name="cReportTitle" Bounds="140,4,400,30" Font="Arial, 16pt, style=Bold" />
    <XRLabel Name="cDomainName" Bounds="540,4,150,20" TextAlignment="TopRight" />
    <XRLabel Name="cLeftHeader" Bounds="0,50,690,20" />
  </ReportHeaderBand>
  <PageHeaderBand Name="PageHeader" Height="26">
    <XRLabel Name="hName" Bounds="0,0,220,22" Text="Name" Font="Arial, 9.75pt, style=Bold" Borders="Bottom" />
    <XRLabel Name="hEmail" Bounds="220,0,320,22" Text="Email" Font="Arial, 9.75pt, style=Bold" Borders="Bottom" />
    <XRLabel Name="hSalary" Bounds="540,0,150,22" Text="Salary" Font="Arial, 9.75pt, style=Bold" Borders="Bottom" TextAlignment="TopRight" />
  </PageHeaderBand>
  <DetailBand Name="Detail" Height="44">
    <XRLabel Name="cFirstName" Bounds="0,2,100,20" Field="FirstName" />
    <XRLabel Name="cLastName" Bounds="100,2,120,20" Field="LastName" />
    <XRLabel Name="cEmail" Bounds="220,2,320,20" Field="Email" />
    <XRLabel Name="cSalary" Bounds="540,2,150,20" Field="Salary" Format="{0:N2}" TextAlignment="TopRight" />
    <XRSubreport Name="rpt_ExampleDepartmentSub" Bounds="20,22,500,20" Tag="PrimKey = ''&lt;%DepartmentRef%&gt;''" />
  </DetailBand>
  <PageFooterBand Name="PageFooter" Height="26">
    <XRLabel Name="cLeftFooter" Bounds="0,4,480,20" Font="Arial, 8pt" />
    <XRLabel Name="cRightFooter" Bounds="490,4,200,20" Font="Arial, 8pt" TextAlignment="TopRight" />
  </PageFooterBand>
  <ReportFooterBand Name="ReportFooter" Height="40">
    <XRLabel Name="cReportFooter" Bounds="0,10,690,20" />
  </ReportFooterBand>
  <BottomMarginBand Name="BottomMargin" Height="60" />
</XtraReport>',
N'<ArrayOfAfReportRecordSource>
  <afReportRecordSource>
    <ViewName>stbv_Example_Persons</ViewName>
    <SelectColumns><Items>
      <afSelectColumn><Name>FirstName</Name></afSelectColumn><afSelectColumn><Name>LastName</Name></afSelectColumn>
      <afSelectColumn><Name>Email</Name></afSelectColumn><afSelectColumn><Name>Salary</Name></afSelectColumn>
      <afSelectColumn><Name>DepartmentRef</Name></afSelectColumn>
    </Items></SelectColumns>
    <OrderByColumns><afOrderByColumn><Name>LastName</Name></afOrderByColumn></OrderByColumns>
    <WhereClause>Salary &gt;= ''?MinSalary''</WhereClause>
    <FilterString />
    <ID>Persons</ID>
    <ParentReportRecordSource>Departments</ParentReportRecordSource>
    <ParentReportLinkFields><afReportRecordSourceLinkField><ParentField>PrimKey</ParentField><ChildField>DepartmentRef</ChildField></afReportRecordSourceLinkField></ParentReportLinkFields>
  </afReportRecordSource>
  <afReportRecordSource>
    <ViewName>stbv_Example_Departments</ViewName>
    <SelectColumns><Items><afSelectColumn><Name>Name</Name></afSelectColumn></Items></SelectColumns>
    <FilterString />
    <ID>Departments</ID>
  </afReportRecordSource>
</ArrayOfAfReportRecordSource>');
GO
INSERT INTO dbo.stbl_WinClient_Reports (ReportID, ShortID, Title, IsAR, IsSubReport, Layout, RecordSource) VALUES (N'rpt_ExampleDepartmentSub', 2, N'Department', 0, 1,
N'<XtraReport Name="rpt_ExampleDepartmentSub" ReportUnit="HundredthsOfAnInch">
  <DetailBand Name="Detail" Height="20">
    <XRLabel Name="cCaption" Bounds="0,0,90,20" Text="Department:" Font="Arial, 8pt, style=Italic" />
    <XRLabel Name="cName" Bounds="90,0,300,20" Field="Name" Font="Arial, 8pt, style=Italic" />
  </DetailBand>
</XtraReport>',
N'<ArrayOfAfReportRecordSource>
  <afReportRecordSource>
    <ViewName>stbv_Example_Departments</ViewName>
    <SelectColumns><Items><afSelectColumn><Name>Name</Name></afSelectColumn></Items></SelectColumns>
    <FilterString />
    <ID>Department</ID>
  </afReportRecordSource>
</ArrayOfAfReportRecordSource>');
GO
INSERT INTO dbo.stbl_WinClient_ReportsParameters (ReportID, Name, DataType, Label, Description, DefaultValue, SortOrder)
VALUES (N'rpt_ExamplePersons', N'MinSalary', N'Integer', N'Minimum salary', N'Persons earning at least this much', N'0', 1);
GO

-- ActiveReports: the departments, each with its persons (subreport), and a chart of the salaries.
INSERT INTO dbo.stbl_WinClient_Reports (ReportID, ShortID, Title, IsAR, Layout, RecordSource) VALUES (N'arpt_ExampleDepartments', 3, N'Departments', 1,
N'<ActiveReportsLayout PaperWidth="8.27" PaperHeight="11.69" Margins="0.6,0.6,0.6,0.6">
  <Section Type="ReportHeader" Name="ReportHeader" Height="0.8">
    <Picture Name="cLogo" Bounds="0,0,1.2,0.36" />
    <Label Name="cReportTitle" Bounds="1.4,0.04,3.6,0.3" Font="Arial,16,Bold" />
    <Label Name="cDomainName" Bounds="5.2,0.04,1.8,0.2" Alignment="Right" />
    <Label Name="cLeftHeader" Bounds="0,0.5,7,0.2" />
  </Section>
  <Section Type="PageHeader" Name="PageHeader" Height="0.3">
    <Label Name="hDepartment" Bounds="0,0.04,3,0.2" Text="Department" Font="Arial,10,Bold" />
  </Section>
  <Section Type="Detail" Name="Detail" Height="0.3">
    <TextBox Name="cName" Bounds="0,0.04,3,0.2" DataField="Name" Font="Arial,10,Bold" />
    <SubReport Name="cPersons" Bounds="0.3,0.26,6,0.04" ReportName="arpt_ExamplePersonsSub" Tag="DepartmentName = ''&lt;%Name%&gt;''" />
  </Section>
  <Section Type="ReportFooter" Name="ReportFooter" Height="2.6">
    <Label Name="hChart" Bounds="0,0.1,3,0.2" Text="Salaries" Font="Arial,10,Bold" />
    <ChartControl Name="cSalaries" Bounds="0,0.35,6,1.9" Tag="Persons" />
    <Label Name="cReportFooter" Bounds="0,2.35,7,0.2" />
  </Section>
  <Section Type="PageFooter" Name="PageFooter" Height="0.3">
    <Label Name="cLeftFooter" Bounds="0,0.05,5,0.2" Font="Arial,8" />
  </Section>
</ActiveReportsLayout>',
N'<ArrayOfAfReportRecordSource>
  <afReportRecordSource>
    <ViewName>stbv_Example_Departments</ViewName>
    <SelectColumns><Items><afSelectColumn><Name>Name</Name></afSelectColumn></Items></SelectColumns>
    <OrderByColumns><afOrderByColumn><Name>Name</Name></afOrderByColumn></OrderByColumns>
    <FilterString />
    <ID>Departments</ID>
  </afReportRecordSource>
  <afReportRecordSource>
    <ViewName>sviw_Example_PersonsWithDepartment</ViewName>
    <SelectColumns><Items>
      <afSelectColumn><Name>FirstName</Name></afSelectColumn><afSelectColumn><Name>Salary</Name></afSelectColumn>
      <afSelectColumn><Name>DepartmentName</Name></afSelectColumn>
    </Items></SelectColumns>
    <OrderByColumns><afOrderByColumn><Name>FirstName</Name></afOrderByColumn></OrderByColumns>
    <FilterString />
    <ID>Persons</ID>
    <ParentReportRecordSource>Departments</ParentReportRecordSource>
    <ParentReportLinkFields><afReportRecordSourceLinkField><ParentField>Name</ParentField><ChildField>DepartmentName</ChildField></afReportRecordSourceLinkField></ParentReportLinkFields>
  </afReportRecordSource>
</ArrayOfAfReportRecordSource>');
GO
INSERT INTO dbo.stbl_WinClient_Reports (ReportID, ShortID, Title, IsAR, IsSubReport, Layout, RecordSource) VALUES (N'arpt_ExamplePersonsSub', 4, N'Persons of a department', 1, 1,
N'<ActiveReportsLayout>
  <Section Type="Detail" Name="Detail" Height="0.22">
    <TextBox Name="cFirstName" Bounds="0,0.02,1.2,0.18" DataField="FirstName" />
    <TextBox Name="cLastName" Bounds="1.2,0.02,1.4,0.18" DataField="LastName" />
    <TextBox Name="cEmail" Bounds="2.6,0.02,2.4,0.18" DataField="Email" />
    <TextBox Name="cSalary" Bounds="5,0.02,1,0.18" DataField="Salary" OutputFormat="N2" Alignment="Right" />
  </Section>
</ActiveReportsLayout>',
N'<ArrayOfAfReportRecordSource>
  <afReportRecordSource>
    <ViewName>sviw_Example_PersonsWithDepartment</ViewName>
    <SelectColumns><Items>
      <afSelectColumn><Name>FirstName</Name></afSelectColumn><afSelectColumn><Name>LastName</Name></afSelectColumn>
      <afSelectColumn><Name>Email</Name></afSelectColumn><afSelectColumn><Name>Salary</Name></afSelectColumn>
    </Items></SelectColumns>
    <OrderByColumns><afOrderByColumn><Name>FirstName</Name></afOrderByColumn></OrderByColumns>
    <FilterString />
    <ID>Persons</ID>
  </afReportRecordSource>
</ArrayOfAfReportRecordSource>');
GO
