-- Update of the repository database to build 5.7.1025: records-management rights of users and groups (the records tables
-- follow in RTN5.7.1025.sql).
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
ALTER TABLE [dbo].[USERMASTER] ADD [RTNRIGHT] VARCHAR(6) NULL
GO
ALTER TABLE [dbo].[GROUPMASTER] ADD [GROUPRTNRIGHT] VARCHAR(6) NULL
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '5.7.1025'
GO
