-- Mail (Common/Mail and MailInterface), contacts, groups, sharing of saved filters and pivot layouts,
-- domains and redirect links: the objects that the Win library's mail window, address book, CR3,
-- ChangeDomain, Sharing and SharingDlg call.

-- Mail folders: the user's drafts, sent items and the shared archive (stbl_System_Users holds their keys).
CREATE TABLE dbo.stbl_Mail_Folders (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Mail_Folders_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Mail_Folders PRIMARY KEY,
    Login nvarchar(128) NULL,
    Name nvarchar(100) NOT NULL
);
GO
INSERT INTO dbo.stbl_Mail_Folders (PrimKey, Login, Name) VALUES
    ('a0000000-0000-0000-0000-000000000001', N'velrevan', N'Drafts'),
    ('a0000000-0000-0000-0000-000000000002', N'velrevan', N'Sent Items'),
    ('a0000000-0000-0000-0000-000000000003', NULL, N'Shared archive');
GO

CREATE TABLE dbo.stbl_Mail_Messages (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT PK_stbl_Mail_Messages PRIMARY KEY,
    FolderRef uniqueidentifier NOT NULL CONSTRAINT FK_stbl_Mail_Messages_Folders REFERENCES dbo.stbl_Mail_Folders (PrimKey),
    Type nvarchar(20) NOT NULL CONSTRAINT DF_stbl_Mail_Messages_Type DEFAULT N'Draft',
    Subject nvarchar(255) NULL,
    TextHtml nvarchar(max) NULL,
    ReadReceipt bit NOT NULL CONSTRAINT DF_stbl_Mail_Messages_ReadReceipt DEFAULT 0,
    ReplyToAddress nvarchar(400) NULL,
    SenderEmail nvarchar(200) NULL,
    SenderName nvarchar(100) NULL,
    Priority int NOT NULL CONSTRAINT DF_stbl_Mail_Messages_Priority DEFAULT 3,
    Login nvarchar(128) NOT NULL CONSTRAINT DF_stbl_Mail_Messages_Login DEFAULT SUSER_SNAME(),
    Created datetime NOT NULL CONSTRAINT DF_stbl_Mail_Messages_Created DEFAULT GETDATE(),
    Sent datetime NULL
);
GO
CREATE TABLE dbo.stbl_Mail_MessagesRecipients (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Mail_MessagesRecipients_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Mail_MessagesRecipients PRIMARY KEY,
    MessageRef uniqueidentifier NOT NULL,
    Name nvarchar(200) NULL,
    Email nvarchar(200) NOT NULL,
    Type nvarchar(3) NOT NULL,
    SortOrder int NOT NULL CONSTRAINT DF_stbl_Mail_MessagesRecipients_SortOrder DEFAULT 0
);
GO
-- Files of messages (MessageRef) and files filed in mail folders (FolderRef), in the file store's columns.
-- FileRef names the file whose content a copy was taken from.
CREATE TABLE dbo.stbl_Mail_Files (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT PK_stbl_Mail_Files PRIMARY KEY,
    MessageRef uniqueidentifier NULL,
    FolderRef uniqueidentifier NULL,
    FileName nvarchar(255) NULL,
    FileRef uniqueidentifier NULL,
    FileSize bigint NULL,
    CRC int NULL,
    FileData varbinary(max) NULL,
    Updated datetime NULL,
    Created datetime NOT NULL CONSTRAINT DF_stbl_Mail_Files_Created DEFAULT GETDATE()
);
GO
CREATE VIEW dbo.stbv_Mail_Messages AS
SELECT PrimKey, FolderRef, Type, Subject, TextHtml, ReadReceipt, ReplyToAddress, SenderEmail, SenderName, Priority, Created, Sent
  FROM dbo.stbl_Mail_Messages
 WHERE Login = SUSER_SNAME()
GO
CREATE VIEW dbo.stbv_Mail_MessagesFiles AS
SELECT PrimKey, MessageRef, FileName, ISNULL(FileRef, PrimKey) AS FileRef, FileSize, CRC, FileData, Updated, Created
  FROM dbo.stbl_Mail_Files
 WHERE MessageRef IS NOT NULL
