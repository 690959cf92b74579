-- Saved filters, field aliases and record information: what the navigator, the grids, the sort
-- and filter dialogs and SystemInfoDlg read. Tables carry Created/CreatedBy/Updated/UpdatedBy,
-- which sstp_System_GetSystemInfo shows for a record.

CREATE TABLE dbo.stbl_Database_Filters (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Database_Filters_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Database_Filters PRIMARY KEY,
    Login nvarchar(128) NOT NULL CONSTRAINT DF_stbl_Database_Filters_Login DEFAULT SUSER_SNAME(),
    DBObjectID nvarchar(128) NOT NULL,
    FilterName nvarchar(200) NOT NULL,
    FilterCriteria nvarchar(max) NULL,
    Domain nvarchar(128) NULL,
    CrossDomain bit NOT NULL CONSTRAINT DF_stbl_Database_Filters_CrossDomain DEFAULT 0,
    OptionalHeaderText nvarchar(max) NULL,
    OptionalComment nvarchar(max) NULL,
    Created datetime NOT NULL CONSTRAINT DF_stbl_Database_Filters_Created DEFAULT GETDATE(),
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_Database_Filters_CreatedBy DEFAULT SUSER_SNAME(),
    Updated datetime NULL,
    UpdatedBy nvarchar(128) NULL,
    CONSTRAINT UQ_stbl_Database_Filters UNIQUE (Login, DBObjectID, FilterName)
);
GO
-- The current user's filters of the current domain and those saved across domains; the owner
-- manages them.
CREATE VIEW dbo.sviw_Database_MyFilters AS
SELECT f.PrimKey, f.DBObjectID, f.FilterName, f.FilterCriteria, f.Domain, f.CrossDomain, f.OptionalHeaderText,
       f.OptionalComment, N'Manager' AS AccessLevel, f.Login
  FROM dbo.stbl_Database_Filters f
 WHERE f.Login = SUSER_SNAME()
   AND (f.CrossDomain = 1 OR f.Domain IS NULL OR f.Domain = (SELECT u.CurrentDomain FROM dbo.stbl_System_Users u WHERE u.Login = SUSER_SNAME()))
GO

-- Saves a new filter (CreateNew = 1) or changes the one given by PrimKey or by FilterName;
-- a name the user already has for the view is refused with 'FilterAlreadyExists'.
CREATE PROCEDURE dbo.sstp_Database_Filters_Save
    @DBObjectID nvarchar(128),
    @FilterName nvarchar(200),
    @NewFilterName nvarchar(200) = NULL,
    @FilterCriteria nvarchar(max) = NULL,
    @CreateNew bit = 0,
    @CrossDomain bit = NULL,
    @OptionalComment nvarchar(max) = NULL,
    @OptionalHeaderText nvarchar(max) = NULL,
    @PrimKey uniqueidentifier = NULL
AS
SET NOCOUNT ON
DECLARE @Name nvarchar(200)
SET @Name = ISNULL(@NewFilterName, @FilterName)
IF @CreateNew = 1
BEGIN
    IF EXISTS (SELECT * FROM dbo.stbl_Database_Filters WHERE Login = SUSER_SNAME() AND DBObjectID = @DBObjectID AND FilterName = @Name)
    BEGIN
        RAISERROR('FilterAlreadyExists', 16, 1)
        RETURN
    END
    INSERT INTO dbo.stbl_Database_Filters (DBObjectID, FilterName, FilterCriteria, Domain, CrossDomain, OptionalComment, OptionalHeaderText)
    SELECT @DBObjectID, @Name, @FilterCriteria, u.CurrentDomain, ISNULL(@CrossDomain, 0), @OptionalComment, @OptionalHeaderText
      FROM dbo.stbl_System_Users u WHERE u.Login = SUSER_SNAME()
END
ELSE
BEGIN
    IF @PrimKey IS NULL
        SELECT @PrimKey = PrimKey FROM dbo.stbl_Database_Filters WHERE Login = SUSER_SNAME() AND DBObjectID = @DBObjectID AND FilterName = @FilterName
    IF EXISTS (SELECT * FROM dbo.stbl_Database_Filters WHERE Login = SUSER_SNAME() AND DBObjectID = @DBObjectID AND FilterName = @Name AND PrimKey <> @PrimKey)
    BEGIN
        RAISERROR('FilterAlreadyExists', 16, 1)
        RETURN
    END
    UPDATE dbo.stbl_Database_Filters
       SET FilterName = @Name, FilterCriteria = @FilterCriteria, CrossDomain = ISNULL(@CrossDomain, CrossDomain),
           OptionalComment = ISNULL(@OptionalComment, OptionalComment), OptionalHeaderText = ISNULL(@OptionalHeaderText, OptionalHeaderText),
           Updated = GETDATE(), UpdatedBy = SUSER_SNAME()
     WHERE PrimKey = @PrimKey AND Login = SUSER_SNAME()
END
GO
CREATE PROCEDURE dbo.sstp_Database_Filters_Rename
    @PrimKey uniqueidentifier,
    @FilterNewName nvarchar(200)
AS
SET NOCOUNT ON
IF EXISTS (SELECT * FROM dbo.stbl_Database_Filters f WHERE f.Login = SUSER_SNAME() AND f.FilterName = @FilterNewName AND f.PrimKey <> @PrimKey
              AND f.DBObjectID = (SELECT o.DBObjectID FROM dbo.stbl_Database_Filters o WHERE o.PrimKey = @PrimKey))
