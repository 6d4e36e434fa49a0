-- SQL login DVSBSA used by the server manager, the services and the clients.
-- The callers replace the password token of the statements below by the login's password before
-- they run this script;
-- it may run again when the login already exists (then only the password is set).
-- DVSBSA detaches, attaches, backs up, restores and kills sessions, so it is a sysadmin and
-- needs no user of its own in the repository database.
IF NOT EXISTS (SELECT * FROM sys.server_principals WHERE name = N'DVSBSA')
BEGIN
    CREATE LOGIN [DVSBSA] WITH PASSWORD = N'DVSBSA_8uSr@CLd8', CHECK_POLICY = OFF, CHECK_EXPIRATION = OFF
END
ELSE
BEGIN
    ALTER LOGIN [DVSBSA] WITH CHECK_EXPIRATION = OFF, CHECK_POLICY = OFF
    ALTER LOGIN [DVSBSA] WITH PASSWORD = N'DVSBSA_8uSr@CLd8'
    ALTER LOGIN [DVSBSA] ENABLE
END
GO
EXEC sp_addsrvrolemember @loginame = N'DVSBSA', @rolename = N'sysadmin'
GO
