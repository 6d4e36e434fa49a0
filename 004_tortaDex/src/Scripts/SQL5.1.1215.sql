-- Update of the repository database to build 5.1.1215: page count of documents.
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
ALTER TABLE [dbo].[CONTAINER] ADD [PAGECOUNT] INT NULL
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '5.1.1215'
GO