BEGIN
    RAISERROR('FilterAlreadyExists', 16, 1)
    RETURN
END
UPDATE dbo.stbl_Database_Filters SET FilterName = @FilterNewName, Updated = GETDATE(), UpdatedBy = SUSER_SNAME()
 WHERE PrimKey = @PrimKey AND Login = SUSER_SNAME()
GO
CREATE PROCEDURE dbo.sstp_Database_Filters_Delete
    @PrimKey uniqueidentifier
AS
SET NOCOUNT ON
DELETE FROM dbo.stbl_Database_Filters WHERE PrimKey = @PrimKey AND Login = SUSER_SNAME()
GO

-- The fields of each view that filters and sort dialogs offer, with the caption shown for them.
CREATE TABLE dbo.stbl_Database_Fields (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Database_Fields_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Database_Fields PRIMARY KEY,
    DBObjectID nvarchar(128) NOT NULL,
    FieldName nvarchar(128) NOT NULL,
    FieldAlias nvarchar(128) NULL,
    DataType nvarchar(50) NULL,
    ValueListRecordSource nvarchar(max) NULL,
    ValueListValueMember nvarchar(128) NULL,
    ExcludeFromFilter bit NOT NULL CONSTRAINT DF_stbl_Database_Fields_ExcludeFromFilter DEFAULT 0,
    Created datetime NOT NULL CONSTRAINT DF_stbl_Database_Fields_Created DEFAULT GETDATE(),
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_Database_Fields_CreatedBy DEFAULT SUSER_SNAME(),
    Updated datetime NULL,
    UpdatedBy nvarchar(128) NULL,
    CONSTRAINT UQ_stbl_Database_Fields UNIQUE (DBObjectID, FieldName)
);
GO
CREATE VIEW dbo.sviw_Database_Fields AS
SELECT PrimKey, DBObjectID, FieldName, FieldAlias, DataType, ValueListRecordSource, ValueListValueMember, ExcludeFromFilter
  FROM dbo.stbl_Database_Fields
GO
-- The fields that take part in filters, with their alias in the user's UI culture.
CREATE VIEW dbo.sviw_Database_MY_FieldsWithAlias AS
SELECT f.PrimKey, ISNULL(f.FieldAlias, f.FieldName) AS FieldAlias, u.UICultureName AS UICulture, f.DBObjectID, f.FieldName,
       f.DataType, f.ValueListRecordSource
  FROM dbo.stbl_Database_Fields f
 INNER JOIN dbo.stbl_System_Users u ON u.Login = SUSER_SNAME()
 WHERE f.ExcludeFromFilter = 0
GO
INSERT INTO dbo.stbl_Database_Fields (DBObjectID, FieldName, FieldAlias, DataType) VALUES
    (N'stbv_Example_Persons', N'FirstName', N'First name', N'nvarchar'),
    (N'stbv_Example_Persons', N'LastName', N'Last name', N'nvarchar'),
    (N'stbv_Example_Persons', N'Email', N'E-mail', N'nvarchar'),
    (N'stbv_Example_Persons', N'Born', N'Born', N'datetime'),
    (N'stbv_Example_Persons', N'Salary', N'Salary', N'decimal'),
    (N'stbv_Example_Persons', N'IsActive', N'Active', N'bit'),
    (N'stbv_Example_Persons', N'Notes', N'Notes', N'nvarchar'),
    (N'stbv_Example_Files', N'FileName', N'File name', N'nvarchar'),
    (N'stbv_Example_Files', N'FileSize', N'Size', N'bigint'),
    (N'stbv_Example_Files', N'Updated', N'Updated', N'datetime'),
    (N'stbv_Example_Files', N'CheckedOutBy', N'Checked out by', N'nvarchar');
GO

-- Who created and last changed a record of a table with Created/CreatedBy/Updated/UpdatedBy.
CREATE PROCEDURE dbo.sstp_System_GetSystemInfo
    @UniqueTable nvarchar(128),
    @PrimKey uniqueidentifier
AS
SET NOCOUNT ON
DECLARE @Sql nvarchar(max)
SET @Sql = N'SELECT t.PrimKey, t.Created AS CreatedUserTime, t.CreatedBy, c.Name AS CreatedByName, t.Updated AS UpdatedUserTime, t.UpdatedBy, m.Name AS UpdatedByName'
    + N' FROM dbo.[' + REPLACE(@UniqueTable, N']', N']]') + N'] t'
    + N' LEFT JOIN dbo.stbl_System_Users c ON c.Login = t.CreatedBy'
    + N' LEFT JOIN dbo.stbl_System_Users m ON m.Login = t.UpdatedBy'
    + N' WHERE t.PrimKey = @PrimKey'
EXEC sp_executesql @Sql, N'@PrimKey uniqueidentifier', @PrimKey = @PrimKey
GO

-- Reads a thousand rows, so the client can time what a thousand rows cost on this server.
CREATE PROCEDURE dbo.sstp_WinForms_MaxRecordsSpeedTest
AS
SET NOCOUNT ON
SELECT TOP (1000) PrimKey, Login, Action, Created FROM dbo.stbl_System_ActivityLog ORDER BY Created DESC
GO
