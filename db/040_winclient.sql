-- Per-user settings of the client's forms (the navigator's default filter).

CREATE TABLE dbo.stbl_WinClient_UserSettings (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_UserSettings_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_UserSettings PRIMARY KEY,
    Login nvarchar(128) NOT NULL CONSTRAINT DF_stbl_WinClient_UserSettings_Login DEFAULT SUSER_SNAME(),
    Project nvarchar(255) NOT NULL,
    Form nvarchar(255) NOT NULL,
    DefaultFilter nvarchar(max) NULL,
    CONSTRAINT UQ_stbl_WinClient_UserSettings UNIQUE (Login, Project, Form)
);
GO
CREATE VIEW dbo.sviw_WinClient_UserSettings AS
SELECT PrimKey, Login, Project, Form, DefaultFilter FROM dbo.stbl_WinClient_UserSettings
GO
CREATE PROCEDURE dbo.sstp_WinClient_UserSetting_SetDefaultFilter
    @Filter nvarchar(max),
    @Project nvarchar(255),
    @Form nvarchar(255)
AS
SET NOCOUNT ON
UPDATE dbo.stbl_WinClient_UserSettings SET DefaultFilter = @Filter
 WHERE Login = SUSER_SNAME() AND Project = @Project AND Form = @Form
IF @@ROWCOUNT = 0
    INSERT INTO dbo.stbl_WinClient_UserSettings (Login, Project, Form, DefaultFilter) VALUES (SUSER_SNAME(), @Project, @Form, @Filter)
GO