GO
CREATE VIEW dbo.stbv_Mail_FoldersFiles AS
SELECT PrimKey, FolderRef, FileName, ISNULL(FileRef, PrimKey) AS FileRef, FileSize, CRC, FileData, Updated, Created
  FROM dbo.stbl_Mail_Files
 WHERE FolderRef IS NOT NULL
GO

CREATE VIEW dbo.sviw_Mail_GetSenderEmailAddresses AS
SELECT PrimKey, SenderEmail, SenderName, Signature
  FROM dbo.stbl_System_Users
 WHERE Login = SUSER_SNAME() AND SenderEmail IS NOT NULL
GO
CREATE PROCEDURE dbo.sstp_Mail_SaveSignature
    @Signature nvarchar(max),
    @Email nvarchar(200)
AS
SET NOCOUNT ON
UPDATE dbo.stbl_System_Users SET Signature = @Signature WHERE Login = SUSER_SNAME() AND SenderEmail = @Email
GO

CREATE PROCEDURE dbo.sstp_afCR3Mail_MessageSave
    @Subject nvarchar(255),
    @TextHTML nvarchar(max),
    @ReadReceipt bit,
    @ReplyToAddress nvarchar(400),
    @FolderRef uniqueidentifier,
    @SenderEMail varchar(200),
    @SenderName nvarchar(100),
    @Priority int,
    @PrimKey uniqueidentifier
AS
SET NOCOUNT ON
UPDATE dbo.stbl_Mail_Messages
   SET Subject = @Subject, TextHtml = @TextHTML, ReadReceipt = @ReadReceipt, ReplyToAddress = @ReplyToAddress, FolderRef = @FolderRef,
       SenderEmail = @SenderEMail, SenderName = @SenderName, Priority = @Priority, Type = N'Draft'
 WHERE PrimKey = @PrimKey
IF @@ROWCOUNT = 0
    INSERT INTO dbo.stbl_Mail_Messages (PrimKey, FolderRef, Type, Subject, TextHtml, ReadReceipt, ReplyToAddress, SenderEmail, SenderName, Priority)
    VALUES (@PrimKey, @FolderRef, N'Draft', @Subject, @TextHTML, @ReadReceipt, @ReplyToAddress, @SenderEMail, @SenderName, @Priority)
GO
CREATE PROCEDURE dbo.sstp_Mail_MessageSaveRecipient
    @MessageRef uniqueidentifier,
    @Name nvarchar(200) = NULL,
    @EMail nvarchar(200),
    @Type varchar(3),
    @SortOrder int = 0
AS
SET NOCOUNT ON
INSERT INTO dbo.stbl_Mail_MessagesRecipients (MessageRef, Name, Email, Type, SortOrder) VALUES (@MessageRef, @Name, @EMail, @Type, @SortOrder)
GO
CREATE PROCEDURE dbo.sstp_Mail_MessageDeleteRecipients
    @MessageRef uniqueidentifier
AS
SET NOCOUNT ON
DELETE FROM dbo.stbl_Mail_MessagesRecipients WHERE MessageRef = @MessageRef
GO
-- A file from disk: the row is made first, the file store then uploads its content by PrimKey.
CREATE PROCEDURE dbo.sstp_Mail_InsertFileAttachment
    @PrimKey uniqueidentifier,
    @MessageRef uniqueidentifier,
    @FileName nvarchar(255),
    @FileRef uniqueidentifier = NULL
AS
SET NOCOUNT ON
INSERT INTO dbo.stbl_Mail_Files (PrimKey, MessageRef, FileName, FileRef) VALUES (@PrimKey, @MessageRef, @FileName, @FileRef)
GO
-- A file already in the file store: its content is copied from the file that FileRef names.
CREATE PROCEDURE dbo.sstp_Mail_InsertFileFromFileStore
    @PrimKey uniqueidentifier,
    @MessageRef uniqueidentifier,
    @FileName nvarchar(255),
    @FileRef uniqueidentifier
AS
SET NOCOUNT ON
INSERT INTO dbo.stbl_Mail_Files (PrimKey, MessageRef, FileName, FileRef, FileSize, CRC, FileData, Updated)
SELECT @PrimKey, @MessageRef, @FileName, @FileRef, FileSize, CRC, FileData, GETDATE()
  FROM dbo.stbl_Mail_Files
 WHERE PrimKey = @FileRef
