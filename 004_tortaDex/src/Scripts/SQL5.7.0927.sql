-- Update of the repository database to build 5.7.0927: profile templates (the updater then gives each cabinet its default profile).
-- Run by tortaDex.exe U on a database of the build before it (the word DVSB stands for the database name).
CREATE TABLE [dbo].[PROFILETEMPLATE] (
    [PROFTEMPID] VARCHAR(10) NOT NULL,
    [PROFILEID] VARCHAR(6) NOT NULL,
    [DEFAULTPROFILE] INT NOT NULL DEFAULT 0,
    CONSTRAINT [PK_PROFILETEMPLATE] PRIMARY KEY ([PROFTEMPID], [PROFILEID])
)
GO
INSERT INTO [dbo].[PROFILETEMPLATE] ([PROFTEMPID], [PROFILEID], [DEFAULTPROFILE]) VALUES ('PF00000001', 'PF0001', 1)
GO
INSERT INTO [dbo].[SEQUENCES] ([SEQNAME], [SEQVAL]) VALUES (N'PROFILETEMPLATE', 1)
GO
UPDATE [dbo].[SETTING] SET [DBVERSION] = '5.7.0927'
GO
