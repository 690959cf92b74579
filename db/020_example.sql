-- The example module: departments, persons and a file store, each with the view that record sources read and write.

CREATE TABLE dbo.stbl_Example_Departments (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Example_Departments_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Example_Departments PRIMARY KEY,
    Name nvarchar(100) NOT NULL CONSTRAINT UQ_stbl_Example_Departments_Name UNIQUE
);
GO
CREATE TABLE dbo.stbl_Example_Persons (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Example_Persons_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Example_Persons PRIMARY KEY,
    FirstName nvarchar(50) NOT NULL,
    LastName nvarchar(50) NULL,
    Email nvarchar(100) NULL CONSTRAINT UQ_stbl_Example_Persons_Email UNIQUE,
    Born datetime NULL,
    Salary decimal(18,2) NULL,
    IsActive bit NOT NULL CONSTRAINT DF_stbl_Example_Persons_IsActive DEFAULT 1,
    Notes nvarchar(max) NULL,
    DepartmentRef uniqueidentifier NULL CONSTRAINT FK_stbl_Example_Persons_Departments REFERENCES dbo.stbl_Example_Departments (PrimKey),
    Created datetime NOT NULL CONSTRAINT DF_stbl_Example_Persons_Created DEFAULT GETDATE(),
    CreatedBy nvarchar(128) NOT NULL CONSTRAINT DF_stbl_Example_Persons_CreatedBy DEFAULT SUSER_SNAME(),
    Updated datetime NULL,
    UpdatedBy nvarchar(128) NULL
);
GO
CREATE TABLE dbo.stbl_Example_Files (
    PrimKey uniqueidentifier NOT NULL CONSTRAINT DF_stbl_Example_Files_PrimKey DEFAULT NEWID() CONSTRAINT PK_stbl_Example_Files PRIMARY KEY,
    FileName nvarchar(255) NULL,
    FileSize bigint NULL,
    CRC int NULL,
    FileData varbinary(max) NULL,
    Updated datetime NULL CONSTRAINT DF_stbl_Example_Files_Updated DEFAULT GETDATE(),
    CheckedOut datetime NULL,
    CheckedOutBy nvarchar(128) NULL,
    FileRef uniqueidentifier NULL,
    PersonRef uniqueidentifier NULL CONSTRAINT FK_stbl_Example_Files_Persons REFERENCES dbo.stbl_Example_Persons (PrimKey)
);
GO

CREATE VIEW dbo.stbv_Example_Departments AS
SELECT PrimKey, Name FROM dbo.stbl_Example_Departments
GO
-- SearchColumn is what the navigator's quick search filters on.
CREATE VIEW dbo.stbv_Example_Persons AS
SELECT PrimKey, FirstName, LastName, Email, Born, Salary, IsActive, Notes, DepartmentRef,
       FirstName + N' ' + ISNULL(LastName, N'') + N' ' + ISNULL(Email, N'') AS SearchColumn
  FROM dbo.stbl_Example_Persons
GO
CREATE VIEW dbo.stbv_Example_Files AS
SELECT PrimKey, FileName, FileSize, CRC, FileData, Updated, CheckedOut, CheckedOutBy, FileRef, PersonRef
  FROM dbo.stbl_Example_Files
GO

INSERT INTO dbo.stbl_Example_Departments (PrimKey, Name) VALUES
    ('d0000000-0000-0000-0000-000000000001', N'Sales'),
    ('d0000000-0000-0000-0000-000000000002', N'Engineering'),
    ('d0000000-0000-0000-0000-000000000003', N'Support');
GO
INSERT INTO dbo.stbl_Example_Persons (PrimKey, FirstName, LastName, Email, Born, Salary, IsActive, Notes, DepartmentRef, CreatedBy) VALUES
    ('e0000000-0000-0000-0000-000000000001', N'Ada', N'Lind', N'ada.lind@example.com', '1980-04-12', 52000.00, 1, N'Team lead', 'd0000000-0000-0000-0000-000000000001', N'velrevan'),
    ('e0000000-0000-0000-0000-000000000002', N'Bo', N'Berg', N'bo.berg@example.com', '1991-11-03', 47500.50, 1, NULL, 'd0000000-0000-0000-0000-000000000002', N'velrevan'),
    ('e0000000-0000-0000-0000-000000000003', N'Cai', N'Dahl', N'cai.dahl@example.com', '1975-01-30', 61000.00, 0, N'On leave', 'd0000000-0000-0000-0000-000000000002', N'velrevan'),
    ('e0000000-0000-0000-0000-000000000004', N'Dina', N'Eke', N'dina.eke@example.com', NULL, NULL, 1, NULL, 'd0000000-0000-0000-0000-000000000003', N'velrevan');
GO

INSERT INTO dbo.stbl_Database_ConstraintMessages (ConstraintName, Action, Message) VALUES
    (N'FK_stbl_Example_Persons_Departments', 'I', N'The department does not exist.'),
    (N'FK_stbl_Example_Persons_Departments', 'U', N'The department does not exist.'),
    (N'FK_stbl_Example_Persons_Departments', 'D', N'The department still has persons and cannot be deleted.');
GO
