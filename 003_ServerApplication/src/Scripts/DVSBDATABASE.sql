-- Creates the repository database DVSB on a new instance (setupStatus.CreateDatabase_Table_functions).
-- The setup replaces "C:\DVSB Data\DB" (data and log files) and then "C:\DVSB Data" (FILESTREAM
-- container) by the chosen documents location before it runs this script on master.
USE [master]
GO
CREATE DATABASE [DVSB] ON PRIMARY
( NAME = N'DVSB', FILENAME = N'C:\DVSB Data\DB\DVSB.mdf', SIZE = 10MB, FILEGROWTH = 10% ),
FILEGROUP [DVFStream] CONTAINS FILESTREAM DEFAULT
( NAME = N'DVFStream', FILENAME = N'C:\DVSB Data\DVFStream' )
LOG ON
( NAME = N'DVSB_log', FILENAME = N'C:\DVSB Data\DB\DVSB_log.ldf', SIZE = 5MB, FILEGROWTH = 10% )
GO
USE [DVSB]
GO
CREATE FULLTEXT CATALOG [DVSB_Catalog] AS DEFAULT
GO