GO
CREATE PROCEDURE dbo.sstp_Mail_DeleteFileAttachment
    @PrimKey uniqueidentifier
AS
SET NOCOUNT ON
DELETE FROM dbo.stbl_Mail_Files WHERE PrimKey = @PrimKey
GO
-- Sending is the database's: the message leaves the drafts for the folder given (the sent items).
CREATE PROCEDURE dbo.sstp_afCR3Mail_MessageSend
    @MessageRef uniqueidentifier,
    @SaveToFolder uniqueidentifier
AS
SET NOCOUNT ON
UPDATE dbo.stbl_Mail_Messages SET FolderRef = @SaveToFolder, Type = N'Sent', Sent = GETDATE() WHERE PrimKey = @MessageRef
GO
-- Moves a message to FolderRef and puts a copy of it, with its recipients and files, in CopyToFolderRef.
CREATE PROCEDURE dbo.sstp_Mail_MessageMove
    @MessageRef uniqueidentifier,
    @FolderRef uniqueidentifier,
    @CopyToFolderRef uniqueidentifier = NULL,
    @SharedMailArchive bit = 0
AS
SET NOCOUNT ON
UPDATE dbo.stbl_Mail_Messages SET FolderRef = @FolderRef WHERE PrimKey = @MessageRef
IF @CopyToFolderRef IS NOT NULL
BEGIN
    DECLARE @CopyRef uniqueidentifier
    SET @CopyRef = NEWID()
    INSERT INTO dbo.stbl_Mail_Messages (PrimKey, FolderRef, Type, Subject, TextHtml, ReadReceipt, ReplyToAddress, SenderEmail, SenderName, Priority, Login, Sent)
    SELECT @CopyRef, @CopyToFolderRef, Type, Subject, TextHtml, ReadReceipt, ReplyToAddress, SenderEmail, SenderName, Priority, Login, Sent
      FROM dbo.stbl_Mail_Messages WHERE PrimKey = @MessageRef
    INSERT INTO dbo.stbl_Mail_MessagesRecipients (MessageRef, Name, Email, Type, SortOrder)
    SELECT @CopyRef, Name, Email, Type, SortOrder FROM dbo.stbl_Mail_MessagesRecipients WHERE MessageRef = @MessageRef
    INSERT INTO dbo.stbl_Mail_Files (PrimKey, MessageRef, FileName, FileRef, FileSize, CRC, FileData, Updated)
    SELECT NEWID(), @CopyRef, FileName, ISNULL(FileRef, PrimKey), FileSize, CRC, FileData, Updated FROM dbo.stbl_Mail_Files WHERE MessageRef = @MessageRef
END
GO
-- The content of a message, or of a file filed in a folder (IsFile = 1) that is forwarded.
CREATE PROCEDURE dbo.sstp_Mail_Messages_GetMessageContent
    @MessageRef uniqueidentifier,
    @IsFile bit = 0
AS
SET NOCOUNT ON
IF @IsFile = 1
    SELECT 3 AS Priority, N'' AS TextHtml, Created, FileName AS Subject, U.SenderName AS FromName, U.SenderEmail AS FromEmail,
           NULL AS ReplyToAddress, 0 AS ReadReceipt, N'File' AS Type
      FROM dbo.stbl_Mail_Files F, dbo.stbl_System_Users U
     WHERE F.PrimKey = @MessageRef AND U.Login = SUSER_SNAME()
ELSE
    SELECT Priority, TextHtml, Created, Subject, SenderName AS FromName, SenderEmail AS FromEmail, ReplyToAddress, ReadReceipt, Type
      FROM dbo.stbl_Mail_Messages
     WHERE PrimKey = @MessageRef
GO
CREATE PROCEDURE dbo.sstp_Mail_Messages_GetMessageRecipients
    @MessageRef uniqueidentifier
AS
SET NOCOUNT ON
SELECT ISNULL(Name, Email) AS Name, Email, Type
  FROM dbo.stbl_Mail_MessagesRecipients
 WHERE MessageRef = @MessageRef
 ORDER BY Type, SortOrder
GO

