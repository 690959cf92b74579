-- Modules and libraries that the assembly loader (005) downloads: the projects that open a form, and
-- the assemblies with their bytes. The start command publishes the example module's dll into
-- stbl_WinClient_Assemblies (AssemblyData) when it starts the database.

CREATE TABLE dbo.stbl_WinClient_Assemblies (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_Assemblies_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_Assemblies PRIMARY KEY,
    AssemblyName nvarchar(255) NOT NULL,
    FileName nvarchar(255) NOT NULL,
    MajorVersion int NOT NULL,
    MinorVersion int NOT NULL CONSTRAINT DF_stbl_WinClient_Assemblies_MinorVersion DEFAULT 0,
    Status nvarchar(20) NOT NULL CONSTRAINT DF_stbl_WinClient_Assemblies_Status DEFAULT N'Production',
    Compressed bit NOT NULL CONSTRAINT DF_stbl_WinClient_Assemblies_Compressed DEFAULT 0,
    UsedInReports bit NOT NULL CONSTRAINT DF_stbl_WinClient_Assemblies_UsedInReports DEFAULT 0,
    AssemblyData varbinary(max) NULL,
    CONSTRAINT UQ_stbl_WinClient_Assemblies UNIQUE (AssemblyName, MajorVersion)
);
GO
CREATE TABLE dbo.stbl_WinClient_Projects (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_Projects_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_Projects PRIMARY KEY,
    ProjectName nvarchar(128) NOT NULL CONSTRAINT UQ_stbl_WinClient_Projects UNIQUE,
    AssemblyName nvarchar(255) NOT NULL,
    MajorVersion int NOT NULL,
    StartUpForm nvarchar(128) NOT NULL
);
GO
CREATE TABLE dbo.stbl_WinClient_ReportsAssemblies (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_ReportsAssemblies_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_ReportsAssemblies PRIMARY KEY,
    ReportID nvarchar(128) NOT NULL,
    AssemblyName nvarchar(255) NOT NULL
);
GO
CREATE VIEW dbo.stbv_WinClient_ReportsAssemblies AS
SELECT PrimKey, ReportID, AssemblyName FROM dbo.stbl_WinClient_ReportsAssemblies
GO

CREATE PROCEDURE dbo.sstp_WinClient_GetAssemblyDetails
    @ProjectName nvarchar(128)
AS
SET NOCOUNT ON
SELECT P.AssemblyName, P.StartUpForm, A.MajorVersion, A.MinorVersion, A.Status
  FROM dbo.stbl_WinClient_Projects P
  JOIN dbo.stbl_WinClient_Assemblies A ON A.AssemblyName = P.AssemblyName AND A.MajorVersion = P.MajorVersion
 WHERE P.ProjectName = @ProjectName
GO

CREATE PROCEDURE dbo.sstp_WinClient_LoadAssembly
    @AssemblyName nvarchar(255),
    @UICulture nvarchar(20) = NULL,
    @MajorVersion int,
    @LoadSatellites bit = 0
AS
SET NOCOUNT ON
SELECT AssemblyData, Compressed, FileName, MinorVersion, Status
  FROM dbo.stbl_WinClient_Assemblies
 WHERE AssemblyName = @AssemblyName AND MajorVersion = @MajorVersion
GO

CREATE PROCEDURE dbo.sstp_Assemblies_GetCurrentAssembly
    @AssemblyName nvarchar(255),
    @IncludeFileData bit = 0
AS
SET NOCOUNT ON
SELECT TOP (1) AssemblyName, MajorVersion, CASE WHEN @IncludeFileData = 1 THEN AssemblyData ELSE NULL END AS AssemblyData,
       Compressed, UsedInReports
  FROM dbo.stbl_WinClient_Assemblies
 WHERE AssemblyName = @AssemblyName
 ORDER BY MajorVersion DESC
GO

INSERT INTO dbo.stbl_WinClient_Assemblies (AssemblyName, FileName, MajorVersion, MinorVersion, Status)
VALUES (N'Braletix.Example, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null', N'Braletix.Example.dll', 1, 0, N'Production');
GO
INSERT INTO dbo.stbl_WinClient_Projects (ProjectName, AssemblyName, MajorVersion, StartUpForm)
VALUES (N'Example', N'Braletix.Example, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null', 1, N'MainForm');
GO
