-- System objects that log-on and the data layer call: users, activity log, constraint messages, server date.

CREATE TABLE dbo.stbl_System_Users (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_System_Users_PrimKey DEFAULT NEWID(),
    Login nvarchar(128) NOT NULL CONSTRAINT PK_stbl_System_Users PRIMARY KEY,
    FirstName nvarchar(50) NULL,
    LastName nvarchar(50) NULL,
    Name nvarchar(100) NULL,
    CurrentDomain nvarchar(128) NULL,
    DraftsRef uniqueidentifier NULL,
    SentItemsRef uniqueidentifier NULL,
    SharedArchivedItemsRef uniqueidentifier NULL,
    SenderName nvarchar(100) NULL,
    SenderEmail nvarchar(200) NULL,
    Signature nvarchar(max) NULL,
    IsDeveloper bit NOT NULL CONSTRAINT DF_stbl_System_Users_IsDeveloper DEFAULT 0,
    IsSecurityAdmin bit NOT NULL CONSTRAINT DF_stbl_System_Users_IsSecurityAdmin DEFAULT 0,
    CultureName nvarchar(20) NULL,
    UICultureName nvarchar(20) NULL,
    UserMode nvarchar(20) NULL,
    DefaultCalendarRef uniqueidentifier NULL
);
GO
INSERT INTO dbo.stbl_System_Users (Login, FirstName, LastName, Name, CurrentDomain, DraftsRef, SentItemsRef, SharedArchivedItemsRef,
    SenderName, SenderEmail, Signature, IsDeveloper, IsSecurityAdmin, CultureName, UICultureName, UserMode, DefaultCalendarRef)
VALUES (N'velrevan', N'Vera', N'Velrevan', N'Vera Velrevan', N'Example', 'a0000000-0000-0000-0000-000000000001', 'a0000000-0000-0000-0000-000000000002',
    'a0000000-0000-0000-0000-000000000003', N'Vera Velrevan', N'vera.velrevan@example.com', N'<p>Vera Velrevan</p>', 0, 0, N'en-US', N'en-US', N'Normal', NULL);
GO

CREATE PROCEDURE dbo.sstp_System_Authenticate
    @ClientType varchar(50) = NULL,
    @ClientName varchar(50) = NULL,
    @ClientVersion varchar(20) = NULL
AS
SET NOCOUNT ON
SELECT FirstName, LastName, CurrentDomain, Name, DraftsRef, SentItemsRef, SenderName, SenderEmail,
       IsDeveloper, IsSecurityAdmin, CultureName, UICultureName, UserMode, DefaultCalendarRef, Signature, SharedArchivedItemsRef
  FROM dbo.stbl_System_Users
 WHERE Login = SUSER_SNAME()
GO

CREATE PROCEDURE dbo.sstp_System_SetDomain
    @Domain nvarchar(128)
AS
SET NOCOUNT ON
UPDATE dbo.stbl_System_Users SET CurrentDomain = @Domain WHERE Login = SUSER_SNAME()
GO

CREATE TABLE dbo.stbl_System_ActivityLog (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_System_ActivityLog_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_System_ActivityLog PRIMARY KEY,
    Login nvarchar(128) NULL CONSTRAINT DF_stbl_System_ActivityLog_Login DEFAULT SUSER_SNAME(),
    ClientType nvarchar(50) NULL,
    ClientName nvarchar(100) NULL,
    ClientVersion nvarchar(50) NULL,
    ClientIP nvarchar(50) NULL,
    Action nvarchar(100) NULL,
    Module nvarchar(128) NULL,
    [Group] nvarchar(128) NULL,
    [Object] nvarchar(255) NULL,
    Path nvarchar(1000) NULL,
    QueryString nvarchar(max) NULL,
    Value1 nvarchar(max) NULL,
    Value2 nvarchar(max) NULL,
    SessionID nvarchar(100) NULL,
    TimeElapsed decimal(18,3) NULL,
    Created datetime NOT NULL CONSTRAINT DF_stbl_System_ActivityLog_Created DEFAULT GETDATE()
);
GO
CREATE VIEW dbo.stbv_System_ActivityLog AS
SELECT PrimKey, Login, ClientType, ClientName, ClientVersion, ClientIP, Action, Module, [Group], [Object], Path, QueryString,
       Value1, Value2, SessionID, TimeElapsed, Created
  FROM dbo.stbl_System_ActivityLog
GO

CREATE PROCEDURE dbo.sstp_System_ActivityLog_Insert
    @Login nvarchar(128) = NULL,
    @ClientType nvarchar(50) = NULL,
    @ClientName nvarchar(100) = NULL,
    @ClientVersion nvarchar(50) = NULL,
    @ClientIP nvarchar(50) = NULL,
    @Action nvarchar(100) = NULL,
    @Module nvarchar(128) = NULL,
    @Group nvarchar(128) = NULL,
    @Object nvarchar(255) = NULL,
    @Path nvarchar(1000) = NULL,
    @QueryString nvarchar(max) = NULL,
    @Value1 nvarchar(max) = NULL,
    @Value2 nvarchar(max) = NULL,
    @SessionID nvarchar(100) = NULL,
    @TimeElapsed decimal(18,3) = NULL
AS
SET NOCOUNT ON
INSERT INTO dbo.stbl_System_ActivityLog (Login, ClientType, ClientName, ClientVersion, ClientIP, Action, Module, [Group], [Object],
    Path, QueryString, Value1, Value2, SessionID, TimeElapsed)
VALUES (ISNULL(@Login, SUSER_SNAME()), @ClientType, @ClientName, @ClientVersion, @ClientIP, @Action, @Module, @Group, @Object,
    @Path, @QueryString, @Value1, @Value2, @SessionID, @TimeElapsed)
GO

-- Friendly texts for constraint errors (547), by constraint and action: I insert, U update, D delete.
CREATE TABLE dbo.stbl_Database_ConstraintMessages (
    ConstraintName nvarchar(128) NOT NULL,
    Action char(1) NOT NULL,
    Message nvarchar(400) NOT NULL,
    CONSTRAINT PK_stbl_Database_ConstraintMessages PRIMARY KEY (ConstraintName, Action)
);
GO
CREATE PROCEDURE dbo.sstp_Database_GetConstraintError
    @ConstraintName nvarchar(128),
    @Action char(1)
AS
SET NOCOUNT ON
SELECT ISNULL((SELECT Message FROM dbo.stbl_Database_ConstraintMessages WHERE ConstraintName = @ConstraintName AND Action = @Action),
              N'The change conflicts with the rule ' + @ConstraintName + N'.') AS Message
GO

CREATE VIEW dbo.sviw_System_GetDate AS
SELECT GETDATE() AS SysDate, NEWID() AS PrimKey
GO
