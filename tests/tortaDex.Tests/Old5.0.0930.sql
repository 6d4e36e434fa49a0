-- Test data: a 5.1.1416 database (Old5.1.1416.sql) taken back to build 5.0.0930 by undoing what
-- 5.1.1416 and 5.1.1215 add.
ALTER TABLE [dbo].[USERMASTER] DROP COLUMN [TASKEMAILALERT]
ALTER TABLE [dbo].[CONTAINER] DROP COLUMN [PAGECOUNT]
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '5.0.0930'
GO
