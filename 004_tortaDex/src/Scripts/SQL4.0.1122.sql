-- Update of the repository database to build 4.0.1122: document thumbnails.
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
ALTER TABLE [dbo].[CONTAINER] ADD [THUMBNAIL] VARBINARY(MAX) NULL
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '4.0.1122'
GO
