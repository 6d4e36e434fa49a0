-- Test data: a 5.0.0930 database (Old5.0.0930.sql, made without FILESTREAM) as build 4.5.0515 had
-- it: one column named in mixed case, as older builds left some, and documents whose files lie
-- below <Docs>\Docs.
EXEC sp_rename 'FOLDERSTRUCTURE.NOTES', 'Notes', 'COLUMN'
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '4.5.0515'
INSERT INTO [dbo].[CONTAINER] ([FILEID], [FILENAME], [FOLDERID], [OWNERID]) VALUES ('FL00000004', N'big.bin', 'FL00000002', 'UR0001')
INSERT INTO [dbo].[WATCHFILEFOLDERSTRUCTURE] ([FFID], [WFID], [FFTYPE], [FFNAME], [PHYSICALPATH]) VALUES ('WF00000001', 1, 'F', N'scan.txt', N'scan.txt')
GO