-- Contacts: the mail contacts, the persons (internal) and the contact lists of team documents.
CREATE TABLE dbo.stbl_Mail_Contacts (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Mail_Contacts_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Mail_Contacts PRIMARY KEY,
    FirstName nvarchar(50) NULL,
    LastName nvarchar(50) NULL,
    EMailAddress nvarchar(200) NULL,
    Company nvarchar(100) NULL,
    City nvarchar(50) NULL,
    PCode nvarchar(20) NULL,
    MobileNo nvarchar(30) NULL,
    Domain nvarchar(128) NULL,
    DomainGroup nvarchar(128) NULL,
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_Mail_Contacts_CreatedBy DEFAULT SUSER_SNAME()
);
GO
INSERT INTO dbo.stbl_Mail_Contacts (PrimKey, FirstName, LastName, EMailAddress, Company, City, PCode, MobileNo, Domain) VALUES
    ('c0000000-0000-0000-0000-000000000001', N'Per', N'Hansen', N'per.hansen@fabrikam.example', N'Fabrikam', N'Oslo', N'0150', N'+47 400 00 001', N'Example'),
    ('c0000000-0000-0000-0000-000000000002', N'Kari', N'Hansen', N'kari.hansen@fabrikam.example', N'Fabrikam', N'Oslo', N'0150', N'+47 400 00 002', N'Example'),
    ('c0000000-0000-0000-0000-000000000003', N'Olga', N'Ivanova', N'olga.ivanova@contoso.example', N'Contoso', N'Bergen', N'5003', NULL, N'Example');
GO
CREATE VIEW dbo.stbx_Mail_Contacts AS
SELECT PrimKey, FirstName, LastName, EMailAddress, Company, City, PCode, MobileNo, MobileNo AS PhoneMob, Domain, DomainGroup, CreatedBy,
       ISNULL(FirstName, N'') + N' ' + ISNULL(LastName, N'') + N' ' + ISNULL(EMailAddress, N'') + N' ' + ISNULL(Company, N'') AS SearchColumn
  FROM dbo.stbl_Mail_Contacts
GO
CREATE VIEW dbo.aviw_CRM_PersonsMailContacts AS
SELECT PrimKey, FirstName, LastName, Email AS EMailAddress, 1 AS Internal,
       ISNULL(FirstName, N'') + N' ' + ISNULL(LastName, N'') + N' ' + ISNULL(Email, N'') AS SearchColumn
  FROM dbo.stbl_Example_Persons
GO
CREATE VIEW dbo.atbv_CRM_Persons AS
SELECT PrimKey, PrimKey AS PersonId, Email AS Login, FirstName, LastName, Email AS EMailAddress
  FROM dbo.stbl_Example_Persons
GO
-- What the To, Cc and Bcc fields complete from: persons first (Internal), then mail contacts.
CREATE VIEW dbo.sviw_Mail_MessageCR3_Contacts AS
SELECT PrimKey, Email AS EMailAddress, FirstName, LastName, 1 AS Internal FROM dbo.stbl_Example_Persons WHERE IsActive = 1
UNION ALL
SELECT PrimKey, EMailAddress, FirstName, LastName, 0 AS Internal FROM dbo.stbl_Mail_Contacts
GO
CREATE PROCEDURE dbo.sstp_afCR3Mail_GetContactsFromSearchstring
    @SearchFor nvarchar(200)
AS
SET NOCOUNT ON
SELECT ISNULL(LastName, N'') + N', ' + ISNULL(FirstName, N'') AS Name, EMailAddress
  FROM dbo.sviw_Mail_MessageCR3_Contacts
 WHERE EMailAddress LIKE N'%@%'
   AND (EMailAddress LIKE N'%' + @SearchFor + N'%' OR FirstName LIKE N'%' + @SearchFor + N'%' OR LastName LIKE N'%' + @SearchFor + N'%')
 ORDER BY Internal DESC, LastName, FirstName
GO

