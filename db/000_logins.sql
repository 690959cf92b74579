-- The SQL login of the programs and tests (user velrevan). Run in the application database.
CREATE LOGIN [velrevan] WITH PASSWORD = N'Velrevan#2026', CHECK_POLICY = OFF;
GO
CREATE USER [velrevan] FOR LOGIN [velrevan];
GO
ALTER ROLE [db_owner] ADD MEMBER [velrevan];
GO
