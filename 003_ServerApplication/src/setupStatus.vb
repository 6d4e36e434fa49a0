Imports System.Threading
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.ServiceProcess
Imports System.Reflection
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Xml
Imports Microsoft.Win32
Imports DVCommon
Imports DBOperation
Imports System.DirectoryServices

''' <summary>
''' Runs the whole server setup on a worker thread started from Load, and shows each stage on this
''' form by invoking changeLables on the UI thread through the showDispaly delegate. Installer reads
''' and decrypts the settings from the server's HKLM registry key into the shared fields. It then
''' either installs a named SQL Server instance (download, extract, silent setup) or reuses an
''' existing one, and creates, attaches or extends the database. Afterwards it registers the Windows
''' services with InstallUtil, adds firewall entries and creates backup tasks. Most helpers read
''' those fields rather than parameters, so they depend on Installer having filled them. On failure
''' the form switches to a failure state whose buttons clear registry values and end the process.
''' </summary>
Public Class setupStatus
    ''' <summary>
    ''' Loaded from the InstallDBbyUs registry value. When True, setup installs and owns the named
    ''' instance: it detaches old copies, creates the database folder, schedules backups and adds
    ''' firewall entries for the instance. When False, it works against an instance that is already
    ''' there.
    ''' </summary>
    Dim blnInstallDBbyUs As Boolean
    ''' <summary>
    ''' When False, CreateDatabase_Table_functions builds the schema. When True, the existing files
    ''' are attached, or a FILESTREAM filegroup is added to the existing database.
    ''' </summary>
    Dim blnDBExists As Boolean
    Dim blnFileStreamExist As Boolean
    ''' <summary>
    ''' Decrypted login secret that replaces the fixed token in the login-creation script, with
    ''' single quotes doubled.
    ''' </summary>
    Dim DVSBsa As String
    Dim saPwd As String
    Dim dbAdminPwd As String
    Dim databaseUser As String
    Dim DBName As String
    Dim sqlInstanceName As String
    Dim strDocsLocation As String
    Dim blnDocsLocal_Network As Boolean
    Dim DSusername As String
    Dim DSpwd As String
    Dim searchEngineStatus As Int16
    Dim searchEngineUserInput As Int16
    Public Delegate Sub DisplayPer(ByVal val As Long)
    ''' <summary>
    ''' Wraps changePercentage. It is created in the download overload and passed to Invoke, so
    ''' label updates run on the UI thread rather than the worker thread.
    ''' </summary>
    Dim showPercentage As DisplayPer
    Public Delegate Function DisplaySafe(ByVal type As String, ByVal blnStartStop As Boolean, ByVal Wsearch As Boolean) As Boolean
    ''' <summary>
    ''' Wraps changeLables and is set at the top of Installer. Every Invoke in this class
    ''' (Installer, SqlDownloading, UnRARFile) passes it, so nothing may call Invoke with it before
    ''' Installer has run that line.
    ''' </summary>
    Dim showDispaly As DisplaySafe
    ''' <summary>
    ''' Shared connection. CreateDatabase_Table_functions opens it, and Default_xmlIcon writes
    ''' through it before the Finally block there closes it. Installer and dropDatabase also replace
    ''' it with their own connections.
    ''' </summary>
    Dim conn As SqlConnection
    ''' <summary>
    ''' SMO server bound to conn. Its ConnectionContext runs the embedded multi-batch scripts.
    ''' </summary>
    Dim sqlServer As Server
    ''' <summary>
    ''' Set to 32 or 64 by SqlDownloading, or by the branch for an existing instance.
    ''' CLR_SMO_installation and powershell_installation_WIN2003 act only for these values; while it
    ''' is still 0, neither runs anything.
    ''' </summary>
    Dim OS_type As Integer
    Dim dbExistForDetach As Boolean = True
    ''' <summary>
    ''' Set by the caller before the form loads. When True, Installer calls AddFireWallException
    ''' after the services are registered.
    ''' </summary>
    Public blnFireWall As Boolean
    ''' <summary>
    ''' Backup account name and password. Read only when the backup_network value exists, and used
    ''' both as the SQL service account and as the account for the scheduled backup tasks.
    ''' </summary>
    Dim bkUserName As String
    Dim bkPwd As String
    ''' <summary>
    ''' Account used for the full-text service when the win2003User registry value is present.
    ''' </summary>
    Dim win2003User As String
    Dim win2003Pwd As String
    ''' <summary>
    ''' Culture name from LNCULTURE. Only "tr-TR" changes behaviour: it adds the Turkish_CI_AS
    ''' collation, loads the OS full-text resources and runs the helper with "T".
    ''' </summary>
    Dim blnCulture As String

    ''' <summary>
    ''' Bracket-quotes an identifier for dynamic T-SQL by doubling any closing bracket. For example,
    ''' "my]db" becomes "[my]]db]". Appending "" turns Nothing into an empty string, so the result
    ''' is "[]" rather than an exception.
    ''' </summary>
    Private Shared Function QuoteName(ByVal name As String) As String
        Return "[" & (name & "").Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Acts as the finish button. After a failure it rolls back the database location and name and
    ''' terminates the process; otherwise it only closes the form.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        DialogResult = Windows.Forms.DialogResult.OK
        ' lblFail is shown only by the FAIL and FAILSQL states of changeLables, so this branch
        ' runs only after a failed setup.
        If lblFail.Visible Then
            Try
                ' The documents folder is removed only when no .mdf was placed in it.
                ' ThrowIfDirectoryNonEmpty also means only an empty folder goes to the Recycle
                ' Bin; any error is ignored.
                If Not File.Exists(strDocsLocation & "\DB\" & DBName & ".mdf") Then
                    My.Computer.FileSystem.DeleteDirectory(strDocsLocation, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty, FileIO.RecycleOption.SendToRecycleBin)

                End If
            Catch ex As Exception

            End Try
            ' Clearing DBName before End leaves the registry without a database name for the next
            ' run. End stops the process at once, without running later form code.
            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            reg.SetValue("DBName", "")
            End
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears DBName, then opens SQL Server setup's summary log at a fixed path through the shell's
    ''' file association.
    ''' </summary>
    Private Sub cmdOpenLogFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpenLogFile.Click
        Try
            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            reg.SetValue("DBName", "")
            Process.Start("C:\Program Files\Microsoft SQL Server\100\Setup Bootstrap\Log\Summary.txt")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' End terminates the whole application immediately. It is shown only in the SQLFAIL state, so
    ''' setup cannot continue from here.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        End
    End Sub

    ''' <summary>
    ''' Opens the help page for a failed SQL setup in the default browser through the shell. Errors
    ''' are logged and optionally shown.
    ''' </summary>
    Private Sub cmdSqlFailHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSqlFailHelp.Click
        Try
            Process.Start("http://www.vendor.example/redir/sb/sqlsetupfail.TS.redir.htm")
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Installer runs on a new foreground thread so the form keeps painting during long installs.
    ''' All UI changes from that thread go through Invoke; any failure to start the thread is
    ''' ignored.
    ''' </summary>
    Private Sub setupStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim t As New Thread(AddressOf Installer)
            t.Start()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Main pipeline, in order: read settings, prepare SQL Server, clear old attachments, create or
    ''' attach the database, reset the admin password, register services, then add firewall entries,
    ''' schedule backups and clean up the registry. An exception anywhere outside the inner
    ''' SQL-install try lands in the last catch, which shows the FAIL state.
    ''' </summary>
    Public Sub Installer()
        Dim sqlInstall As String
        Dim serviceCmd As String

        Try
            ' Must be assigned before any Invoke call below, including the calls inside
            ' SqlDownloading and UnRARFile.
            showDispaly = New DisplaySafe(AddressOf changeLables)

            ' Each value is read from a freshly opened key. If the key is missing, OpenSubKey
            ' returns Nothing and GetValue throws, which sends control to the FAIL state. Registry
            ' strings are converted implicitly to Boolean for the bln fields.
            blnInstallDBbyUs = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("InstallDBbyUs")
            saPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd")
            saPwd = Decrypt(saPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            sqlInstanceName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
            dbAdminPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Adminpwd")
            dbAdminPwd = Decrypt(dbAdminPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            DBName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
            blnDBExists = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBExists")
            strDocsLocation = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation")
            blnFileStreamExist = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("FileStreamExist")
            blnCulture = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE")
            DVSBsa = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
            DVSBsa = Decrypt(DVSBsa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            databaseUser = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBUser")

            ' Three paths: install a new instance, reuse the instance this setup installed
            ' earlier, or use a SQL Server that setup does not own (Else below).
            If blnInstallDBbyUs = True Then
                ' When checkSQLServiceExists returns False, the instance is installed from
                ' scratch.
                If checkSQLServiceExists() = False Then
                    Try

                        ' SqlDownloading returning False means the download failed and FAILSQL is
                        ' already shown, so Installer stops quietly. UnRARFile returns False only
                        ' after the user accepts a retry, which deletes the archive, so the loop
                        ' downloads again. True means SETUP.exe is in place.
                        Do
                            If SqlDownloading() = False Then
                                Return
                            End If
                            Invoke(showDispaly, "database", True, False)
                        Loop While UnRARFile() = False
                        ' The CLR types and SMO packages are installed before SQL setup. This
                        ' relies on OS_type having been set by SqlDownloading in the loop above.
                        CLR_SMO_installation()
                        ' The OS hotfix is applied only on these two OS names, and
                        ' powershell_installation_WIN2003 ignores the call unless OS_type is 32.
                        If My.Computer.Info.OSFullName.ToString.Contains("Windows Server 2003") Then
                            powershell_installation_WIN2003("SERVER")
                        ElseIf My.Computer.Info.OSFullName.ToString.Contains("Windows XP") Then
                            powershell_installation_WIN2003("XP")
                        End If
                        ' Four ways to pick the service accounts. win2003User present selects the
                        ' custom full-text account; backup_network present selects the backup
                        ' account for the engine. Any account not supplied falls back to NT
                        ' AUTHORITY\System. For example, with neither value present and culture
                        ' en-US, the command is the one at the last Case Else.
                        If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("win2003User") IsNot Nothing Then
                            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("backup_network") IsNot Nothing Then
                                bkUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkUserName")
                                bkPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkPwd")
                                bkPwd = Decrypt(bkPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                                win2003User = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("win2003User")
                                win2003Pwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("win2003pwd")
                                win2003Pwd = Decrypt(win2003Pwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

                                ' The two cases differ only in /SQLCOLLATION=Turkish_CI_AS.
                                ' Passwords are concatenated unquoted, so a password containing
                                ' spaces splits into separate arguments.
                                Select Case blnCulture
                                    Case "tr-TR"
                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""" & bkUserName & """  /SQLSVCPASSWORD=" & bkPwd & " /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""" & win2003User & """  /FTSVCPASSWORD=" & win2003Pwd & " /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /SQLCOLLATION=Turkish_CI_AS /hideconsole"

                                    Case Else
                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""" & bkUserName & """  /SQLSVCPASSWORD=" & bkPwd & " /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""" & win2003User & """  /FTSVCPASSWORD=" & win2003Pwd & " /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /hideconsole"

                                End Select
                            Else
                                ' Here only the full-text service gets a custom account; the
                                ' engine runs as NT AUTHORITY\System.
                                win2003User = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("win2003User")
                                win2003Pwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("win2003pwd")
                                win2003Pwd = Decrypt(win2003Pwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

                                Select Case blnCulture
                                    Case "tr-TR"

                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""" & win2003User & """  /FTSVCPASSWORD=" & win2003Pwd & " /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /SQLCOLLATION=Turkish_CI_AS /hideconsole"

                                    Case Else

                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""" & win2003User & """  /FTSVCPASSWORD=" & win2003Pwd & " /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /hideconsole"


                                End Select
                            End If
                        Else
                            ' Here the engine runs under the backup account and full-text under NT
                            ' AUTHORITY\System.
                            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("backup_network") IsNot Nothing Then
                                bkUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkUserName")
                                bkPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkPwd")
                                bkPwd = Decrypt(bkPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

                                Select Case blnCulture
                                    Case "tr-TR"
                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""" & bkUserName & """  /SQLSVCPASSWORD=" & bkPwd & " /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""NT AUTHORITY\System"" /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /SQLCOLLATION=Turkish_CI_AS /hideconsole"

                                    Case Else
                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""" & bkUserName & """  /SQLSVCPASSWORD=" & bkPwd & " /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""NT AUTHORITY\System"" /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /hideconsole"

                                End Select
                            Else
                                Select Case blnCulture
                                    Case "tr-TR"

                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""NT AUTHORITY\System"" /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /SQLCOLLATION=Turkish_CI_AS /hideconsole"

                                    Case Else

                                        sqlInstall = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""NT AUTHORITY\System"" /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /hideconsole"


                                End Select
                            End If
                        End If

                        ' Runs SETUP.exe extracted under the SQL subfolder and blocks this worker
                        ' thread until it exits. The exit code is not read; success is judged by
                        ' start_sqlservices being able to start the instance service, which
                        ' rethrows into the catch below.
                        Dim sqlP As Process = Process.Start(Application.StartupPath & "\SQL\SETUP.exe", sqlInstall)

                        sqlP.WaitForExit()
                        start_sqlservices()
                        Try
                            ' Start value 2 in the service registry key means automatic start, so
                            ' the browser service survives reboots. Failures are ignored.
                            Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\SQLBrowser", True).SetValue("Start", 2)

                        Catch ex As Exception

                        End Try

                        start_sqlbrowser()
                    Catch ex As Exception
                        WriteLogServer(ex.ToString())

                        Invoke(showDispaly, "SQLFAIL", False, False)

                        If show_error Then MessageBox.Show(ex.ToString())
                        Exit Sub
                    End Try
                Else
                    ' The instance already exists from an earlier run, so setup goes straight to
                    ' the database stage. FILESTREAM is enabled before the service is restarted,
                    ' so the restart takes effect.
                    Invoke(showDispaly, "database", True, False)
                    enableFileStream("MELRANEX")
                    ' With a backup account, the service logon is switched to it and the service
                    ' restarted. If that fails, the service is just started as it is. bkPwd is
                    ' passed here as read from the registry.
                    If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("backup_network") IsNot Nothing Then
                        bkUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkUserName")
                        bkPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkPwd")
                        If startsqlservices(bkUserName, bkPwd) = False Then
                            start_sqlservices()
                        End If
                    Else
                        restart_sqlservices()
                    End If

                End If
            Else
                ' OS_type must be set here because SqlDownloading, which normally sets it, is not
                ' called on this path.
                If is64Bit() Then
                    OS_type = 64
                Else
                    OS_type = 32
                End If
                Invoke(showDispaly, "database", True, False)
                CLR_SMO_installation()
                start_sqlbrowser()
            End If


            ' For an instance setup owns, connections to the database are killed first so dbDetach
            ' can detach or drop it. Its files can then be attached again or recreated.
            If blnInstallDBbyUs = True Then
                srvconnection()
                dbDetach()
            End If

            ' For Turkish, the helper receives "T" plus the bare instance name. For example,
            ' "HOST\INST" is split on the backslash and the helper gets "T INST". A name without a
            ' backslash is passed whole.
            If blnCulture = "tr-TR" Then
                If sqlInstanceName.Contains("\") Then
                    Dim ay As String() = sqlInstanceName.Split("\")
                    Dim newname As String = ay(1)
                    Dim p As Process = Process.Start(Application.StartupPath & "\64bitHelper.exe", "T " & newname & "")
                    p.WaitForExit()

                Else
                    Dim p As Process = Process.Start(Application.StartupPath & "\64bitHelper.exe", "T " & sqlInstanceName & "")
                    p.WaitForExit()
                End If
            End If

            '   CREATE DATABASE, TABLES AND FUNCTIONS
            If blnDBExists = False Then
                ' Builds or attaches the database. A False result becomes an exception with a
                ' resource message, which leads to the FAIL state.
                If Not CreateDatabase_Table_functions(sqlInstanceName, saPwd, DBName, strDocsLocation) Then
                    Throw New Exception(My.Resources.frmSetupSt_ErrorMsg1)
                End If
            Else
                If blnInstallDBbyUs = True Then
                    ' Attaches the files kept from a previous install. If the .mdf is not there,
                    ' nothing is done and the later stages expect the database to already be
                    ' attached.
                    If File.Exists(strDocsLocation & "\DB\" & DBName & ".mdf") Then
                        If dbAtach(sqlInstanceName, saPwd, strDocsLocation, "SETUP", databaseUser) = False Then
                            Throw New Exception(My.Resources.frmSetupSt_ErrorMsg2)

                        End If
                    End If
                Else
                    ' Adds a FILESTREAM filegroup to an existing database that has none. The path
                    ' is cut twice: "D:\Data\DB\X.mdf" gives "D:\Data\DB", then
                    ' "D:\Data\DVFStream". If the database is not found, ExecuteScalar returns
                    ' Nothing and Substring throws, which leads to FAIL.
                    If blnFileStreamExist = False Then
                        connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=master;User ID=" & databaseUser & ";Password=" & saPwd
                        conn = New SqlConnection(connectionString)
                        conn.Open()
                        Dim cmd As New SqlCommand
                        cmd.CommandText = "SELECT FILENAME FROM MASTER..SYSDATABASES WHERE NAME=@DBNAME"
                        cmd.Parameters.AddWithValue("@DBNAME", DBName & "")
                        cmd.Connection = conn
                        Dim FSPath As String = cmd.ExecuteScalar
                        FSPath = FSPath.Substring(0, FSPath.LastIndexOfAny({"\"c, "/"c}))
                        FSPath = FSPath.Substring(0, FSPath.LastIndexOfAny({"\"c, "/"c})) & "\DVFStream"
                        cmd = New SqlCommand
                        cmd.CommandText = "ALTER database " & QuoteName(DBName) & " ADD FILEGROUP DVFStream CONTAINS FILESTREAM ALTER database " & QuoteName(DBName) & " ADD FILE ( NAME= 'DVFStream', FILENAME = '" & FSPath.Replace("'", "''") & "' ) TO FILEGROUP DVFStream "
                        cmd.Connection = conn
                        cmd.ExecuteNonQuery()
                    End If
                End If
            End If
            ' Runs after CreateDatabase_Table_functions, so on a fresh database it overwrites the
            ' PASSWARD that Default_xmlIcon set. It stores the Adminpwd registry value as stored,
            ' without Decrypt. Errors are only logged, so setup continues.
            Try
                connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=" & databaseUser & ";Password=" & saPwd
                conn = New SqlConnection(connectionString)
                conn.Open()
                Dim cmd As New SqlCommand
                cmd.CommandText = "UPDATE USERMASTER SET PASSWARD=@PWD WHERE USERID='UR0001'"
                cmd.Parameters.AddWithValue("@PWD", CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Adminpwd")) & "")
                cmd.Connection = conn
                cmd.ExecuteNonQuery()
                conn.Close()
                conn.Dispose()
                cmd.Dispose()

            Catch ex As Exception
                WriteLogServer(ex.ToString())
                If show_error Then MessageBox.Show(ex.ToString())
            End Try


            ' Closes the database stage in the UI and opens the services stage.
            Invoke(showDispaly, "database", False, False)
            Invoke(showDispaly, "service", True, False)
            performanceCounter()


            '   REGISTER SERVICE
            If chkAllServicesStatus("fileserver") = False Then
                Dim data As String
                ' The edition text is substituted into the resource's format placeholder to build
                ' the file server's description.
                If blnEnterpriseEdition = True Then
                    data = "Melranex Enterprise"
                Else
                    data = "Melranex Small Business"
                End If
                ' Both executable paths are quoted for spaces. /LogFile="" passes an empty log
                ' file name to InstallUtil, and /account=localsystem sets the logon account.
                serviceCmd = """" & Application.StartupPath & "\InstallUtil.exe"" """ & Application.StartupPath & "\dvServer.exe"" /name=MelranexFileServer  /desc=""" & String.Format(My.Resources.ServiceDesc_FileServer, data) & """ /account=localsystem /LogFile="""" "
                Shell(serviceCmd, AppWinStyle.Hide, True, -1)
            End If

            If chkAllServicesStatus("ocr") = False Then
                serviceCmd = """" & Application.StartupPath & "\InstallUtil.exe"" """ & Application.StartupPath & "\bin\dvOCRSB.exe"" /name=MelranexOCRSB  /desc=""" & My.Resources.ServiceDesc_OCR & """ /account=localsystem /LogFile="""" "
                Shell(serviceCmd, AppWinStyle.Hide, True, -1)
            End If
            If chkAllServicesStatus("misc") = False Then
                serviceCmd = """" & Application.StartupPath & "\InstallUtil.exe"" """ & Application.StartupPath & "\dvJbs.exe"" /name=MelranexJobs  /desc=""" & My.Resources.ServiceDesc_Misc & """ /account=localsystem /LogFile="""" "
                Shell(serviceCmd, AppWinStyle.Hide, True, -1)
            End If
            If chkAllServicesStatus("email") = False Then
                serviceCmd = """" & Application.StartupPath & "\InstallUtil.exe"" """ & Application.StartupPath & "\dvAlerts.exe"" /name=MelranexAlerts  /desc=""" & My.Resources.ServiceDesc_Email & """ /account=localsystem /LogFile="""" "
                Shell(serviceCmd, AppWinStyle.Hide, True, -1)
            End If
            ' Firewall entries are added only after the services exist, and only when the caller
            ' set blnFireWall.
            If blnFireWall Then AddFireWallException()

            Invoke(showDispaly, "service", False, False)
            Try
                ' Removes a leftover Install.utillog on the desktop if one exists; failures are
                ' ignored.
                If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\Install.utillog") Then
                    File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\Install.utillog")
                End If
            Catch ex As Exception

            End Try
            ' Backup tasks are created only for an instance setup installed itself.
            If blnInstallDBbyUs Then
                setSchdule()
            End If
            ' deleteRegistry runs before the FINAL state is shown. Any exception before this point
            ' skips it and ends in FAIL instead.
            deleteRegistry()
            Invoke(showDispaly, "final", False, False)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            Invoke(showDispaly, "fail", False, False)
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the performance counter settings with lodctr "R", then loads corperfmonsymbols.ini
    ''' from the running framework's directory. Both commands run hidden and synchronously.
    ''' </summary>
    Sub performanceCounter()
        Dim lodctrCmd As String
        Try
            lodctrCmd = """" & Environment.ExpandEnvironmentVariables("%windir%\system32") & "\lodctr.exe"" R """
            Shell(lodctrCmd, AppWinStyle.Hide, True, -1)
            lodctrCmd = """" & Environment.ExpandEnvironmentVariables("%windir%\system32") & "\lodctr.exe """ & GetFrameworkDirectory() & "corperfmonsymbols.ini """""
            Shell(lodctrCmd, AppWinStyle.Hide, True, -1)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Builds the directory of the running CLR from the InstallRoot registry value plus
    ''' "v{Major}.{Minor}.{Build}\". For example, runtime 4.0.30319 gives InstallRoot +
    ''' "v4.0.30319\". On any error it logs and returns Nothing.
    ''' </summary>
    Function GetFrameworkDirectory() As String
        Try
            'construct a key to the framework strings
            Dim regkey As String = "Software\Microsoft\.NetFramework"
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(regkey, False)
            Dim installRoot As String
            'get the installroot value from the key
            installRoot = key.GetValue("InstallRoot").ToString()
            'construct the version to place at the end of the installroot
            'which will give us the frameworksdirectory!
            Dim version As String = String.Format("v{0}.{1}.{2}\", Environment.Version.Major, Environment.Version.Minor, Environment.Version.Build)
            Return System.IO.Path.Combine(installRoot, version)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Runs the matching hotfix installer quietly with no restart. Only 32-bit systems get it; os
    ''' values other than "SERVER" or "XP" do nothing.
    ''' </summary>
    Public Sub powershell_installation_WIN2003(ByVal os As String)
        WriteLogServer("OS IS: " & os)
        Try
            If OS_type = 32 Then
                Dim hotfixCmd As String
                If os = "SERVER" Then
                    hotfixCmd = """" & Application.StartupPath & "\WindowsServer2003-KB926139-v2-x86-ENU.exe"" /q /norestart"
                    Shell(hotfixCmd, AppWinStyle.Hide, True, -1)

                ElseIf os = "XP" Then
                    hotfixCmd = """" & Application.StartupPath & "\WindowsXP-KB926139-v2-x86-ENU.exe"" /q /norestart"
                    Shell(hotfixCmd, AppWinStyle.Hide, True, -1)
                End If
            End If


        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Installs the CLR types package, then the SMO package, both quietly through the .msi file
    ''' association, waiting for each in turn. Only OS_type 32 or 64 selects a pair; errors are
    ''' logged and setup continues.
    ''' </summary>
    Public Sub CLR_SMO_installation()
        Try
            Dim sql2008 As Process
            Dim sql2008SMO As Process
            If OS_type = 32 Then

                sql2008 = Process.Start(Application.StartupPath & "\SQLSysClrTypes_X86.msi", "/q")
                sql2008.WaitForExit()
                sql2008SMO = Process.Start(Application.StartupPath & "\SharedManagementObjects_X86.msi", "/q")
                sql2008SMO.WaitForExit()
            ElseIf OS_type = 64 Then

                sql2008 = Process.Start(Application.StartupPath & "\SQLSysClrTypes_X64.msi", "/q")
                sql2008.WaitForExit()
                sql2008SMO = Process.Start(Application.StartupPath & "\SharedManagementObjects_X64.msi", "/q")
                sql2008SMO.WaitForExit()

            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the instance, credentials and database name from the registry, then uses SMO to
    ''' kill every process using the database so the detach can proceed.
    ''' </summary>
    Private Sub srvconnection()
        Try
            sqlInstanceName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("SQLInstanceName")
            saPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("SAPwd")
            saPwd = Decrypt(saPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            DBName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("DBName")

            dbUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("DBUser")

            Dim srvConn As New ServerConnection(sqlInstanceName, dbUserName, saPwd)

            Dim srv As New Server(srvConn)
            Try
                ' A count of zero in sysprocesses means no sessions use the database, so there is
                ' nothing to kill. If the query itself fails, the error is ignored and
                ' KillAllProcesses is attempted anyway.
                If srv.ConnectionContext.ExecuteScalar("SELECT COUNT(*) FROM MASTER..SYSPROCESSES WHERE DBID = DB_ID('" & (DBName & "").Replace("'", "''") & "')") = 0 Then
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Dim dbs As Database
            dbs = srv.Databases(DBName)
            If dbs IsNot System.DBNull.Value Then
                srv.KillAllProcesses(DBName)
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Removes the registered database from the instance. It is detached when its primary file
    ''' still exists on disk and dropped when the file is gone, so a later attach or create cannot
    ''' collide with it.
    ''' </summary>
    Sub dbDetach()
        DBName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
        sqlInstanceName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
        saPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd")
        saPwd = Decrypt(saPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        ' Values are wrapped in single quotes in the connection string so instance names or
        ' passwords with separators stay whole.
        Dim connectionStr As String = "Data Source='" & sqlInstanceName & "';User ID=" & databaseUser & ";Password='" & saPwd & "'"
        Dim con As New SqlConnection(connectionStr)
        Try
            con.Open()

            Dim comm As New SqlCommand("SELECT COUNT(*) FROM SYS.DATABASES WHERE [NAME] = @DBNAME")
            comm.Parameters.AddWithValue("@DBNAME", DBName & "")
            comm.Connection = con
            ' A database not present in sys.databases has nothing to detach, so the method returns
            ' early.
            If comm.ExecuteScalar = 0 Then
                comm.Dispose()
                con.Dispose()
                Return
            End If

            comm = New SqlCommand
            comm.CommandText = "SELECT FILENAME FROM MASTER..SYSDATABASES WHERE NAME=@DBNAME"
            comm.Parameters.AddWithValue("@DBNAME", DBName & "")
            comm.Connection = con
            Dim fl As String = comm.ExecuteScalar
            ' sp_detach_db keeps the full-text index files, so the later attach can reuse them.
            ' The OFFLINE step before DROP in the other branch rolls back open sessions, and its
            ' failure is only logged.
            If File.Exists(fl) Then
                comm = New SqlCommand
                comm.CommandText = "EXEC MASTER.DBO.SP_DETACH_DB @DBNAME = @DB, @keepfulltextindexfile=N'true'"
                comm.Parameters.AddWithValue("@DB", DBName & "")
            Else
                Try
                    comm.CommandText = "ALTER DATABASE " & QuoteName(DBName) & " SET OFFLINE WITH ROLLBACK IMMEDIATE"
                    comm.Connection = con
                    comm.ExecuteNonQuery()
                Catch ex As Exception
                    WriteLogServer("Error while taking database to offline from setup wizard" & ex.ToString)
                End Try
                comm = New SqlCommand
                comm.CommandText = "DROP DATABASE " & QuoteName(DBName) & ""
            End If

            comm.Connection = con
            comm.ExecuteNonQuery()
            comm.Dispose()
            con.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Ensures SQL setup media is available. An existing SQL.RAR returns True so it gets extracted,
    ''' and an existing SETUP.exe skips downloading. Otherwise it downloads, and on failure deletes
    ''' the partial archive, shows FAILSQL and returns False. When setup does not install SQL, it
    ''' returns True without touching OS_type.
    ''' </summary>
    Public Function SqlDownloading() As Boolean
        Try
            If blnInstallDBbyUs = True Then
                ' OS_type is set here because the download query and the package installers that
                ' follow both depend on it.
                If is64Bit() Then
                    OS_type = 64
                Else
                    OS_type = 32
                End If
                If OS_type = 32 Then
                    If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                        Return True
                    ElseIf Not File.Exists(Application.StartupPath & "\SQL\SETUP.exe") Then
                        Invoke(showDispaly, "download", True, False)
                        If DownloadSQL() = False Then
                            If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                                Try
                                    File.Delete(Application.StartupPath & "\SQL\SQL.RAR")
                                Catch ex As Exception

                                End Try
                            End If
                            Invoke(showDispaly, "failsql", False, False)

                            Return False
                        End If
                        Invoke(showDispaly, "download", False, False)
                    End If
                Else
                    If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                        Return True
                    ElseIf Not File.Exists(Application.StartupPath & "\SQL\SETUP.exe") Then
                        Invoke(showDispaly, "download", True, False)
                        If DownloadSQL() = False Then
                            If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                                Try
                                    File.Delete(Application.StartupPath & "\SQL\SQL.RAR")
                                Catch ex As Exception

                                End Try
                            End If
                            Invoke(showDispaly, "failsql", False, False)

                            Return False
                        End If
                        Invoke(showDispaly, "download", False, False)
                    End If
                End If
            End If
            Return True

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Extracts SQL.rar into the application folder only when SETUP.exe is still missing, then
    ''' deletes the archive. It returns True once the files are ready.
    ''' </summary>
    Public Function UnRARFile() As Boolean
        Try
            If File.Exists(Application.StartupPath & "\SQL\SETUP.exe") = False Then

                Dim myRar As New RARNET.Decompressor(Application.StartupPath & "\SQL\SQL.rar")
                Thread.Sleep(30)
                myRar.UnPackAll(Application.StartupPath)

                If File.Exists(Application.StartupPath & "\SQL\SQL.rar") Then File.Delete(Application.StartupPath & "\SQL\SQL.rar")
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
            ' The UNRARFAILED dialog decides the outcome. OK deletes the archive and returns
            ' False, so Installer's loop downloads again. Any other answer clears DBName and ends
            ' the process.
            If Invoke(showDispaly, "UNRARFAILED", False, False) = True Then
                If File.Exists(Application.StartupPath & "\SQL\SQL.rar") Then File.Delete(Application.StartupPath & "\SQL\SQL.rar")
                Return False
            Else
                Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                reg.SetValue("DBName", "")
                End
            End If

        End Try
    End Function
    ''' <summary>
    ''' Starts the named instance's service if it is stopped and waits with no timeout until it is
    ''' running. Unlike the other service helpers it rethrows, so Installer treats a missing or
    ''' failing service as SQLFAIL.
    ''' </summary>
    Public Sub start_sqlservices()
        Try

            docsSQL = New ServiceController("MSSQL$MELRANEX")
            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                docsSQL.Start()
                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
            End If
            docsSQL.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Stops the service if it is running, then starts it again once stopped, so configuration
    ''' changes such as FILESTREAM take effect. A service in a pending state matches neither check.
    ''' Errors are logged and not rethrown.
    ''' </summary>
    Public Sub restart_sqlservices()
        Try

            docsSQL = New ServiceController("MSSQL$MELRANEX")
            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Running Then
                docsSQL.Stop()
                docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
            End If
            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                docsSQL.Start()
                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
            End If
            docsSQL.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Public Sub start_sqlbrowser()
        Try

            ' The browser start waits at most two seconds. A timeout throws and is logged by the
            ' catch, but setup continues either way.
            Dim tm As TimeSpan = TimeSpan.FromSeconds(2)
            sqlBrowser = New ServiceController("SQLBrowser")
            sqlBrowser.Refresh()
            If sqlBrowser.Status = ServiceControllerStatus.Stopped Then
                sqlBrowser.Start()
                sqlBrowser.WaitForStatus(ServiceControllerStatus.Running, tm)
            End If
            sqlBrowser.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Three outcomes. If setup owns the instance and the .mdf exists, the files are attached. If
    ''' setup owns it and there is no .mdf, the full database, schema and login scripts run. If the
    ''' instance is external, the schema is added to the existing database. Parameters shadow the
    ''' same-named fields.
    ''' </summary>
    Public Function CreateDatabase_Table_functions(ByVal InstanceName As String, ByVal saPwd As String, ByVal DBName As String, ByVal strDocsLocation As String) As Boolean
        Dim fsName As String
        Try
            Try
                If blnInstallDBbyUs Then
                    ' Creates the DB folder under the documents location before any script writes
                    ' data files there.
                    If Not Directory.Exists(strDocsLocation & "\DB") Then
                        Directory.CreateDirectory(strDocsLocation & "\DB")
                    End If
                End If

                System.Windows.Forms.Application.DoEvents()

                If blnInstallDBbyUs = True Then
                    ' Existing files are attached and the method returns at once. Default_xmlIcon
                    ' is skipped, so the attached data keeps its own settings and icons.
                    If File.Exists(strDocsLocation & "\DB\" & DBName & ".mdf") = True Then
                        If dbAtach(InstanceName, saPwd, strDocsLocation, "SETUP", databaseUser) = True Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        ' SQL Server does not accept read-write data files in NTFS-compressed
                        ' folders, so compression is removed from the documents folder before the
                        ' database is created.
                        uncompressFolder()
                        connectionString = "Data Source=" & InstanceName & ";Initial Catalog=master;User ID=" & databaseUser & ";Password=" & saPwd
                        conn = New SqlConnection(connectionString)
                        conn.Open()
                        If blnCulture = "tr-TR" Then
                            loadOsResources(conn)
                        End If
                        sqlServer = New Server(New ServerConnection(conn))
                        Dim cmd As New SqlCommand
                        ' filestream_access_level 1 enables FILESTREAM for T-SQL access.
                        ' RECONFIGURE WITH OVERRIDE applies it immediately.
                        cmd.CommandText = "EXEC sp_configure filestream_access_level, 1 RECONFIGURE WITH OVERRIDE"
                        cmd.Connection = conn
                        cmd.ExecuteNonQuery()

                        ' Scripts are embedded resources and run in a dependent order: database,
                        ' tables, functions, procedures, then the login. Each needs the objects
                        ' created before it.
                        Dim sr As New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBDATABASE.sql"))
                        Dim s As String = sr.ReadToEnd
                        sr.Close()
                        sr.Dispose()

                        'Change the permanent location of database files - ignore the temp location
                        s = s.Replace("C:\DVSB Data\DB", strDocsLocation & "\DB")

                        'Change the permanent location of fileserver dir (temp files)
                        s = s.Replace("C:\DVSB Data", strDocsLocation)

                        ' ServerConnection.ExecuteNonQuery accepts scripts split by GO separators,
                        ' which a plain SqlCommand would reject.
                        sqlServer.ConnectionContext.ExecuteNonQuery(s)
                        Dim streamReader As New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBTABLE.sql"))
                        Dim str As String = streamReader.ReadToEnd
                        streamReader.Close()
                        streamReader.Dispose()
                        sqlServer.ConnectionContext.ExecuteNonQuery(str)

                        streamReader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBFUN.sql"))
                        str = streamReader.ReadToEnd
                        streamReader.Close()
                        streamReader.Dispose()
                        sqlServer.ConnectionContext.ExecuteNonQuery(str)

                        streamReader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBPROC.sql"))
                        str = streamReader.ReadToEnd
                        streamReader.Close()
                        streamReader.Dispose()
                        sqlServer.ConnectionContext.ExecuteNonQuery(str)

                        streamReader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "CREATEMELRANEXLOGIN.sql"))
                        str = streamReader.ReadToEnd
                        streamReader.Close()
                        streamReader.Dispose()
                        ' The fixed token in the login script is replaced with the decrypted
                        ' secret, with single quotes doubled so it stays a valid T-SQL literal.
                        str = str.Replace("DVSBSA_8uSr@CLd8", DVSBsa.Replace("'", "''"))
                        sqlServer.ConnectionContext.ExecuteNonQuery(str)

                    End If
                Else
                    If blnInstallDBbyUs = False Then
                        connectionString = "Data Source=" & InstanceName & ";Initial Catalog=master;User ID=" & databaseUser & ";Password=" & saPwd
                        conn = New SqlConnection(connectionString)
                        conn.Open()
                        If blnCulture = "tr-TR" Then
                            loadOsResources(conn)
                        End If
                        sqlServer = New Server(New ServerConnection(conn))

                        Dim cmd As New SqlCommand
                        ' On an instance setup does not own, FILESTREAM access is set without
                        ' OVERRIDE. The database-creation and login scripts are not run here.
                        cmd.CommandText = "EXEC sp_configure filestream_access_level, 1 RECONFIGURE"
                        cmd.Connection = conn
                        cmd.ExecuteNonQuery()
                        ' Without an existing FILESTREAM file, one is added beside the .mdf:
                        ' "D:\Data\X.mdf" gives "D:\Data\DVFStream", named DVFStream. Otherwise
                        ' the logical name of the existing FILESTREAM file is read, and if none
                        ' exists fsName is Nothing.
                        If blnFileStreamExist = False Then
                            cmd = New SqlCommand
                            cmd.CommandText = "SELECT FILENAME FROM MASTER..SYSDATABASES WHERE NAME=@DBNAME"
                            cmd.Parameters.AddWithValue("@DBNAME", DBName & "")
                            cmd.Connection = conn
                            Dim FSPath As String = cmd.ExecuteScalar
                            FSPath = FSPath.Substring(0, FSPath.LastIndexOfAny({"\"c, "/"c})) & "\DVFStream"
                            cmd = New SqlCommand
                            cmd.CommandText = "ALTER database " & QuoteName(DBName) & " ADD FILEGROUP DVFStream CONTAINS FILESTREAM ALTER database " & QuoteName(DBName) & " ADD FILE ( NAME= 'DVFStream', FILENAME = '" & FSPath.Replace("'", "''") & "' ) TO FILEGROUP DVFStream "
                            cmd.Connection = conn
                            cmd.ExecuteNonQuery()
                            fsName = "DVFStream"
                        Else
                            cmd = New SqlCommand
                            cmd.CommandText = "SELECT NAME FROM SYS.master_files WHERE database_id = DB_ID(@DBNAME) and type_desc='FILESTREAM'"
                            cmd.Parameters.AddWithValue("@DBNAME", DBName & "")
                            cmd.Connection = conn
                            fsName = cmd.ExecuteScalar
                        End If

                        Dim sr As New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBTABLE.sql"))
                        Dim s As String = sr.ReadToEnd
                        sr.Close()
                        sr.Dispose()
                        ' Whole-word replacement points the scripts at the real database and
                        ' filestream names. "[DVSB].dbo" becomes "[MyDb].dbo", but "DVSBX" is left
                        ' alone. A Nothing fsName makes Regex.Replace throw, which returns False
                        ' through the catch.
                        s = Regex.Replace(s, "\bDVSB\b", DBName)
                        s = Regex.Replace(s, "\bDVFStream\b", fsName)
                        sqlServer.ConnectionContext.ExecuteNonQuery(s)

                        Dim streamReader As New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBFUN.sql"))
                        Dim str As String = streamReader.ReadToEnd
                        streamReader.Close()
                        streamReader.Dispose()
                        str = Regex.Replace(str, "\bDVSB\b", DBName)
                        sqlServer.ConnectionContext.ExecuteNonQuery(str)

                        streamReader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "DVSBPROC.sql"))
                        str = streamReader.ReadToEnd
                        streamReader.Close()
                        streamReader.Dispose()
                        str = Regex.Replace(str, "\bDVSB\b", DBName)
                        sqlServer.ConnectionContext.ExecuteNonQuery(str)
                    End If
                End If
                ' Runs on the still-open conn before the Finally block closes it, and fills the
                ' settings, icons and sample data.
                Default_xmlIcon()
                Return True
            Catch ex As Exception
                WriteLogServer(ex.ToString())
                If show_error Then MessageBox.Show(ex.ToString())
                ' Only a database this run created itself is dropped on failure, so existing data
                ' is never removed here.
                If blnDBExists = False And blnInstallDBbyUs = True Then
                    dropDatabase()
                End If
                Return False
            End Try
        Finally
            ' Runs on every return path, including the early Return after an attach, so the shared
            ' connection is always closed.
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Makes the operating system's word breakers available to full-text search and refreshes the
    ''' language list. Only Turkish installs call it, and errors are logged.
    ''' </summary>
    Public Function loadOsResources(ByRef conn As SqlConnection)
        Try

            Dim comm As New SqlCommand("EXEC sp_fulltext_service @action='load_os_resources', @value=1", conn)
            comm.ExecuteNonQuery()
            comm = New SqlCommand("EXEC sp_fulltext_service 'update_languages'", conn)
            comm.ExecuteNonQuery()

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try

    End Function

    ''' <summary>
    ''' Uses the fields rather than parameters. SINGLE_USER WITH ROLLBACK IMMEDIATE ends other
    ''' sessions, so the DROP in the same batch is not blocked.
    ''' </summary>
    Public Sub dropDatabase()
        Try
            connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=master;User ID=" & databaseUser & ";Password=" & saPwd
            conn = New SqlConnection(connectionString)
            conn.Open()
            Dim comm As New SqlCommand
            comm.CommandText = "ALTER DATABASE " & QuoteName(DBName) & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE DROP DATABASE " & QuoteName(DBName) & ""
            comm.Connection = conn
            comm.ExecuteNonQuery()
            comm.Dispose()
            conn.Close()
            WriteLogServer("DATABASE DROPPED")
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If conn IsNot Nothing Then
                conn.Close()
                conn.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns at once unless the folder has the Compressed attribute. Otherwise it calls WMI
    ''' Win32_Directory.UnCompress on it.
    ''' </summary>
    Public Sub uncompressFolder()
        Try
            Dim di As New DirectoryInfo(strDocsLocation)
            If Not (di.Attributes And FileAttributes.Compressed) = FileAttributes.Compressed Then Return
            ' WMI object paths need doubled backslashes: "E:\Docs" becomes
            ' Win32_Directory.Name="E:\\DOCS". The upper-casing is accepted because WMI name
            ' matching ignores case.
            Dim query As String = strDocsLocation.ToUpper.Replace("\", "\\")
            Dim objectPath As String = String.Format("Win32_Directory.Name=""{0}""", query)

            Console.WriteLine(objectPath)

            Using mo As New ManagementObject(objectPath)
                Dim outParams As ManagementBaseObject = mo.InvokeMethod("UnCompress", Nothing, Nothing)
                Dim result As UInteger = CType(outParams.Properties("ReturnValue").Value, UInteger)
            End Using
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Seeds a new database through conn. It loads the default desktop and web XML settings into
    ''' SETTING and the admin user row, then the default folder and cabinet icons, then a sample
    ''' separator PDF with a thumbnail. The first error stops the remaining inserts and is only
    ''' logged, so the caller still returns True.
    ''' </summary>
    Public Sub Default_xmlIcon()
        Try

            Dim bytData() As Byte
            Dim bytXmlDataWeb() As Byte

            Dim fsIcon As New FileStream(Application.StartupPath & "\DefaultFiles\XML\MelranexSB.xml", FileMode.Open, FileAccess.Read)
            ReDim bytData(fsIcon.Length)
            fsIcon.Position = 0
            fsIcon.Read(bytData, 0, fsIcon.Length)
            fsIcon.Close()
            fsIcon.Dispose()

            fsIcon = New FileStream(Application.StartupPath & "\DefaultFiles\XML\MelranexWeb.xml", FileMode.Open, FileAccess.Read)
            ReDim bytXmlDataWeb(fsIcon.Length)
            fsIcon.Position = 0
            fsIcon.Read(bytXmlDataWeb, 0, fsIcon.Length)
            fsIcon.Close()
            fsIcon.Dispose()
            Dim query As String = "UPDATE SETTING SET COMPANYNAME=@COMPANYNAME,USERSETTING=@XMLSETTING,WEBUSERSETTING=@WEBXML"
            Dim cmd As New SqlCommand
            cmd.CommandText = query
            cmd.Connection = conn
            cmd.Parameters.AddWithValue("@COMPANYNAME", My.Resources.Melranex_Trial & "")
            cmd.Parameters.Add("@XMLSETTING", SqlDbType.VarBinary, bytData.Length).Value = bytData
            cmd.Parameters.Add("@WEBXML", SqlDbType.VarBinary, bytXmlDataWeb.Length).Value = bytXmlDataWeb
            cmd.ExecuteNonQuery()

            ' The same command is reused, so @WEBXML and @XMLSETTING from the SETTING update still
            ' apply. Only @PWD is added: the trimmed admin password passed through Encrypt.
            cmd.CommandText = "UPDATE USERMASTER SET WEBUSERSETTING=@WEBXML,USERSETTING=@XMLSETTING,PASSWARD=@PWD WHERE USERID='UR0001'"
            cmd.Parameters.AddWithValue("@PWD", Encrypt(Trim(dbAdminPwd), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192) & "")
            cmd.ExecuteNonQuery()

            cmd.Dispose()
            bytData = Nothing
            bytXmlDataWeb = Nothing
            ' Folder01.gif is inserted before the .png files, so it gets the first folder icon row
            ' ('F'); Cabinet01.gif likewise comes first among the cabinet icons ('D').
            fsIcon = New FileStream(Application.StartupPath & "\DefaultFiles\FOLDERICON\Folder01.gif", FileMode.Open, FileAccess.Read)
            ReDim bytData(fsIcon.Length)
            fsIcon.Position = 0
            fsIcon.Read(bytData, 0, fsIcon.Length)
            fsIcon.Close()
            fsIcon.Dispose()
            query = "INSERT ICONMASTER (ICON,ICONTYPE)  VALUES (@ICO,'F')"
            cmd = New SqlCommand
            cmd.CommandText = query
            cmd.Connection = conn
            cmd.Parameters.Add("@ICO", SqlDbType.VarBinary, bytData.Length).Value = bytData
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            bytData = Nothing
            fsIcon = New FileStream(Application.StartupPath & "\DefaultFiles\CABINETICON\Cabinet01.gif", FileMode.Open, FileAccess.Read)
            ReDim bytData(fsIcon.Length)
            fsIcon.Position = 0
            fsIcon.Read(bytData, 0, fsIcon.Length)
            fsIcon.Close()
            fsIcon.Dispose()
            query = "INSERT ICONMASTER (ICON,ICONTYPE)  VALUES (@ICO,'D')"
            cmd = New SqlCommand
            cmd.CommandText = query
            cmd.Connection = conn
            cmd.Parameters.Add("@ICO", SqlDbType.VarBinary, bytData.Length).Value = bytData
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            bytData = Nothing

            ' Folder icons are sorted by path so their insertion order is fixed. The cabinet list
            ' below is used in the order GetFiles returns it.
            Dim fList As String() = Directory.GetFiles(Application.StartupPath & "\DefaultFiles\FOLDERICON", "*.png")
            Array.Sort(fList)
            For Each s As String In fList
                fsIcon = New FileStream(s, FileMode.Open, FileAccess.Read)
                ReDim bytData(fsIcon.Length)
                fsIcon.Position = 0
                fsIcon.Read(bytData, 0, fsIcon.Length)
                fsIcon.Close()
                fsIcon.Dispose()

                query = "INSERT ICONMASTER (ICON,ICONTYPE)  VALUES (@ICO,'F')"
                cmd = New SqlCommand
                cmd.CommandText = query
                cmd.Connection = conn
                cmd.Parameters.Add("@ICO", SqlDbType.VarBinary, bytData.Length).Value = bytData
                cmd.ExecuteNonQuery()
                cmd.Dispose()
                bytData = Nothing
            Next

            Dim cList As String() = Directory.GetFiles(Application.StartupPath & "\DefaultFiles\CABINETICON", "*.png")
            For Each s As String In cList

                fsIcon = New FileStream(s, FileMode.Open, FileAccess.Read)
                ReDim bytData(fsIcon.Length)
                fsIcon.Position = 0
                fsIcon.Read(bytData, 0, fsIcon.Length)
                fsIcon.Close()
                fsIcon.Dispose()

                query = "INSERT ICONMASTER (ICON,ICONTYPE)  VALUES (@ICO,'D')"
                cmd = New SqlCommand
                cmd.CommandText = query
                cmd.Connection = conn
                cmd.Parameters.Add("@ICO", SqlDbType.VarBinary, bytData.Length).Value = bytData
                cmd.ExecuteNonQuery()
                cmd.Dispose()
                bytData = Nothing
            Next

            ' The sample PDF gets fixed id AD0001. Its thumbnail comes from CreateThumbnailNew at
            ' 170 by 220 with the remaining arguments 0 and 1.
            fsIcon = New FileStream(Application.StartupPath & "\DefaultFiles\Sample_Invoice.pdf", FileMode.Open, FileAccess.Read)
            ReDim bytData(fsIcon.Length)
            fsIcon.Position = 0
            fsIcon.Read(bytData, 0, fsIcon.Length)
            fsIcon.Close()
            fsIcon.Dispose()
            query = "INSERT ADR (ADRID,ADRNAME,ADRFILE,ADRTHUMBNAIL)  VALUES ('AD0001','Sample Invoice as page separator',@ADRFILE,@ADRTHUMBNAIL)"
            cmd = New SqlCommand
            cmd.CommandText = query
            cmd.Connection = conn
            cmd.Parameters.Add("@ADRFILE", SqlDbType.VarBinary, bytData.Length).Value = bytData
            cmd.Parameters.Add("@ADRTHUMBNAIL", SqlDbType.VarBinary).Value = CreateThumbnailNew(Application.StartupPath & "\DefaultFiles\Sample_Invoice.pdf", 170, 220, 0, 1)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            bytData = Nothing

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Receives the Long percentage through the DisplayPer delegate and shows it as, for example,
    ''' "42%". Errors are ignored.
    ''' </summary>
    Public Sub changePercentage(ByVal Val As Int16)
        Try
            Me.lblSQLDownload_Per.Text = Val & "%"
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps a stage name, upper-cased with the Cl_En culture, to visibility and style changes.
    ''' blnStartStop True shows the stage in progress; False strikes it through and marks it done.
    ''' It returns True only when the UNRARFAILED dialog is confirmed with OK, so callers can read
    ''' that answer; every other case returns False.
    ''' </summary>
    Public Function changeLables(ByVal type As String, ByVal blnStartStop As Boolean, ByVal Wsearch As Boolean) As Boolean
        Try
            Select Case type.ToUpper(Cl_En)
                Case "DOWNLOAD"
                    If blnStartStop Then
                        Me.lblSQLDownload.Visible = True
                        Me.lblSQLDownload_dot.Visible = True
                        Me.peSQLDownload_Process.Visible = True
                        Me.lblSQLDownload_msg.Visible = True
                        Me.lblSQLDownload_Per.Visible = True
                    Else
                        Me.lblSQLDownload.Font = New Drawing.Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Strikeout, Me.Font.Unit)
                        Me.lblSQLDownload_dot.Visible = False
                        Me.lblSQLDownload_Done.Visible = True
                        Me.peSQLDownload_Image.Visible = True
                        Me.peSQLDownload_Process.Visible = False
                        Me.lblSQLDownload_msg.Visible = False
                    End If
                ' Hides the database stage, then asks the user modally whether to retry
                ' extraction; UnRARFile acts on the answer.
                Case "UNRARFAILED"
                    Me.lblDatabase.Visible = False
                    Me.lblDatabase_dot.Visible = False
                    Me.peDatabase_Process.Visible = False
                    Me.lblDatabase_msg.Visible = False
                    Dim alert As New frmMessageUnrar
                    If alert.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Return True
                    Else
                        Return False
                    End If
                Case "DATABASE"
                    If blnStartStop Then
                        Me.lblDatabase.Visible = True
                        Me.lblDatabase_dot.Visible = True
                        Me.peDatabase_Process.Visible = True
                        Me.lblDatabase_msg.Visible = True
                    Else
                        Me.lblDatabase.Font = New Drawing.Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Strikeout, Me.Font.Unit)
                        Me.lblDatabase_dot.Visible = False
                        Me.lblDatabase_Done.Visible = True
                        Me.peDatabase_Image.Visible = True
                        Me.peDatabase_Process.Visible = False
                        Me.lblDatabase_msg.Visible = False
                    End If
                Case "SERVICE"
                    If blnStartStop Then
                        Me.lblDocService.Visible = True
                        Me.lblDocService_dot.Visible = True
                        Me.peDocsService_Process.Visible = True
                    Else
                        Me.lblDocService.Font = New Drawing.Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Strikeout, Me.Font.Unit)
                        Me.lblDocService_dot.Visible = False
                        Me.lblDocService_done.Visible = True
                        Me.peDocsService_Image.Visible = True
                        Me.peDocsService_Process.Visible = False
                    End If
                Case "WINDOWSSEARCH"
                    If blnStartStop Then
                        Me.lblWsearch.Visible = True
                        Me.lblWsearch_dot.Visible = True
                        Me.PEWSearch_Process.Visible = True
                    Else
                        Me.lblWsearch.Font = New Drawing.Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Strikeout, Me.Font.Unit)
                        Me.lblWsearch_dot.Visible = False
                        Me.PEWSearch_Process.Visible = False
                        ' Wsearch False turns the done label into a blue hot-tracking link with
                        ' explanatory tooltip text.
                        If Wsearch Then
                            Me.lblWsearch_done.Visible = True
                            Me.PEWsearch_Image.Visible = True
                        Else
                            Me.lblWsearch_done.ForeColor = Drawing.Color.Blue
                            Me.lblWsearch_done.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
                            Me.PEWSearch_Image1.Visible = True
                            Me.lblWsearch_done.Text = My.Resources.frmSetupSt_lblWsearch_done_Text1
                            Me.lblWsearch_done.ToolTip = My.Resources.frmSetupSt_ErrMsg1 & ControlChars.NewLine & My.Resources.frmSetupSt_ErrMsg2
                            Me.lblWsearch_done.Visible = True
                        End If
                    End If
                Case "FINAL"
                    Me.lblSuccess.Visible = True
                    Me.btnOk.Visible = True
                ' Clears DocsLocation and reveals the log, help and close buttons. Close is the
                ' only way onward from here.
                Case "SQLFAIL"
                    Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                    reg.SetValue("DocsLocation", "")
                    Me.PEWSearch_Process.Visible = False
                    Me.peDocsService_Process.Visible = False
                    Me.peDatabase_Process.Visible = False
                    Me.lblSqlFail.Visible = True
                    Me.cmdOpenLogFile.Visible = True
                    Me.cmdSqlFailHelp.Visible = True
                    Me.cmdClose.Visible = True
                ' Clears DocsLocation, and the message includes the full path of the server log
                ' under the common application data folder.
                Case "FAIL"
                    Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                    reg.SetValue("DocsLocation", "")
                    Me.PEWSearch_Process.Visible = False
                    Me.peDocsService_Process.Visible = False
                    Me.peDatabase_Process.Visible = False
                    Me.lblFail.Text = My.Resources.frmSetupSt_lblFail_Text & ControlChars.NewLine & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log"
                    Me.lblFail.Visible = True
                    Me.btnOk.Size = New Size(73, 21)
                    Me.btnOk.Text = "OK"
                    Me.btnOk.Visible = True
                Case "FAILSQL"
                    Me.peSQLDownload_Process.Visible = False
                    Me.lblFail.Text = My.Resources.frmSetupSt_lblFail_Text1
                    Me.lblFail.Visible = True
                    Me.btnOk.Size = New Size(73, 21)
                    Me.btnOk.Text = "OK"
                    Me.btnOk.Visible = True
            End Select
            ' Processes pending UI messages so the change paints before the worker thread
            ' continues.
            Application.DoEvents()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Asks the download service for a link matching OS_type and reads it from a response header
    ''' line starting with "LINK" (any case). Substring(6) skips "Link: ": "Link: x.rar" gives
    ''' "x.rar". A header line shorter than four characters makes Substring throw, which returns
    ''' False.
    ''' </summary>
    Public Function DownloadSQL() As Boolean
        Dim urlSql2008Adv As String = String.Empty
        Try
            Dim strToBeSearched As String()

            Dim wRequest As HttpWebRequest
            Dim wResponse As HttpWebResponse
            Dim i As Integer
            Try
                wRequest = HttpWebRequest.Create("http://vendor.example/redir/shared/SQL2008ADV.php?OS_type=" & OS_type)
                wResponse = wRequest.GetResponse()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                Return False
            End Try
            strToBeSearched = Split(wResponse.Headers.ToString(), ControlChars.NewLine)
            For i = 0 To strToBeSearched.Length - 1
                If strToBeSearched(i) <> "" Then
                    If StrComp(strToBeSearched(i).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                        urlSql2008Adv = strToBeSearched(i).Substring(6)
                        urlSql2008Adv = urlSql2008Adv.Trim()
                        Exit For
                    End If
                End If
            Next
            wResponse.Close()
            wRequest.Abort()
            wRequest = Nothing

            ' Both architectures save to the same SQL.RAR; only the OS_type sent in the query
            ' differs.
            If urlSql2008Adv IsNot String.Empty Then
                If OS_type = 32 Then
                    Return DownloadSQL(urlSql2008Adv, Application.StartupPath & "\SQL\SQL.RAR")
                ElseIf OS_type = 64 Then
                    Return DownloadSQL(urlSql2008Adv, Application.StartupPath & "\SQL\SQL.RAR")
                End If
            Else
                Return False

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Streams the response to whereToSave in 4096-byte chunks and reports progress as bytes read
    ''' times 100 over ContentLength. For example, 1,048,576 of 4,194,304 bytes gives 25. A
    ''' zero-byte read shows 100 and ends the loop. Returns True on success and False on request or
    ''' write errors.
    ''' </summary>
    Public Function DownloadSQL(ByVal fleName As String, ByVal whereToSave As String)
        Try
            Dim wRequest As HttpWebRequest
            Dim wResponse As HttpWebResponse
            Dim fileLen As Long
            Dim FSew As FileStream
            Dim Data As Byte()
            Dim ReadOn As Long
            Dim PerComplete As Long
            Try
                wRequest = HttpWebRequest.Create(fleName)
                wResponse = wRequest.GetResponse()
            Catch ex As Exception
                WriteLogServer(ex.ToString())
                Return False
            End Try
            showPercentage = New DisplayPer(AddressOf changePercentage)
            fileLen = wResponse.ContentLength
            FSew = New FileStream(whereToSave, FileMode.Create)
            Do
                ReDim Data(4095)
                ReadOn = wResponse.GetResponseStream().Read(Data, 0, 4096)
                PerComplete += ReadOn
                Dim percentage As Long = PerComplete * 100 / fileLen
                Invoke(showPercentage, percentage)
                If (ReadOn = 0) Then
                    Invoke(showPercentage, 100)
                    Exit Do
                Else
                    FSew.Write(Data, 0, ReadOn)
                End If
            Loop
            wResponse.GetResponseStream().Close()
            FSew.Close()
            wRequest.Abort()
            wRequest = Nothing
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses the search component installer by OS version: 5.1 uses the "XP" link, 5.2 "Win2K3",
    ''' and major 6 "Vista". Each link comes from the same LINK header scheme, and the installer is
    ''' downloaded, run quietly and deleted. Version 5.0 and other versions do nothing and return
    ''' True. The local OS_type shadows the field.
    ''' </summary>
    Public Function InstallWindowsSearch() As Boolean
        Try
            Dim OS_type As Integer
            Dim strToBeSearched As String()
            Dim urlWinSearch As String
            Dim wRequest As HttpWebRequest
            Dim wResponse As HttpWebResponse
            Dim i As Integer
            If is64Bit() Then
                OS_type = 64
            Else
                OS_type = 32
            End If
            Select Case Environment.OSVersion.Version.Major.ToString
                Case "5"
                    Select Case Environment.OSVersion.Version.Minor.ToString
                        Case "0"

                        Case "1"
                            urlWinSearch = String.Empty

                            Try
                                wRequest = HttpWebRequest.Create("http://vendor.example/windows search/WindowsSearchLink.php?OS_str=XP&OS_type=" & OS_type)
                                wResponse = wRequest.GetResponse()
                            Catch ex As Exception
                                WriteLogServer(ex.ToString())
                                Return False
                            End Try

                            strToBeSearched = Split(wResponse.Headers.ToString(), ControlChars.NewLine)
                            For i = 0 To strToBeSearched.Length - 1
                                If strToBeSearched(i) <> "" Then
                                    If StrComp(strToBeSearched(i).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                                        urlWinSearch = strToBeSearched(i).Substring(6)
                                        urlWinSearch = urlWinSearch.Trim()
                                        Exit For
                                    End If
                                End If
                            Next
                            wResponse.Close()
                            wRequest.Abort()
                            wRequest = Nothing

                            ' The download helper's result is not checked; the installer file is
                            ' deleted afterwards whether or not it ran.
                            If urlWinSearch IsNot String.Empty Then
                                DownloadWindowsSearch(urlWinSearch, Application.StartupPath & "\WindowsDesktopSearch.exe")
                                System.Windows.Forms.Application.DoEvents()
                                If File.Exists(Application.StartupPath & "\WindowsDesktopSearch.exe") Then
                                    File.Delete(Application.StartupPath & "\WindowsDesktopSearch.exe")
                                End If
                            Else
                                Return False
                            End If
                        Case "2"
                            Dim urlWinSearch2003 As String
                            urlWinSearch2003 = String.Empty

                            Try
                                wRequest = HttpWebRequest.Create("http://vendor.example/windows search/WindowsSearchLink.php?OS_str=" & "Win2K3" & "&OS_type=" & OS_type)
                                wResponse = wRequest.GetResponse()
                            Catch ex As Exception
                                WriteLogServer(ex.ToString())
                                Return False
                            End Try

                            strToBeSearched = Split(wResponse.Headers.ToString(), ControlChars.NewLine)
                            For i = 0 To strToBeSearched.Length - 1
                                If strToBeSearched(i) <> "" Then
                                    If StrComp(strToBeSearched(i).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                                        urlWinSearch2003 = strToBeSearched(i).Substring(6)
                                        urlWinSearch2003 = urlWinSearch2003.Trim()
                                        Exit For
                                    End If
                                End If
                            Next
                            wResponse.Close()
                            wRequest.Abort()
                            wRequest = Nothing

                            If urlWinSearch2003 IsNot String.Empty Then
                                DownloadWindowsSearch(urlWinSearch2003, Application.StartupPath & "\WindowsDesktopSearch.exe")
                                System.Windows.Forms.Application.DoEvents()

                                If File.Exists(Application.StartupPath & "\WindowsDesktopSearch.exe") Then
                                    File.Delete(Application.StartupPath & "\WindowsDesktopSearch.exe")
                                End If
                            Else
                                Return False
                            End If

                    End Select
                Case "6"
                    Dim urlWinSearchvista As String
                    urlWinSearchvista = String.Empty

                    Try
                        wRequest = HttpWebRequest.Create("http://vendor.example/windows search/WindowsSearchLink.php?OS_str=Vista&OS_type=" & OS_type)
                        wResponse = wRequest.GetResponse()
                    Catch ex As Exception
                        Return False

                    End Try

                    strToBeSearched = Split(wResponse.Headers.ToString(), ControlChars.NewLine)
                    For i = 0 To strToBeSearched.Length - 1
                        If strToBeSearched(i) <> "" Then
                            If StrComp(strToBeSearched(i).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                                urlWinSearchvista = strToBeSearched(i).Substring(6)
                                urlWinSearchvista = urlWinSearchvista.Trim()
                                Exit For
                            End If
                        End If
                    Next
                    wResponse.Close()
                    wRequest.Abort()
                    wRequest = Nothing

                    If urlWinSearchvista IsNot String.Empty Then
                        DownloadWindowsSearch(urlWinSearchvista, Application.StartupPath & "\Windows6.0.msu")
                        System.Windows.Forms.Application.DoEvents()

                        If File.Exists(Application.StartupPath & "\Windows6.0.msu") Then
                            File.Delete(Application.StartupPath & "\Windows6.0.msu")
                        End If
                    Else
                        Return False
                    End If
            End Select
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same chunked download as the SQL overload but with no progress display. It then runs the
    ''' saved file with /Quiet and waits, and returns False if the file cannot be started.
    ''' </summary>
    Public Function DownloadWindowsSearch(ByVal fleName As String, ByVal whereToSave As String)
        Try
            Dim fileLen As Long
            Dim wRequest As HttpWebRequest
            Dim wResponse As HttpWebResponse
            Dim FSew As FileStream
            Dim Data As Byte()
            Dim ReadOn As Integer
            Dim PerComplete As Integer
            Try
                wRequest = HttpWebRequest.Create(fleName)
                wResponse = wRequest.GetResponse()
            Catch ex As Exception
                WriteLogServer(ex.ToString())
                Return False
            End Try
            fileLen = wResponse.ContentLength
            FSew = New FileStream(whereToSave, FileMode.Create)
            Do
                ReDim Data(4095)
                ReadOn = wResponse.GetResponseStream().Read(Data, 0, 4096)
                PerComplete += ReadOn
                If (ReadOn = 0) Then
                    Exit Do
                Else
                    FSew.Write(Data, 0, ReadOn)
                End If
            Loop
            wResponse.GetResponseStream().Close()
            FSew.Close()
            wRequest.Abort()
            wRequest = Nothing
            Try
                Dim winSearch As Process = Process.Start(whereToSave, "/Quiet")
                winSearch.WaitForExit()
            Catch ex As Exception
                Return False
            End Try
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
            Return False
        End Try
    End Function

    'Add Fire Wall Exceptions
    Public Sub AddFireWallException()
        ' Uses the HNetCfg COM firewall objects to add enabled authorized-application entries to
        ' the current profile: the server executable, the server manager, and, when setup owns the
        ' instance, the SQL engine and the browser. Each entry is a new authorized-application
        ' object. Any error stops the remaining entries and is logged.
        Try
            Dim appType As Type = Type.GetTypeFromProgID("HnetCfg.FwAuthorizedApplication")
            Dim mgrType As Type = Type.GetTypeFromProgID("HnetCfg.FwMgr")

            Dim app1 As NetFwTypeLib.INetFwAuthorizedApplication = DirectCast(Activator.CreateInstance(appType), NetFwTypeLib.INetFwAuthorizedApplication)
            Dim mgr1 As NetFwTypeLib.INetFwMgr = DirectCast(Activator.CreateInstance(mgrType), NetFwTypeLib.INetFwMgr)

            app1.Name = "Melranex Server"
            app1.ProcessImageFileName = Application.StartupPath & "\dvServer.exe"

            app1.Enabled = True
            Dim apps1 As NetFwTypeLib.INetFwAuthorizedApplications = mgr1.LocalPolicy.CurrentProfile.AuthorizedApplications
            apps1.Add(app1)

            If blnInstallDBbyUs Then
                app1 = DirectCast(Activator.CreateInstance(appType), NetFwTypeLib.INetFwAuthorizedApplication)
                mgr1 = DirectCast(Activator.CreateInstance(mgrType), NetFwTypeLib.INetFwMgr)

                app1.Name = "SQL Server (MELRANEX)"


                app1.ProcessImageFileName = GetServicePath("MSSQL$MELRANEX")
                app1.Enabled = True

                apps1 = mgr1.LocalPolicy.CurrentProfile.AuthorizedApplications
                apps1.Add(app1)

                app1 = DirectCast(Activator.CreateInstance(appType), NetFwTypeLib.INetFwAuthorizedApplication)
                mgr1 = DirectCast(Activator.CreateInstance(mgrType), NetFwTypeLib.INetFwMgr)

                app1.Name = "SQL Server Browser"


                app1.ProcessImageFileName = GetServicePath("SQLBrowser")
                app1.Enabled = True

                apps1 = mgr1.LocalPolicy.CurrentProfile.AuthorizedApplications
                apps1.Add(app1)
            End If

            app1 = DirectCast(Activator.CreateInstance(appType), NetFwTypeLib.INetFwAuthorizedApplication)
            mgr1 = DirectCast(Activator.CreateInstance(mgrType), NetFwTypeLib.INetFwMgr)

            app1.Name = "Melranex Server Manager"


            app1.ProcessImageFileName = Application.StartupPath & "\dvSvrMgr.exe"
            app1.Enabled = True

            apps1 = mgr1.LocalPolicy.CurrentProfile.AuthorizedApplications
            apps1.Add(app1)

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Reads the service's ImagePath and strips quotes. For the named instance the path carries
    ''' arguments, so it is cut at the last backslash and sqlservr.exe appended:
    ''' "C:\X\Binn\sqlservr.exe -sINST" becomes "C:\X\Binn\sqlservr.exe". On error it logs and
    ''' returns Nothing.
    ''' </summary>
    Private Function GetServicePath(ByVal serviceName As String) As String
        Try
            Dim subKey As String = "System\CurrentControlSet\Services\" & serviceName
            Dim servicePath As String = Registry.LocalMachine.OpenSubKey(subKey).GetValue("ImagePath").ToString().Replace("""", "")
            If serviceName = "MSSQL$MELRANEX" Then
                servicePath = servicePath.Substring(0, servicePath.LastIndexOf("\"))
                servicePath = servicePath & "\sqlservr.exe"
            End If
            Return servicePath
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Stops the instance service, changes its logon to the given account through WMI
    ''' Win32_Service.Change, then calls Change again to allow desktop interaction before restarting
    ''' it. It returns False on any error so Installer can fall back to start_sqlservices.
    ''' </summary>
    Private Function startsqlservices(ByVal user As String, ByVal pwd As String) As Boolean
        Try


            docsSQL = New ServiceController("MSSQL$MELRANEX")

            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Running Then
                docsSQL.Stop()
                docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
            End If

            Dim path As String = [String].Format("Win32_Service.Name='{0}'", "MSSQL$MELRANEX")
            Dim service As New ManagementObject(New ManagementPath(path))


            ' user and pwd occupy the StartName and StartPassword slots; every other parameter
            ' stays Nothing, so it is left unchanged.
            service.InvokeMethod("Change", New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, user, pwd, Nothing, Nothing, Nothing, Nothing})
            Dim serveceparams As ManagementBaseObject = service.GetMethodParameters("Change")
            serveceparams("DesktopInteract") = True
            service.InvokeMethod("Change", serveceparams, Nothing)

            docsSQL.Refresh()

            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                docsSQL.Start()
                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
            End If
            docsSQL.Dispose()
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
            Return False
        End Try
    End Function

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Creates weekly full and incremental backup tasks that run dvScheduleBackup.exe with "\F" or
    ''' "\I" at 22:00. A task that already exists is left untouched. A failure deletes the half-made
    ''' task, and at the end bkSets is written as 3.
    ''' </summary>
    Public Sub setSchdule()
        Dim ts As New TaskScheduler.ScheduledTasks
        Dim blnPasswordProtected As Boolean = True

        Try
            bkUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkUserName")
            bkPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkPwd")
            ' In VB a Nothing string equals "", so a missing bkPwd skips decryption and later
            ' counts as empty.
            If bkPwd <> "" Then bkPwd = Decrypt(bkPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

            ts = New TaskScheduler.ScheduledTasks
            Dim FBT As TaskScheduler.Task
            Try
                FBT = ts.OpenTask("MelranexSB Full Backup")
                If FBT Is Nothing Then


                    FBT = ts.CreateTask("MelranexSB Full Backup")
                    FBT.ApplicationName = Application.StartupPath & "\dvScheduleBackup.exe"
                    FBT.WorkingDirectory = Application.StartupPath & ""
                    FBT.Parameters = "\F"
                    ' Without a full backup account, the task runs as the current user with no
                    ' password and only while that user is logged on. Otherwise it runs under the
                    ' backup account.
                    If bkUserName = "" Or bkPwd = "" Then
                        Dim Identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                        FBT.SetAccountInformation(Identity.Name.ToString(), Nothing)
                        blnPasswordProtected = False
                    Else
                        FBT.SetAccountInformation(bkUserName, bkPwd)
                        blnPasswordProtected = True
                    End If

                    'Weekely on Sunday
                    FBT.Triggers.Add(New TaskScheduler.WeeklyTrigger(22, 0, TaskScheduler.DaysOfTheWeek.Sunday))

                    If blnPasswordProtected = False Then
                        FBT.Flags = TaskScheduler.TaskFlags.RunOnlyIfLoggedOn
                    End If
                    FBT.Save()
                End If
                ' backupflag is written as "manual" whenever the full-backup step finishes without
                ' error, including when the task already existed.
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "manual")

            Catch ex As Exception
                WriteLogServer("ERROR WHILE CREATE FULL BACKUP TASK, SO DELETING TASK")
                WriteLogServer(ex.ToString)
                If show_error Then MessageBox.Show(ex.ToString())
                Try
                    ts = New TaskScheduler.ScheduledTasks
                    ts.DeleteTask("MelranexSB Full Backup")
                Catch
                End Try
            End Try


            Dim DBT As TaskScheduler.Task

            Try
                DBT = ts.OpenTask("MelranexSB Incremental Backup")
                If DBT Is Nothing Then
                    DBT = ts.CreateTask("MelranexSB Incremental Backup")
                    DBT.ApplicationName = Application.StartupPath & "\dvScheduleBackup.exe"
                    DBT.WorkingDirectory = Application.StartupPath & ""
                    DBT.Parameters = "\I"
                    If bkUserName = "" Or bkPwd = "" Then
                        Dim Identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                        DBT.SetAccountInformation(Identity.Name.ToString(), Nothing)
                    Else
                        DBT.SetAccountInformation(bkUserName, bkPwd)
                    End If

                    'create a trigger
                    Dim trs As TaskScheduler.TriggerList = DBT.Triggers

                    ' Same 22:00 start as the full backup, with the day set given by the mask
                    ' value in the constructor.
                    Dim tr As New TaskScheduler.WeeklyTrigger(22, 0, 126)

                    'Add the trigger to the task
                    DBT.Triggers.Add(tr)

                    ' The incremental task is always limited to running while the user is logged
                    ' on, whichever account it uses.
                    DBT.Flags = TaskScheduler.TaskFlags.RunOnlyIfLoggedOn

                    'realize the task
                    DBT.Save()

                End If

            Catch ex As Exception
                WriteLogServer("ERROR WHILE CREATE Incremental BACKUP TASK, SO DELETING TASK")
                WriteLogServer(ex.ToString)
                If show_error Then MessageBox.Show(ex.ToString())
                Try
                    ts = New TaskScheduler.ScheduledTasks
                    ts.DeleteTask("MelranexSB Incremental Backup")
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "manual")

                Catch
                End Try
            End Try
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("bkSets", 3)

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub

End Class
