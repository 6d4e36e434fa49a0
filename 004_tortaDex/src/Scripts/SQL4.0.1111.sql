-- Update of the repository database to build 4.0.1111: the first build the updater knows; its schema is the base, nothing to add.
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
UPDATE [dbo].[SETTING] SET [DBVERSION] = '4.0.1111'
GO