CREATE TABLE dbo.stbl_TeamDoc_ContactLists (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_TeamDoc_ContactLists_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_TeamDoc_ContactLists PRIMARY KEY,
    TeamDocRef uniqueidentifier NOT NULL,
    TeamDocTitle nvarchar(200) NOT NULL,
    Title nvarchar(200) NOT NULL,
    Domain nvarchar(128) NULL
);
GO
CREATE TABLE dbo.stbl_TeamDoc_ContactListsMembers (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_TeamDoc_ContactListsMembers_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_TeamDoc_ContactListsMembers PRIMARY KEY,
    ContactListRef uniqueidentifier NOT NULL CONSTRAINT FK_stbl_TeamDoc_ContactListsMembers_Lists REFERENCES dbo.stbl_TeamDoc_ContactLists (PrimKey),
    ContactRef uniqueidentifier NOT NULL CONSTRAINT FK_stbl_TeamDoc_ContactListsMembers_Contacts REFERENCES dbo.stbl_Mail_Contacts (PrimKey),
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_TeamDoc_ContactListsMembers_CreatedBy DEFAULT SUSER_SNAME()
);
GO
INSERT INTO dbo.stbl_TeamDoc_ContactLists (PrimKey, TeamDocRef, TeamDocTitle, Title, Domain) VALUES
    ('c1000000-0000-0000-0000-000000000001', 'c2000000-0000-0000-0000-000000000001', N'Fabrikam project', N'Fabrikam contacts', N'Example');
GO
INSERT INTO dbo.stbl_TeamDoc_ContactListsMembers (ContactListRef, ContactRef) VALUES
    ('c1000000-0000-0000-0000-000000000001', 'c0000000-0000-0000-0000-000000000001'),
    ('c1000000-0000-0000-0000-000000000001', 'c0000000-0000-0000-0000-000000000002');
GO
CREATE VIEW dbo.sviw_TeamDoc_ContactLists AS
SELECT PrimKey, TeamDocRef, Title, Domain FROM dbo.stbl_TeamDoc_ContactLists
GO
CREATE VIEW dbo.sviw_TeamDoc_ContactListsMembers AS
SELECT M.PrimKey, M.ContactListRef, C.FirstName, C.LastName, C.EMailAddress, C.EMailAddress AS EMail, C.MobileNo, C.MobileNo AS PhoneMob,
       C.Domain, M.CreatedBy
  FROM dbo.stbl_TeamDoc_ContactListsMembers M
  JOIN dbo.stbl_Mail_Contacts C ON C.PrimKey = M.ContactRef
GO
-- The team documents that have contact lists.
CREATE PROCEDURE dbo.sstp_Sms_GroupSMS_GetCListsTDs
AS
SET NOCOUNT ON
SELECT DISTINCT TeamDocTitle AS Title, TeamDocRef AS PrimKey FROM dbo.stbl_TeamDoc_ContactLists ORDER BY TeamDocTitle
GO

-- Groups: named groups, and one personal group for each user (Login set).
CREATE TABLE dbo.stbl_System_Groups (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_System_Groups_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_System_Groups PRIMARY KEY,
    GroupID nvarchar(128) NOT NULL CONSTRAINT UQ_stbl_System_Groups_GroupID UNIQUE,
    Name nvarchar(200) NOT NULL,
    Domain nvarchar(128) NULL,
    Login nvarchar(128) NULL
);
GO
CREATE TABLE dbo.stbl_System_GroupsMembers (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_System_GroupsMembers_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_System_GroupsMembers PRIMARY KEY,
    GroupRef uniqueidentifier NOT NULL CONSTRAINT FK_stbl_System_GroupsMembers_Groups REFERENCES dbo.stbl_System_Groups (PrimKey),
    Login nvarchar(128) NOT NULL
);
GO
INSERT INTO dbo.stbl_System_Groups (PrimKey, GroupID, Name, Domain, Login) VALUES
    ('b0000000-0000-0000-0000-000000000001', N'Sales', N'Sales team', N'Example', NULL),
    ('b0000000-0000-0000-0000-000000000002', N'Support', N'Support team', N'Example', NULL),
    ('b0000000-0000-0000-0000-000000000003', N'velrevan', N'Vera Velrevan', N'Example', N'velrevan');
GO
INSERT INTO dbo.stbl_System_GroupsMembers (GroupRef, Login) VALUES
    ('b0000000-0000-0000-0000-000000000001', N'velrevan'),
    ('b0000000-0000-0000-0000-000000000003', N'velrevan');
