-- Design-time catalog views, the file store's CRC, and saved pivot layouts with their column sets.

-- The schema as the designers list it (afRecordSourceDesigner, afGridLookupDesigner, afDataObject's dialogs).
CREATE VIEW dbo.sviw_System_Views AS
SELECT v.name, NEWID() AS PrimKey
  FROM sys.views v
GO
CREATE VIEW dbo.sviw_System_ViewsColumns AS
SELECT v.name AS ViewName, c.name, c.column_id, t.name AS TypeName, c.max_length, c.is_nullable, NEWID() AS PrimKey
  FROM sys.views v
  JOIN sys.columns c ON c.object_id = v.object_id
  JOIN sys.types t ON t.user_type_id = c.user_type_id
GO
CREATE VIEW dbo.sviw_System_Procedures AS
SELECT p.name, NEWID() AS PrimKey
  FROM sys.procedures p
GO
CREATE VIEW dbo.sviw_System_ProceduresParameters AS
SELECT p.name AS ProcName, SUBSTRING(pa.name, 2, 128) AS ParamName, t.name AS TypeName, pa.parameter_id, pa.has_default_value, pa.default_value, NEWID() AS PrimKey
  FROM sys.procedures p
  JOIN sys.parameters pa ON pa.object_id = p.object_id
  JOIN sys.types t ON t.user_type_id = pa.user_type_id
GO
CREATE PROCEDURE dbo.sstp_Database_GetBaseTables
    @ViewName nvarchar(128)
AS
SET NOCOUNT ON
SELECT t.name AS TableName
  FROM sys.views v
  JOIN sys.sql_modules m ON m.object_id = v.object_id
  JOIN sys.tables t ON m.definition LIKE '%' + t.name + '%'
 WHERE v.name = @ViewName
 ORDER BY t.name
GO

-- The stored file's CRC and size, and who holds it checked out (afFileHandler compares a local copy with it).
CREATE PROCEDURE dbo.sstp_System_GetFileStoreFilesCRC
    @PrimKey uniqueidentifier
AS
SET NOCOUNT ON
SELECT CRC, FileSize, CheckedOutBy FROM dbo.stbl_Example_Files WHERE PrimKey = @PrimKey
GO

-- Pivot layouts saved per user, project and pivot (afPivotToolbar, SaveLayoutDlg), and each layout's fields.
CREATE TABLE dbo.stbl_WinClient_PivotsLayouts (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_PivotsLayouts_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_PivotsLayouts PRIMARY KEY,
    ProjectName nvarchar(255) NOT NULL,
    PivotName nvarchar(255) NOT NULL,
    Name nvarchar(255) NOT NULL,
    Layout varbinary(max) NULL,
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_WinClient_PivotsLayouts_CreatedBy DEFAULT SUSER_SNAME(),
    CONSTRAINT UQ_stbl_WinClient_PivotsLayouts UNIQUE (CreatedBy, ProjectName, PivotName, Name)
);
GO
CREATE VIEW dbo.sviw_WinClient_PivotsLayouts AS
SELECT PrimKey, ProjectName, PivotName, Name, Layout, CreatedBy
  FROM dbo.stbl_WinClient_PivotsLayouts
 WHERE CreatedBy = SUSER_SNAME()
GO
CREATE TABLE dbo.stbl_WinClient_PivotsColumns (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_PivotsColumns_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_PivotsColumns PRIMARY KEY,
    ProjectName nvarchar(255) NOT NULL,
    PivotName nvarchar(255) NOT NULL,
    LayoutName nvarchar(255) NOT NULL,
    FieldName nvarchar(128) NOT NULL,
    ColumnWidth int NULL,
    PivotLocation nvarchar(50) NULL,
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_WinClient_PivotsColumns_CreatedBy DEFAULT SUSER_SNAME()
);
GO
CREATE VIEW dbo.sviw_WinClient_PivotsColumns AS
SELECT PrimKey, ProjectName, PivotName, LayoutName, FieldName, ColumnWidth, PivotLocation
  FROM dbo.stbl_WinClient_PivotsColumns
 WHERE CreatedBy = SUSER_SNAME()
GO
-- Saves under LayoutName (renamed to NewLayoutName when given), or adds the layout when the user has none by that name.
CREATE PROCEDURE dbo.sstp_WinClient_PivotLayoutSave
    @ProjectName nvarchar(255),
    @PivotName nvarchar(255),
    @LayoutName nvarchar(255) = NULL,
    @NewLayoutName nvarchar(255) = NULL,
    @Layout varbinary(max) = NULL
AS
SET NOCOUNT ON
IF @NewLayoutName IS NULL SET @NewLayoutName = @LayoutName
UPDATE dbo.stbl_WinClient_PivotsLayouts SET Name = @NewLayoutName, Layout = @Layout
 WHERE CreatedBy = SUSER_SNAME() AND ProjectName = @ProjectName AND PivotName = @PivotName AND Name = @LayoutName
IF @@ROWCOUNT = 0
    INSERT INTO dbo.stbl_WinClient_PivotsLayouts (ProjectName, PivotName, Name, Layout) VALUES (@ProjectName, @PivotName, @NewLayoutName, @Layout)
GO
CREATE PROCEDURE dbo.sstp_WinClient_PivotsLayoutsDelete
    @PrimKey uniqueidentifier
AS
SET NOCOUNT ON
DELETE FROM dbo.stbl_WinClient_PivotsColumns
 WHERE CreatedBy = SUSER_SNAME() AND EXISTS (SELECT 1 FROM dbo.stbl_WinClient_PivotsLayouts l WHERE l.PrimKey = @PrimKey AND l.CreatedBy = SUSER_SNAME()
       AND l.ProjectName = stbl_WinClient_PivotsColumns.ProjectName AND l.PivotName = stbl_WinClient_PivotsColumns.PivotName AND l.Name = stbl_WinClient_PivotsColumns.LayoutName)
DELETE FROM dbo.stbl_WinClient_PivotsLayouts WHERE PrimKey = @PrimKey AND CreatedBy = SUSER_SNAME()
GO
CREATE PROCEDURE dbo.sstp_WinClient_PivotsColumnsDelete
    @LayoutName nvarchar(255),
    @ProjectName nvarchar(255),
    @PivotName nvarchar(255)
AS
SET NOCOUNT ON
DELETE FROM dbo.stbl_WinClient_PivotsColumns
 WHERE CreatedBy = SUSER_SNAME() AND LayoutName = @LayoutName AND ProjectName = @ProjectName AND PivotName = @PivotName
GO
CREATE PROCEDURE dbo.sstp_WinClient_PivotsColumnsSave
    @LayoutName nvarchar(255),
    @ProjectName nvarchar(255),
    @PivotName nvarchar(255),
    @FieldName nvarchar(128),
    @ColumnWidth int = NULL,
    @PivotLocation nvarchar(50) = NULL
AS
SET NOCOUNT ON
INSERT INTO dbo.stbl_WinClient_PivotsColumns (ProjectName, PivotName, LayoutName, FieldName, ColumnWidth, PivotLocation)
VALUES (@ProjectName, @PivotName, @LayoutName, @FieldName, @ColumnWidth, @PivotLocation)
GO
