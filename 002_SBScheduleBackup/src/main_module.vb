Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.ServiceProcess
Imports DVCommon.ModMain

Imports System.Data.SqlClient
Imports System.Resources

Module main_module

    Public LocRM As ResourceManager

    Dim strBackupType As String
    Dim strBackupLocation As String
    Dim strBackupFileName As String
    Dim strBackupSubDirectory As String
    Dim strIncrementName As String

    Dim sw As StreamWriter
    Dim sr As StreamReader

    Dim dtBackupDate As DateTime

    Dim strBackupSet As String

    Dim docsIndexer As ServiceProcess.ServiceController

    Dim docsGuard As ServiceProcess.ServiceController
    Dim strDBVersion As String
    Public blnSQLhandleByUS As Boolean
    Public DBName As String
    Public sqlInstanceName As String
    Public SApwd As String
    Public DVsa As String
    Dim full_path As String
    Dim full_path_temp As String
    Dim get_full_path As String
    Dim incremental_folderpath As String
    Dim lastincremental_folderpath As String
    Dim check_creationtime As DateTime

    Dim databasebackupflag As String

    Dim constr As String
    Public blnCopyRepException As Boolean

    Dim blnShowError As Boolean = False

    ''' <summary>
    ''' This initializer runs when the module is first used, before main's Try, so a missing
    ''' registry key fails outside every handler in main.
    ''' </summary>
    Dim strDocsLocation As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation") & "\" & "Docs"

    Dim dtLastBackupDate As DateTime = New DateTime()
    Dim show_error As Boolean = False
    Dim bk As Backup = New Backup()
    Dim full_lastbackupdate As DateTime = New DateTime()
    Dim lastincremental_backupdate As DateTime = New DateTime()

    Dim mainFolderName As String = "Melranex backup "
    Dim incrementMainfoldername As String = "Increment backup "
    Dim fullFoldername As String = "Full"
    Dim documentFolderName As String = "Docs"
    Dim diffbackupfilename As String = "Differential Backup "
    Dim fullbackupfilename As String = "Full Backup "
    Dim exception_flag As Boolean = False
    Public strDVTitle As String = "Melranex SB"
    Public strDVTitleLong As String = "Melranex Small Business - Server Manager"

    Dim attempt As Boolean = False
    Dim bkSets As Integer = -1 'No. of backup sets for full backup
    Dim blnBkVerify As Boolean = True ' Do not delete increment backup if blnBkVerify is false

    Public Sub main(ByVal args() As String)

        Try
            LocRM = New ResourceManager("SBScheduleBackup.messages", GetType(main_module).Assembly)
            sqlInstanceName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
            ' The registry value is compared against True, so a missing value counts as False.
            If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("InstallDBbyUs") = True Then
                blnSQLhandleByUS = True
            Else
                blnSQLhandleByUS = False
            End If
            DBName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
            SApwd = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd")
            SApwd = main_module.Decrypt(SApwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            DVsa = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
            DVsa = main_module.Decrypt(DVsa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            ' connect timeout=0 waits for a connection without limit. The login is the fixed
            ' DVSBSA account with the decrypted DVsa password.
            constr = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";connect timeout=0;MultipleActiveResultSets=True;User ID=" & "DVSBSA" & ";Password=" & DVsa
            docsIndexer = New ServiceProcess.ServiceController("MelranexOCRSB")
            Dim backuplocation As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("Full_backuplocation") 'stores the full backup location
            Dim databasebackupflag As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("backupflag")
            strBackupLocation = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation")
            strBackupFileName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupFileName")
            bkSets = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("bkSets")
            'Check the flag that was passed in the parameter and take action accordingly

            If args(0) = "\F" Then
                ' "\F" forces a full backup and starts a new backup set.
                strBackupType = "Full"
                FullBackup() 'If flag pass is full full backup will happen 
                ' An unverified full backup leaves the registry pointing at the previous set and
                ' queues the failure alert, so later "\I" runs still diff against that set.
                If Not blnBkVerify Then
                    WriteLogServer(Message("BR40"))
                    SendEmailAlert4Backup(False)
                    Exit Try
                End If
                ' These four values must be written together. Later "\I" runs read the set path,
                ' the Full folder and the baseline date from them.
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "sch")  'if flag is full then full backup will happen and flag is changed to schedule
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("scheduleBackupLocation", full_path)  'the path is written in the schedule backuplocation this is the main path which consists of full,docs and the incremental backup
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("incrementalPathlocation", full_path_temp)   'the path is written in the incrementalPathlocation this path path consists of only full backup's path
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("incrementalCreatedate", full_lastbackupdate) 'the creationdate is stored inthe incrementalCreatedate which is used for incremental backup to find the files copied after the full backup was taken
                exception_flag = False
                SendEmailAlert4Backup(True)
            ElseIf args(0) = "\I" Then
                ' "\I" takes a differential into the current set, or a full backup first when the
                ' flag is "manual".
                strBackupType = "Incremental"
                Try
                    ' "manual" means no scheduled full set is recorded: either the last full
                    ' backup was taken by hand, or this run was relaunched after a
                    ' missing-full-backup failure.
                    If databasebackupflag = "manual" Then 'If last full backup taken manually then take full backup first and then incremental backup
                        FullBackup()
                        If Not blnBkVerify Then
                            WriteLogServer(Message("BR40"))
                            SendEmailAlert4Backup(False)
                            Exit Try
                        End If
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "sch")
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("scheduleBackupLocation", full_path)
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("incrementalPathlocation", full_path_temp)
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("incrementalCreatedate", full_lastbackupdate)
                        exception_flag = False
                    Else 'If last full backup taken schedulely then take this backup 
                        get_full_path = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("scheduleBackupLocation")
                        ' The increment folder sits inside the current full set and is named to
                        ' the minute, so two runs in the same minute share one folder.
                        incremental_folderpath = get_full_path & "\" & incrementMainfoldername & Format(Now, "dd-MMM-yyyy HH.mm")
                        check_creationtime = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("incrementalCreatedate") 'The last full backup at which creation date is compared to the files copied to take the differential backup
                        backupdb1(incremental_folderpath, "Diff")
                        If Not blnBkVerify Then
                            WriteLogServer(Message("BR40"))
                            SendEmailAlert4Backup(False)
                            Exit Try
                        End If
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("lastIncrementalfolderpath", incremental_folderpath) 'the path in which the incremental backup is saved is stored in this, to be used by the next incremental backup
                        lastincremental_folderpath = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("lastIncrementalfolderpath") 'here from the registry the path of incremental backup is taken
                        ' The new baseline is the creation time of the increment folder just made,
                        ' so the next increment picks up files changed after this one started.
                        lastincremental_backupdate = System.IO.Directory.GetCreationTime(lastincremental_folderpath) 'the creationdate of the incremental backup path is taken
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("incrementalCreatedate", lastincremental_backupdate) 'the creationdate is stored inthe incrementalCreatedate which is used for incremental backup to find the files copied after the full backup was taken
                        exception_flag = False
                    End If
                    SendEmailAlert4Backup(True)
                Catch ex As Exception 'If incremental backup fails then remove the backup folder which was created and delete it. 
                    'If all scenario fails then log the exception and exit.
                    WriteLogServer(ex.ToString()) 'logs the exception
                    If DVCommon.ModMain.show_error = True Then
                        MessageBox.Show(ex.ToString())
                    End If
                    ' The folder to remove is chosen from the registry flag. It is still "manual"
                    ' if the full backup failed before the flag was changed to "sch".
                    Dim val As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("backupflag")
                    If val = "manual" Then
                        System.IO.Directory.Delete(full_path, True)
                    Else
                        System.IO.Directory.Delete(incremental_folderpath, True)
                    End If
                    If Not exception_flag Then
                        WriteLogServer(Message("BR40"))
                    End If
                    SendEmailAlert4Backup(False)
                End Try


            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString()) 'logs the exception
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If
            If Not exception_flag Then
                WriteLogServer(Message("BR40"))
            End If
            SendEmailAlert4Backup(False)
        Finally

        End Try

    End Sub
    'full backup function
    Public Sub FullBackup()
        Try
            'Create a folder with the respective date and full backupfilename and full foldername.
            If strBackupLocation.StartsWith("\\") Then
                ' A UNC location always gets a separator. A local path gets one only if it does
                ' not already end with "\".
                full_path = strBackupLocation & "\" & mainFolderName & Format(Now, "dd-MMM-yyyy HH.mm")
            Else
                If strBackupLocation.EndsWith("\") Then
                    full_path = strBackupLocation & mainFolderName & Format(Now, "dd-MMM-yyyy HH.mm")
                Else
                    full_path = strBackupLocation & "\" & mainFolderName & Format(Now, "dd-MMM-yyyy HH.mm")
                End If
            End If
            System.IO.Directory.CreateDirectory(full_path & "\" & fullFoldername)
            full_path_temp = full_path & "\" & fullFoldername
            ' The creation time of the Full folder, taken before the database backup runs, becomes
            ' the baseline for the first increment.
            full_lastbackupdate = System.IO.Directory.GetCreationTime(full_path_temp)
            backupdb1(full_path, "Full")
            If blnBkVerify Then
                If bkSets > 0 Then
                    deleteBackUpSets()
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString()) 'logs the exception
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If
            ' Rethrown so main's handler logs BR40 and queues the failure alert.
            Throw ex
        End Try
    End Sub
    Public Sub deleteBackUpSets()
        Try
            ' Only top-level folders whose names start with "Melranex backup " count as backup
            ' sets; other folders in the location are never deleted.
            Dim arrFolder() As String = Directory.GetDirectories(strBackupLocation, mainFolderName & "*", SearchOption.TopDirectoryOnly)
            Dim i As DateComparer
            ' Count minus one leaves the set just created out of the comparison. With bkSets = 3
            ' and 5 matching folders, 4 > 3, so one folder is deleted and 4 remain. Each run
            ' deletes at most one folder.
            Dim totalBackups As Integer = arrFolder.Count - 1
            If totalBackups > bkSets Then
                i = New DateComparer
                ' DateComparer sorts ascending by folder creation time, so element 0 is the oldest
                ' backup set.
                Array.Sort(arrFolder, i)
                'ArrFolders would contain only directories of mainFolderName
                Try
                    Directory.Delete(arrFolder(0), True) ' delete directory and subs
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString()) 'logs the exception
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    'copy directory function
    Function copyDirectory(ByVal Src As [String], ByVal Dst As [String]) As Boolean
        Dim Entries As [String]()
        Dim dic1 As [String]
        Dim fileName As String
        Try
            ' blnCopyRepException stays set across the whole recursion. Once any copy fails, every
            ' later call returns True at once, and True here means failure.
            If blnCopyRepException Then
                copyDirectory = blnCopyRepException
                Exit Try
            End If
            If Not Dst.EndsWith(Path.DirectorySeparatorChar) Then Dst += Path.DirectorySeparatorChar

            If Not Directory.Exists(Dst) Then Directory.CreateDirectory(Dst)
            Entries = Directory.GetFileSystemEntries(Src)
            For Each Elemento As [String] In Entries
                dic1 = Elemento
                If Directory.Exists(Elemento) Then
                    copyDirectory(Elemento, Dst & Path.GetFileName(Elemento))
                Else
                    If File.Exists(Dst & Path.GetFileName(Elemento)) Then
                        ' Clears attributes on an existing target so File.Copy can overwrite a
                        ' read-only file.
                        File.SetAttributes(Dst & Path.GetFileName(Elemento), FileAttributes.Normal)
                    End If
                    File.Copy(Elemento, Dst & Path.GetFileName(Elemento), True)
                End If
                If blnCopyRepException Then
                    copyDirectory = blnCopyRepException
                    Exit Try
                End If
            Next
        Catch ex As Exception
            Dim strFileName As String = Path.GetFileName(dic1)
            Dim DbOpr As DBOperation.clsSQLDBOperation

            Try
                DbOpr = New DBOperation.clsSQLDBOperation(constr)
                ' Quotes are doubled so the file name is a valid SQL string literal.
                fileName = DbOpr.cmdExecuteScalar("SELECT  DBO.ABSOLUTENAMEPATH('" & strFileName.ToString.Replace("'", "''") & "','X')", False)
                DbOpr.closeConnection()
            Catch ex1 As Exception

            End Try

            WriteLogServer("File is - " & fileName & ex.ToString())
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString())
            End If

            blnCopyRepException = True
        Finally
            ' Finally makes the function always return the shared failure flag, whatever path it
            ' exits by.
            copyDirectory = blnCopyRepException
        End Try
    End Function

    Private Sub SendEmailAlert4Backup(ByVal blnSuccess As Boolean)
        Dim DbOpr As DBOperation.clsSQLDBOperation
        Try
            DbOpr = New DBOperation.clsSQLDBOperation(constr)
            Dim blnSendEmail As Boolean = False
            blnSendEmail = DbOpr.cmdExecuteScalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='SCHDBKP'", False)
            If blnSendEmail Then
                blnSendEmail = False
                ' When alerts are enabled, a failure always queues an e-mail. A success queues one
                ' only when TAGPARAM is the string "False".
                If DbOpr.cmdExecuteScalar("SELECT TAGPARAM FROM SERVERSETTINGS WHERE TAGNAME='SCHDBKP'", False) = "False" And blnSuccess = True Then
                    blnSendEmail = True
                ElseIf blnSuccess = False Then
                    blnSendEmail = True
                End If
                If blnSendEmail Then
                    ' Index 0 holds the parameter names and index 1 the values, and entries pair
                    ' up by position, so both lists must be added to in the same order.
                    Dim keyField() As ArrayList = New ArrayList() {New ArrayList(), New ArrayList()}

                    Dim strBody As String = "<table width=100% cellspacing=0 border=0 align=Left style=" & Chr(34) & "font-family: verdana; font-size: 90%;color: black" & Chr(34) & ">"
                    strBody = strBody & "<tr><td align=left>"
                    strBody = strBody & "Melranex Administrator,"

                    If blnSuccess = True Then
                        strBody = strBody & "<BR> </BR><BR> </BR>" & My.Resources.msgSuccess
                        strBody = strBody & "<BR> </BR>" & My.Resources.msgSuccess1
                    Else
                        strBody = strBody & "<BR> </BR><BR> </BR>" & My.Resources.msgFail
                    End If
                    strBody = strBody & "<BR> </BR><BR> </BR>" & My.Resources.BackType & " " & strBackupType
                    strBody = strBody & "<BR> </BR>" & My.Resources.DateTime & " " & Now
                    strBody = strBody & "<BR></BR><BR></BR>" & "<table width=100% cellspacing=0 border=0 align=Left style=" & Chr(34) & "font-family: verdana; font-size: 90%;color: black" & Chr(34) & ">" & _
                    "<tr bgcolor=#dddddd><td align=left>" & My.Resources.EmailFooter & "</td></tr></table>" & "</td></tr></table>"
                    keyField(0).Add("EMAILALERTID")
                    keyField(1).Add("SCHDBKP")
                    keyField(0).Add("EMAILFROM")
                    Dim strEmailFrom As String = DbOpr.cmdExecuteScalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='SENDEREMAIL'", False)
                    keyField(1).Add(strEmailFrom)
                    keyField(0).Add("EMAILTO")
                    Dim strEmailTo As String = DbOpr.cmdExecuteScalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='EMAILTO'", False)
                    keyField(1).Add(strEmailTo)
                    keyField(0).Add("EMAILCC")
                    keyField(1).Add(DBNull.Value)
                    keyField(0).Add("EMAILBCC")
                    keyField(1).Add(DBNull.Value)
                    keyField(0).Add("EMAILSUBJECT")
                    keyField(1).Add(My.Resources.EmailSubject)
                    keyField(0).Add("EMAILBODY")
                    keyField(1).Add(strBody)
                    DbOpr.storeProcedureNonQuery("ADDEMAILALERTQUEUE", keyField(0), keyField(1))
                End If

            End If
        Catch ex As Exception
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If
            WriteLogServer(ex.ToString())
        Finally
            If DbOpr IsNot Nothing Then DbOpr.closeConnection()
        End Try
    End Sub
    'copy document folder from the melranex path function
    Private Function backupdocs1(ByVal dirname1 As String) As Boolean

        Dim di1 As IO.DirectoryInfo
        Dim aryFi As IO.FileInfo()
        Dim fi As IO.FileInfo
        Dim aryDi As IO.DirectoryInfo()
        Dim di As IO.DirectoryInfo

        Try
            di1 = New IO.DirectoryInfo(dirname1)
            If blnCopyRepException Then
                backupdocs1 = blnCopyRepException
                Exit Try
            End If
            aryDi = di1.GetDirectories
            aryFi = di1.GetFiles()
            For Each fi In aryFi

                'If the files creationtime is greater than the checkcreationdate then select that file and create new directory if it doesnot exist and copy the file to the respective path.
                'The checkcreationdate is taken from the last full backup from the registery key.
                If fi.CreationTime >= check_creationtime OrElse fi.LastWriteTime >= check_creationtime Then
                    ' Builds the path relative to the parent of the Docs folder. With
                    ' strDocsLocation "D:\Data\Docs", LastIndexOf gives 7 and 8 characters are
                    ' removed, so "D:\Data\Docs\A" becomes "Docs\A". This assumes dirname1 starts
                    ' with that parent path.
                    If Not (System.IO.Directory.Exists((incremental_folderpath & "\" & dirname1.Remove(0, strDocsLocation.LastIndexOf("\") + 1)))) Then
                        System.IO.Directory.CreateDirectory((incremental_folderpath & "\" & dirname1.Remove(0, strDocsLocation.LastIndexOf("\") + 1)))
                    End If
                    My.Computer.FileSystem.CopyFile(fi.FullName, incremental_folderpath & "\" & dirname1.Remove(0, strDocsLocation.LastIndexOf("\") + 1) & "\" & fi.Name, True)
                    If blnCopyRepException Then
                        backupdocs1 = blnCopyRepException
                        Exit Try
                    End If
                End If
            Next
            For Each di In aryDi
                'For each directory in the doc folder go and check the path in which files were copied if it exists or not 
                backupdocs1(di.FullName)
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If
            If Not exception_flag Then
                ' Only the first failure writes BR39 or BR41. exception_flag then stops main from
                ' also logging BR40.
                If ex.Message.Contains(My.Resources.ErrMessage1) Then
                    WriteLogServer(Message("BR39"))
                    exception_flag = True
                Else
                    WriteLogServer(Message("BR41"))
                    exception_flag = True
                End If
            End If
            Throw ex
        End Try
    End Function
    'backupdb1 is the final function that takes the backup of database files and documents folder 
    Private Sub backupdb1(ByVal dirname As String, ByVal flag As String)
        Dim srvConn As Microsoft.SqlServer.Management.Common.ServerConnection
        Dim druobjDatabase As Microsoft.SqlServer.Management.Smo.Database

        Dim idx As Integer

        Dim bkFile As String
        Dim bkDD As BackupDeviceItem
        Dim errMsg As String
        Dim bkDiffFile As String
        Dim bkDiffDD As BackupDeviceItem
        Try
            srvConn = New Microsoft.SqlServer.Management.Common.ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
            errMsg = ""
            Dim cSrv As New Microsoft.SqlServer.Management.Smo.Server(srvConn)
            ' A timeout of 0 means wait without limit, so a long backup of a large database is not
            ' cut off.
            CType(srvConn, Microsoft.SqlServer.Management.Common.ConnectionSettings).ConnectTimeout = 0
            CType(cSrv.ConnectionContext, Microsoft.SqlServer.Management.Common.ConnectionSettings).ConnectTimeout = 0
            cSrv.ConnectionContext.StatementTimeout = 0
            druobjDatabase = cSrv.Databases(DBName)
            idx = druobjDatabase.DatabaseOptions.RecoveryModel
            bk.Action = BackupActionType.Database 'since this is for standard edition of sql db backup option
            bk.Database = DBName
            ' This is reset on every backup; main and FullBackup read it afterwards to decide
            ' whether to record the new set and prune old ones.
            blnBkVerify = True
            If flag = "Full" Then
                bkFile = full_path & "\" & fullFoldername & "\" & fullbackupfilename & Format(Now, "dd-MMM-yyyy HH.mm") & ".bak"
                bkDD = New BackupDeviceItem(bkFile, DeviceType.File)
                bk.Devices.Add(bkDD)
                bk.Incremental = False
                bk.SqlBackup(cSrv)  'Backup
                ' bk is module-level and reused for every call, so its device must be removed
                ' after each backup or the next backup would write to both files.
                bk.Devices.Remove(bkDD)
                WriteLogServer("Full backup complete successfully before verify")
                Try
                    Dim blnVerify As Boolean
                    Dim bkRestore As Restore = New Restore()
                    bkDD = New BackupDeviceItem(bkFile, DeviceType.File)
                    bkRestore.Devices.Add(bkDD)
                    ' SqlVerify checks that the backup file is complete and readable without
                    ' restoring it. errMsg receives the server's reason when it returns False.
                    blnVerify = bkRestore.SqlVerify(cSrv, errMsg)  'Verifies the backup 
                    bkRestore.Devices.Remove(bkDD)
                    If Not blnVerify Then
                        blnBkVerify = False
                        WriteLogServer("Full backup could not verify at path " & bkFile)
                        WriteLogServer("Full backup could not verify with error message " & errMsg)
                        Exit Try
                    Else
                        WriteLogServer("Full backup completed successfully and it is verified")
                    End If
                Catch ex As Exception
                    WriteLogServer("Error while verifying Full Backup. Error is " & ex.ToString())
                    blnBkVerify = False
                End Try
            ElseIf flag = "Diff" Then
                System.IO.Directory.CreateDirectory(dirname)
                bkDiffFile = dirname & "\" & diffbackupfilename & Format(Now, "dd-MMM-yyyy HH.mm") & ".bak"
                bkDiffDD = New BackupDeviceItem(bkDiffFile, DeviceType.File)
                bk.Devices.Add(bkDiffDD)
                ' In SMO, Incremental = True produces a differential backup against the last full
                ' database backup, which is why a missing full backup makes this call fail.
                bk.Incremental = True
                bk.SqlBackup(cSrv)
                bk.Devices.Remove(bkDiffDD)
                WriteLogServer("Incremental Backup Complete successfully before verify")

                Try
                    Dim blnVerify As Boolean
                    Dim bkRestore As Restore = New Restore()
                    bkDiffDD = New BackupDeviceItem(bkDiffFile, DeviceType.File)
                    bkRestore.Devices.Add(bkDiffDD)
                    blnVerify = bkRestore.SqlVerify(cSrv, errMsg)
                    bkRestore.Devices.Remove(bkDiffDD)
                    If Not blnVerify Then
                        blnBkVerify = False
                        WriteLogServer("Incremental Backup coult not verify at path " & bkDiffFile)
                        WriteLogServer("Incremental Backup Could Not Verify with error message " & errMsg)
                        Exit Try
                    Else
                        WriteLogServer("Incremental Backup Completed successfully and it is verified")
                    End If
                Catch ex As Exception
                    WriteLogServer("Error while verifying Incremental Backup. Error is " & ex.ToString())
                    blnBkVerify = False
                End Try

            End If

        Catch ex As Exception
            'retries a full backup if transaction log is inconsistent and only diffrential am being backed up
            WriteLogServer("Backup Failed")
            WriteLogServer(ex.ToString())
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If
            If Not exception_flag Then
                WriteLogServer(Message("BR40"))
                exception_flag = True
            End If
            If flag = "Diff" Then
                Dim ind As Integer
                ' The trigger is matched on English text inside the exception string, so only this
                ' SQL Server message, not a localized one, starts the full-backup retry.
                ind = ex.ToString.IndexOf("because a current database backup does not exist", 0)
                If ind <> -1 Then
                    ' attempt allows only one retry per process; a second matching failure in the
                    ' same run is rethrown to main.
                    If Not attempt Then
                        attempt = True
                        '---Full backup once--- if differential fails due to lack of full backup. Probably this is the FIRST backup taken
                        ' Take a FULL backup and then attempt this differential again
                        Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("backupflag", "manual")
                        ' Mono keeps registry writes in memory until the key is flushed; the new process reads the key's file.
                        Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").Flush()
                        ' Relaunches this executable with "\I" after setting backupflag to
                        ' "manual", then End stops the current process. The new process sees
                        ' "manual" and runs FullBackup before continuing, so the differential is
                        ' replaced by a fresh full set.
                        System.Diagnostics.Process.Start(System.IO.Path.Combine(Application.StartupPath, "dvScheduleBackup.exe"), """\I""")
                        End
                    Else 'Stop after one attempt
                        Throw ex
                    End If
                Else
                    Throw ex
                End If
            Else

                Throw ex
            End If
        End Try
    End Sub
    Public Function Message(ByVal tag As String) As String

        Try
            ' A missing tag gives Nothing, and so does any exception.
            Message = LocRM.GetString(tag)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If DVCommon.ModMain.show_error = True Then
                MsgBox(ex.ToString())
            End If

        End Try

    End Function

    Public Sub DeleteFolder(ByVal dirName As String)
        'temp to delete selected Backup Set
        Dim blnSuccess As Boolean

        Dim di As IO.DirectoryInfo
        Dim aryDi As IO.DirectoryInfo()
        Dim di1 As IO.DirectoryInfo
        Dim aryFi As IO.FileInfo()
        Dim fi As IO.FileInfo


        Try
            di = New IO.DirectoryInfo(dirName)
            blnSuccess = False
            aryDi = di.GetDirectories
            For Each di1 In aryDi
                DeleteFolder(di1.FullName)
            Next
            aryFi = di.GetFiles()
            For Each fi In aryFi
                fi.Attributes = FileAttributes.Normal
                File.Delete(fi.FullName)
            Next
            ' Subfolders and files are removed first because the non-recursive Directory.Delete
            ' needs an empty folder. Attributes are cleared so read-only items can be deleted.
            di.Attributes = FileAttributes.Normal
            Directory.Delete(dirName)

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If blnShowError = True Then
                MessageBox.Show(ex.ToString())
            End If

        End Try
    End Sub
    Dim psFolderPath As String
    Dim plngFolderSize As Long

    Private Function GetFolderSize(ByVal FolderPath) As Long

        ' An empty psFolderPath marks the outermost call. Only that call resets the running total
        ' and returns it; nested calls add into plngFolderSize and return 0.
        If psFolderPath = "" Then
            plngFolderSize = 0
            psFolderPath = FolderPath
        End If
        Dim di As New IO.DirectoryInfo(FolderPath)

        Dim aryDi As IO.DirectoryInfo()
        Dim aryFi As IO.FileInfo()
        Dim di1 As IO.DirectoryInfo
        Dim fi As IO.FileInfo

        aryDi = di.GetDirectories
        aryFi = di.GetFiles()
        For Each fi In aryFi

            plngFolderSize = plngFolderSize + fi.Length
        Next
        For Each di1 In aryDi

            GetFolderSize(di1.FullName)

        Next
        If FolderPath = psFolderPath Then
            psFolderPath = ""
            GetFolderSize = plngFolderSize
        End If
    End Function
    ''' <summary>
    ''' docsGuard is stopped before docsIndexer, and start_indexing starts them in reverse order.
    ''' </summary>
    Private Sub stop_indexing()
        Try
            docsGuard.Refresh()
            If docsGuard.Status = ServiceControllerStatus.Running Then
                docsGuard.Stop()
                ' Polls every 100 ms with no upper limit, so a service that never reaches Stopped
                ' blocks here.
                While docsGuard.Status <> ServiceControllerStatus.Stopped
                    System.Threading.Thread.Sleep(100)
                    docsGuard.Refresh()
                End While
            End If
            docsIndexer.Refresh()
            If docsIndexer.Status = ServiceControllerStatus.Running Then
                docsIndexer.Stop()
                While docsIndexer.Status <> ServiceControllerStatus.Stopped
                    System.Threading.Thread.Sleep(100)
                    docsIndexer.Refresh()
                End While
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    Private Sub start_indexing()
        Try
            docsIndexer.Refresh()
            If docsIndexer.Status = ServiceControllerStatus.Stopped Then
                docsIndexer.Start()
                While docsIndexer.Status <> ServiceControllerStatus.Running
                    System.Threading.Thread.Sleep(100)
                    docsIndexer.Refresh()
                End While
            End If
            docsGuard.Refresh()
            If docsGuard.Status = ServiceControllerStatus.Stopped Then
                docsGuard.Start()
                While docsGuard.Status <> ServiceControllerStatus.Running
                    System.Threading.Thread.Sleep(100)
                    docsGuard.Refresh()
                End While
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub


    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            '' Convert strings into byte arrays.
            '' Let us assume that strings only contain ASCII codes.
            '' If strings include Unicode characters, use Unicode, UTF7, or UTF8
            '' encoding.

            Dim initVectorBytes As Byte()
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)

            '' First, we must create a password, from which the key will be derived.
            '' This password will be generated from the specified passphrase and 
            '' salt value. The password will be created using the specified hash 
            '' algorithm. Password creation can be done in several iterations.

            Dim saltValueBytes As Byte()

            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

            '' Convert our ciphertext into a byte array.

            Dim cipherTextBytes() As Byte

            cipherTextBytes = Convert.FromBase64String(cipherText)

            '' Derive key, which will be used to decrypt the text.

            Dim password As PasswordDeriveBytes

            password = New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

            '' Convert key to a byte array adjusting the size from bits to bytes.

            Dim keyBytes As Byte()

            ' keySize is in bits. 192 / 8 gives a 24-byte key.
            keyBytes = password.GetBytes(keySize / 8)

            '' Initialize Rijndael key object.
            Dim symmetricKey As RijndaelManaged

            symmetricKey = New RijndaelManaged

            '' It is reasonable to set encryption mode to Cipher Block Chaining
            '' (CBC). Use default options for other symmetric key parameters.

            symmetricKey.Mode = CipherMode.CBC

            '' Initialize decryptor.

            Dim decryptor As ICryptoTransform

            decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

            '' Define memory stream which will be used to hold encrypted data.

            Dim memoryStream As MemoryStream
            memoryStream = New MemoryStream(cipherTextBytes)

            Dim cryptoStream As CryptoStream

            cryptoStream = New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

            '' Since at this point we don't know what the size of decrypted data
            '' will be, allocate the buffer long enough to hold ciphertext;
            '' plaintext is never longer than ciphertext.

            Dim plainTextBytes() As Byte
            Dim decryptedByteCount As Integer

            ' ReDim takes an upper bound, so the buffer is one byte longer than the ciphertext.
            ' Plaintext is never longer than the ciphertext.
            ReDim plainTextBytes(cipherTextBytes.Length)

            '' Start decrypting.

            decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

            '' Close both streams.
            memoryStream.Close()
            cryptoStream.Close()

            '' Convert decrypted data into a string. 
            '' Let us assume that the original plaintext string was UTF8-encoded.

            Dim plainText2 As String

            ' Only decryptedByteCount bytes are decoded; the rest of the buffer is unused.
            plainText2 = System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)

            '' Return decrypted string.

            Decrypt = plainText2
        Catch ex As Exception
            ' On failure the function returns Nothing, and the caller receives it as the password.
            WriteLogServer(ex.ToString())
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function

    Class DateComparer
        Implements IComparer

        ''' <summary>
        ''' Orders directory paths by their creation time, earliest first. Equal times compare as 0.
        ''' </summary>
        Public Function Compare(ByVal info1 As Object, ByVal info2 As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim dt1 As Date
            Dim dt2 As Date
            Dim dirinfo1 As IO.DirectoryInfo = New IO.DirectoryInfo(info1.ToString)
            Dim dirinfo2 As IO.DirectoryInfo = New IO.DirectoryInfo(info2.ToString)
            dt1 = dirinfo1.CreationTime
            dt2 = dirinfo2.CreationTime
            If dt1 > dt2 Then 'dt1 is after dt2
                Return 1
            ElseIf dt1 < dt2 Then 'dt2 is after dt1
                Return -1
            ElseIf dt1 = dt2 Then
                Return 0
            End If
        End Function
    End Class
End Module