GO
CREATE VIEW dbo.sviw_System_GroupsLookup AS
SELECT PrimKey, Name, Login, Domain FROM dbo.stbl_System_Groups
GO
CREATE VIEW dbo.sviw_Security_GroupsExclPersonal AS
SELECT PrimKey, GroupID, Name, Domain FROM dbo.stbl_System_Groups WHERE Login IS NULL
GO
CREATE VIEW dbo.sviw_System_GroupsMembersContacts AS
SELECT M.PrimKey, M.GroupRef, U.FirstName, U.LastName, U.SenderEmail AS EmailAddress
  FROM dbo.stbl_System_GroupsMembers M
  JOIN dbo.stbl_System_Users U ON U.Login = M.Login
GO

-- Who may use a saved filter (stbl_Database_Filters) or a pivot layout besides its owner.
CREATE TABLE dbo.stbl_Database_FiltersPermissions (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Database_FiltersPermissions_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Database_FiltersPermissions PRIMARY KEY,
    FilterRef uniqueidentifier NOT NULL,
    GroupRef uniqueidentifier NOT NULL CONSTRAINT FK_stbl_Database_FiltersPermissions_Groups REFERENCES dbo.stbl_System_Groups (PrimKey),
    AccessLevel nvarchar(20) NOT NULL,
    CONSTRAINT UQ_stbl_Database_FiltersPermissions UNIQUE (FilterRef, GroupRef)
);
GO
CREATE VIEW dbo.sviw_Database_FiltersPermissions AS
SELECT P.PrimKey, P.FilterRef, P.GroupRef, G.Name, G.Login, P.AccessLevel
  FROM dbo.stbl_Database_FiltersPermissions P
  JOIN dbo.stbl_System_Groups G ON G.PrimKey = P.GroupRef
GO
CREATE PROCEDURE dbo.sstp_Database_FiltersPermissions_AddGroup
    @FilterRef uniqueidentifier,
    @GroupRef uniqueidentifier,
    @AccessLevel nvarchar(20)
AS
SET NOCOUNT ON
UPDATE dbo.stbl_Database_FiltersPermissions SET AccessLevel = @AccessLevel WHERE FilterRef = @FilterRef AND GroupRef = @GroupRef
IF @@ROWCOUNT = 0
    INSERT INTO dbo.stbl_Database_FiltersPermissions (FilterRef, GroupRef, AccessLevel) VALUES (@FilterRef, @GroupRef, @AccessLevel)
GO
CREATE TABLE dbo.stbl_WinClient_PivotsPermissions (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_PivotsPermissions_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_PivotsPermissions PRIMARY KEY,
    ProjectName nvarchar(128) NOT NULL,
    PivotName nvarchar(200) NOT NULL,
    GroupRef uniqueidentifier NOT NULL CONSTRAINT FK_stbl_WinClient_PivotsPermissions_Groups REFERENCES dbo.stbl_System_Groups (PrimKey),
    AccessLevel nvarchar(20) NOT NULL,
    CONSTRAINT UQ_stbl_WinClient_PivotsPermissions UNIQUE (ProjectName, PivotName, GroupRef)
);
GO
CREATE VIEW dbo.sviw_WinClient_PivotsPermissions AS
SELECT P.PrimKey, P.ProjectName, P.PivotName, P.GroupRef, G.Name, G.Login, P.AccessLevel
  FROM dbo.stbl_WinClient_PivotsPermissions P
  JOIN dbo.stbl_System_Groups G ON G.PrimKey = P.GroupRef
GO
CREATE PROCEDURE dbo.sstp_WinClient_PivotsPermissions_AddGroup
    @ProjectName nvarchar(128),
    @PivotName nvarchar(200),
    @GroupRef uniqueidentifier,
    @AccessLevel nvarchar(20)
AS
SET NOCOUNT ON
UPDATE dbo.stbl_WinClient_PivotsPermissions SET AccessLevel = @AccessLevel
 WHERE ProjectName = @ProjectName AND PivotName = @PivotName AND GroupRef = @GroupRef
IF @@ROWCOUNT = 0
    INSERT INTO dbo.stbl_WinClient_PivotsPermissions (ProjectName, PivotName, GroupRef, AccessLevel) VALUES (@ProjectName, @PivotName, @GroupRef, @AccessLevel)
GO

