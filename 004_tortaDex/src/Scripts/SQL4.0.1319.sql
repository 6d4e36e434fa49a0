-- Update of the repository database to build 4.0.1319: folders know whether they have sub-folders.
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
ALTER TABLE [dbo].[FOLDERSTRUCTURE] ADD [HASCHILD] BIT NOT NULL DEFAULT 0
GO
UPDATE [dbo].[FOLDERSTRUCTURE] SET [HASCHILD] = 1 WHERE [FOLDERID] IN (SELECT [FOLDERHEADER] FROM [dbo].[FOLDERSTRUCTURE] WHERE [FOLDERHEADER] IS NOT NULL)
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '4.0.1319'
GO
