-- Update of the repository database to build 5.1.1416: task e-mail alerts per user.
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
ALTER TABLE [dbo].[USERMASTER] ADD [TASKEMAILALERT] VARCHAR(10) NULL
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '5.1.1416'
GO