-- Domains the user works in, and the projects that each domain's navigation offers.
CREATE TABLE dbo.stbl_System_Domains (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_System_Domains_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_System_Domains PRIMARY KEY,
    Domain nvarchar(128) NOT NULL CONSTRAINT UQ_stbl_System_Domains UNIQUE,
    Name nvarchar(200) NOT NULL
);
GO
CREATE TABLE dbo.stbl_System_DomainsUsers (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_System_DomainsUsers_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_System_DomainsUsers PRIMARY KEY,
    Domain nvarchar(128) NOT NULL,
    Login nvarchar(128) NOT NULL
);
GO
CREATE TABLE dbo.stbl_WinClient_Navigation (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_WinClient_Navigation_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_WinClient_Navigation PRIMARY KEY,
    Domain nvarchar(128) NOT NULL,
    ProjectId nvarchar(128) NOT NULL
);
GO
INSERT INTO dbo.stbl_System_Domains (Domain, Name) VALUES (N'Example', N'Example company'), (N'Sales', N'Sales office');
GO
INSERT INTO dbo.stbl_System_DomainsUsers (Domain, Login) VALUES (N'Example', N'velrevan'), (N'Sales', N'velrevan');
GO
INSERT INTO dbo.stbl_WinClient_Navigation (Domain, ProjectId) VALUES (N'Example', N'Example'), (N'Sales', N'Example');
GO
CREATE VIEW dbo.sviw_System_MyDomains AS
SELECT D.PrimKey, D.Domain, D.Name
  FROM dbo.stbl_System_Domains D
  JOIN dbo.stbl_System_DomainsUsers U ON U.Domain = D.Domain
 WHERE U.Login = SUSER_SNAME()
GO
CREATE VIEW dbo.sviw_WinClient_Navigation_CurrentDomainItems AS
SELECT N.PrimKey, N.ProjectId
  FROM dbo.stbl_WinClient_Navigation N
  JOIN dbo.stbl_System_Users U ON U.CurrentDomain = N.Domain
 WHERE U.Login = SUSER_SNAME()
GO

-- Links to a place in the client (CR3.GenerateRedirectPrimKey): the key is what a link carries.
CREATE TABLE dbo.stbl_System_RedirectLinks (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT PK_stbl_System_RedirectLinks PRIMARY KEY,
    Link nvarchar(1000) NOT NULL,
    Parameters nvarchar(max) NULL,
    TabCaption nvarchar(200) NULL,
    Domain nvarchar(128) NULL,
    AutoChangeDomain bit NOT NULL CONSTRAINT DF_stbl_System_RedirectLinks_AutoChangeDomain DEFAULT 1,
    Platform nvarchar(50) NULL,
    Login nvarchar(128) NOT NULL CONSTRAINT DF_stbl_System_RedirectLinks_Login DEFAULT SUSER_SNAME(),
    Created datetime NOT NULL CONSTRAINT DF_stbl_System_RedirectLinks_Created DEFAULT GETDATE()
);
GO
CREATE VIEW dbo.sviw_System_RedirectLinks AS
SELECT PrimKey, Link, Parameters, TabCaption, Domain, AutoChangeDomain, Platform, Login, Created FROM dbo.stbl_System_RedirectLinks
GO
CREATE PROCEDURE dbo.sstp_System_RedirectLinks_Save
    @Link nvarchar(1000),
    @Parameters nvarchar(max) = NULL,
    @TabCaption nvarchar(200) = NULL,
    @Domain nvarchar(128) = NULL,
    @AutoChangeDomain bit = 1,
    @Platform nvarchar(50) = NULL,
    @PrimKey uniqueidentifier = NULL
AS
SET NOCOUNT ON
IF @PrimKey IS NULL
    SET @PrimKey = NEWID()
IF @Domain IS NULL
    SET @Domain = (SELECT CurrentDomain FROM dbo.stbl_System_Users WHERE Login = SUSER_SNAME())
UPDATE dbo.stbl_System_RedirectLinks
   SET Link = @Link, Parameters = @Parameters, TabCaption = @TabCaption, Domain = @Domain, AutoChangeDomain = @AutoChangeDomain, Platform = @Platform
 WHERE PrimKey = @PrimKey
IF @@ROWCOUNT = 0
    INSERT INTO dbo.stbl_System_RedirectLinks (PrimKey, Link, Parameters, TabCaption, Domain, AutoChangeDomain, Platform)
    VALUES (@PrimKey, @Link, @Parameters, @TabCaption, @Domain, @AutoChangeDomain, @Platform);
SELECT @PrimKey AS PrimKey
GO
