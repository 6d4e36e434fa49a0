-- Update of the repository database to build 5.5.0726: web settings, flags kept on folders and documents (FLAGASSIGN is moved
-- and dropped by the updater after this script), kind of saved search.
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
ALTER TABLE [dbo].[SETTING] ADD [WEBUSERSETTING] VARBINARY(MAX) NULL
GO
ALTER TABLE [dbo].[USERMASTER] ADD [WEBUSERSETTING] VARBINARY(MAX) NULL
GO
ALTER TABLE [dbo].[FOLDERSTRUCTURE] ADD [FLAGID] INT NULL
GO
ALTER TABLE [dbo].[CONTAINER] ADD [FLAGID] INT NULL
GO
ALTER TABLE [dbo].[SAVESEARCH] ADD [TYPEOFSEARCH] VARCHAR(10) NULL
GO
ALTER TABLE [dbo].[SAVESEARCH] ADD [SHOWCRITERIA] VARCHAR(10) NULL
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '5.5.0726'
GO
