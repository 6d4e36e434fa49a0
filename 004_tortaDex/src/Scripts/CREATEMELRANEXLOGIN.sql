-- SQL login DVSBSA, made again after the 5.0.0930 update (frmUpdateStatus.UpdateScript): the updater
-- replaces the password token below by the sa password, then stores that password as DVSBSa.
IF NOT EXISTS (SELECT * FROM sys.server_principals WHERE name = N'DVSBSA')
BEGIN
    CREATE LOGIN [DVSBSA] WITH PASSWORD = N'<DEFAULT_LOGIN_PASSWORD_PLACEHOLDER>', CHECK_POLICY = OFF, CHECK_EXPIRATION = OFF
END
ELSE
BEGIN
    ALTER LOGIN [DVSBSA] WITH CHECK_EXPIRATION = OFF, CHECK_POLICY = OFF
    ALTER LOGIN [DVSBSA] WITH PASSWORD = N'<DEFAULT_LOGIN_PASSWORD_PLACEHOLDER>'
    ALTER LOGIN [DVSBSA] ENABLE
END
GO
EXEC sp_addsrvrolemember @loginame = N'DVSBSA', @rolename = N'sysadmin'
GO
