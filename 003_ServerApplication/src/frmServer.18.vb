' Verifies and restores a SQL Server database from backup folders through SQL Server Management
' Objects. verifyRestore resolves the selected backup folder, maps a network drive letter to its
' UNC root and opens srvVerify. It hands each candidate folder to verfiyRestoreFile, which checks
' one backup file and lets the user accept or reject a failure; that answer is shared through
' verifyFormPopup. createRestore resolves the path the same way and runs a full or incremental
' restore; restorefulldocs wraps restorefulldb between creating and deleting a safe point.
' Afterwards createRestore compares the database collation with the one recorded earlier and, on a
' change, rebuilds the instance with the new collation.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports System.Data.OleDb
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraEditors
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.ServiceProcess
Imports DVCommon.ModMain
Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Folder holding the full backup, built as the chosen path plus fullFoldername by both
    ''' restorefulldocs and restorefulldb.
    ''' </summary>
    Dim source_Db As String
    ''' <summary>
    ''' Text of the chosen incremental entry with its "Increment backup" prefix and the following
    ''' separator character cut off.
    ''' </summary>
    Dim incdate As String
    ''' <summary>
    ''' rs drives the real restore and rsVerify the verification; each is created anew on every call
    ''' that uses it.
    ''' </summary>
    Dim rs, rsVerify As Restore
    ''' <summary>
    ''' RestoreCopyDirectory returns this value; no code here assigns it.
    ''' </summary>
    Public rsCopyException As Boolean
    ''' <summary>
    ''' Logical log file name read at the start of createRestore; restorefulldb relocates the log
    ''' under this name, falling back to DBName &amp; "_log" when it is Nothing or empty.
    ''' </summary>
    Public getLogFileName As String
    ''' <summary>
    ''' Set by verifyRestore and read by verfiyRestoreFile, so verfiyRestoreFile needs verifyRestore
    ''' to run first.
    ''' </summary>
    Private srvVerify As Server

    ''' <summary>
    ''' Returns False when a network path cannot be used, otherwise the verification result; after a
    ''' caught exception it returns the Boolean default, False.
    ''' </summary>
    Public Function verifyRestore() As Boolean
        Try
            Try
                ' The form stays disabled while the wait dialog shows, and the Finally block
                ' re-enables it and disposes the dialog on every exit, the early Returns included.
                Enabled = False
                connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.Restore_Verify, New Size(480, 50), Me)
                connWait.Show()
                combo_index = cmbFullRestoreFile.SelectedIndex
                Dim strRestorePath As String

                ' dinames is indexed by the full-backup combo position unless finalfullrestorepath
                ' already holds an explicit path.
                If finalfullrestorepath Is Nothing Then
                    strRestorePath = dinames(combo_index)
                Else
                    strRestorePath = finalfullrestorepath
                End If

                ' Only the drive part is tested, e.g. "Z:" from "Z:\Backups\Set1".
                Dim drivetype As String = GetDriveType(strRestorePath.Substring(0, 2))
                'check here that selected path is network drive or not
                If drivetype = "4" Then
                    'if system account
                    If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then
                        ' Message BR62 is filled with two line breaks; the SQL service running as
                        ' LocalSystem stops verification of a path on a network drive.
                        XtraMessageBox.Show(String.Format(Message("BR62"), vbCrLf, vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Return False
                    End If


                    ' With Z: mapped to \\host\share, "Z:\Backups\Set1" becomes
                    ' "\\host\share\Backups\Set1"; an empty UNC root ends verification with
                    ' message SE24.
                    Dim uncPath As String = UNCPath(Mid(strRestorePath, 1, 2))
                    If uncPath = "" Then
                        XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Return False
                    End If
                    strRestorePath = uncPath + strRestorePath.Substring(2)
                End If

                ' Connect and statement timeouts are zeroed on both the connection and the server
                ' context so a long verification of a large file is not cut off.
                Dim srvConnection As New ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
                srvVerify = New Server(srvConnection)

                'This might happen in case where you dn"t have the incremental file like only full restore has been done .

                srvConnection.ConnectTimeout = 0

                srvVerify.ConnectionContext.ConnectTimeout = 0  ' 0 is infinite


                srvVerify.ConnectionContext.StatementTimeout = 0
                ' With incremental entries listed but the blank one selected, only the full backup
                ' is verified; otherwise each subfolder of the backup path is checked.
                If cmbIncRestoreFile.Properties.Items.Count <> 0 Then

                    If cmbIncRestoreFile.SelectedItem = "" Then
                        Return verfiyRestoreFile(strRestorePath, connWait)
                    End If
                    Dim di As DirectoryInfo = New DirectoryInfo(strRestorePath)
                    Dim diar1() As DirectoryInfo = di.GetDirectories
                    Dim i As Int16
                    ' Each subfolder holding a .bak has its first file verified, and the first one
                    ' that fails decides the result through the popup answer. Folders that pass
                    ' just move the loop on, and if all pass the result is True.
                    For i = 0 To diar1.Length - 1
                        ' IncludeFull is False here, so the subfolder itself, not its
                        ' fullFoldername child, supplies the file to verify.
                        If chkBKfileExist(diar1(i).FullName) AndAlso Not verfiyRestoreFile(diar1(i).FullName, connWait, False) Then Return False
                        If verifyFormPopup = "YES" Then
                            Return True
                        ElseIf verifyFormPopup = "NO" Then
                            Return False
                        End If
                    Next
                Else
                    Return verfiyRestoreFile(strRestorePath, connWait)
                End If

                ' Reached when the loop ends without verifyFormPopup holding "YES" or "NO".
                Return True
            Catch ex As Exception
                ' The exception is always logged; its full text appears on screen only when
                ' Show_Error is set.
                WriteLogServer(ex.ToString)
                If Show_Error Then MessageBox.Show(ex.ToString)
            End Try
        Finally
            Enabled = True
            If connWait IsNot Nothing Then connWait.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Verifies only the first file GetFiles returns; an empty folder makes dra(0) throw, which is
    ''' logged and yields False.
    ''' </summary>
    Function verfiyRestoreFile(ByVal path As String, ByVal obj As Form, Optional ByVal IncludeFull As Boolean = True) As Boolean
        Try
            Dim di As DirectoryInfo
            If IncludeFull = True Then
                di = New DirectoryInfo(path & "\" & fullFoldername)
            Else
                di = New DirectoryInfo(path)
            End If
            ' SqlVerify writes its error text into diar through its ByRef message argument, and
            ' that text is shown in frmRestoreLog.
            Dim diar As String = ""
            Dim dra() As FileInfo = di.GetFiles()
            rsVerify = New Microsoft.SqlServer.Management.Smo.Restore
            Dim device As New BackupDeviceItem(dra(0).FullName, DeviceType.File)
            rsVerify.Devices.Add(device)
            Dim Val = rsVerify.SqlVerify(srvVerify, diar)
            rsVerify.Devices.Remove(device)
            ' On a failed check the user decides: OK accepts the backup and gives True with
            ' verifyFormPopup "YES"; any other result gives False with "NO".
            If Not Val Then
                ' The dialog is owned by obj, the wait form passed in by verifyRestore.
                Using popup As New frmRestoreLog(diar)

                If popup.ShowDialog(obj) = Windows.Forms.DialogResult.OK Then
                    verifyFormPopup = "YES"
                    Return True
                Else
                    verifyFormPopup = "NO"
                    Return False
                End If
                End Using
            End If

            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Restore driver: resolves the path, restores full or incremental data, restarts services,
    ''' then handles a collation change; any failure path ends with a visibility call whose first
    ''' flag is False.
    ''' </summary>
    Private Sub createRestore()
        Try
            SetThreadSkin()
            ' visibility is always called through Invoke with "restore" and two flags; the first
            ' is True only while work is running and the second is True after the collation path.
            showpicture = AddressOf visibility
            Invoke(showpicture, "restore", True, False)
            getLogFileName = getDBPath(sqlInstanceName, SApwd, DBName, "LOG", dbUserName, True)

            Dim strRestorePath As String
            If finalfullrestorepath Is Nothing Then
                strRestorePath = dinames(combo_index)
            Else
                strRestorePath = finalfullrestorepath
            End If

            ' Same path resolution as in verifyRestore, but each refusal clears the progress
            ' display and leaves the Sub.
            Dim drivetype As String = GetDriveType(strRestorePath.Substring(0, 2))
            'check here that selected path is network drive or not
            If drivetype = "4" Then

                'if system account
                If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then
                    XtraMessageBox.Show(String.Format(Message("BR62"), vbCrLf, vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Invoke(showpicture, "restore", False, False)
                    Exit Sub
                End If

                Dim uncPath As String = UNCPath(Mid(strRestorePath, 1, 2))
                If uncPath = "" Then
                    XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Invoke(showpicture, "restore", False, False)
                    Exit Sub
                End If
                strRestorePath = uncPath + strRestorePath.Substring(2)
            End If

            ' When a full restore fails and createsafepoint(False) also fails, BR54 is shown with
            ' the log path and End stops the whole process.
            If cmbIncRestoreFile.Properties.Items.Count = 0 Then
                combo_index = cmbFullRestoreFile.SelectedIndex
                If Not restorefulldocs(strRestorePath) Then
                    If Not createsafepoint(False) Then
                        XtraMessageBox.Show(Message("BR54") & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVSB_log.log", strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Invoke(showpicture, "restore", False, False)
                        End
                    End If
                    If Not exception_flag Then
                        Start_Service(Service.All)
                        ' exception_flag keeps BR44 from being shown again when a deeper handler
                        ' has already reported the error.
                        exception_flag = True
                        XtraMessageBox.Show(Message("BR44"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If

                    Invoke(showpicture, "restore", False, False)
                    Exit Sub
                End If
            Else
                combo_index = cmbFullRestoreFile.SelectedIndex
                If cmbIncRestoreFile.SelectedIndex <> -1 Then
                    incdate = cmbIncRestoreFile.SelectedItem
                    If incdate = "" Then
                        ' A blank incremental entry falls through to the full-restore branch at
                        ' Line1.
                        GoTo Line1
                    End If
                    ' "Increment backup" has 16 characters, so Substring(17) turns "Increment
                    ' backup 0512" into "0512".
                    incdate = incdate.Substring(("Increment backup").Length + 1)
                    If Not restoreincdocs(strRestorePath) Then
                        If Not createsafepoint(False) Then
                            XtraMessageBox.Show(Message("BR54") & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVSB_log.log", strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End
                        End If
                        If Not exception_flag Then
                            Start_Service(Service.All)
                            exception_flag = True
                            XtraMessageBox.Show(Message("BR44"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If

                        Invoke(showpicture, "restore", False, False)
                        Exit Sub
                    End If
                Else
' Reached both when no incremental entry is selected (index -1) and through the GoTo for a blank
' entry.
Line1:
                    If Not restorefulldocs(strRestorePath) Then
                        If Not createsafepoint(False) Then
                            XtraMessageBox.Show(Message("BR54") & Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVSB_log.log", strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Invoke(showpicture, "restore", False, False)
                            End
                        End If
                        If Not exception_flag Then
                            Start_Service(Service.All)
                            exception_flag = True
                            XtraMessageBox.Show(Message("BR44"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If

                        Invoke(showpicture, "restore", False, False)
                        Exit Sub
                    End If

                End If
            End If

            Try
                ' A failure to start the SQL service is ignored, so the collation check below
                ' still runs.
                Start_Service(Service.SQL_Server)
            Catch ex As Exception
            End Try
            clearConnection()


            Invoke(showpicture, "restore", False, False)

            Try
                ' Single quotes in DBName are doubled so the name stays one SQL literal, e.g. a'b
                ' becomes 'a''b'.
                postCollation = objDB.cmdExecuteScalar("SELECT DATABASEPROPERTYEX('" & Replace(DBName, "'", "''") & "', 'Collation') SQLCollation", False)
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If Show_Error Then MessageBox.Show(ex.ToString)
            End Try
            WriteLogServer("Postcollation is " & postCollation)
            XtraMessageBox.Show(Message("BR49"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            ' Connect mode 3 skips the collation comparison; otherwise a rebuild happens only when
            ' both collations are present and differ.
            If strConnectMode <> 3 Then
                If (postCollation <> Nothing And preCollation <> Nothing) Or (postCollation <> "" And preCollation <> "") Then
                    If postCollation <> preCollation Then
                        WriteLogServer("PostCollation is : " & postCollation & " and PreCollation is : " & preCollation)
                        XtraMessageBox.Show(Message("BR60"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        collationChanged = True
                        Dim WaitDlgMsg_Collation1 As String = My.Resources.WaitDlgMsg_Collation1
                        connWait = New DevExpress.Utils.WaitDialogForm(WaitDlgMsg_Collation1, My.Resources.WaitDlgMsg_Collation, New Size(WaitDlgMsg_Collation1.Length + 425, 78), Me)
                        connWait.Show()
                        Invoke(showpicture, "restore", True, True)
                        exception_flag = True
                        Dim Time_Zone_Bias As Integer
                        If is64Bit() Then
                            Time_Zone_Bias = 64
                        Else
                            Time_Zone_Bias = 32
                        End If
                        Dim pwsd As String
                        ' The stored SA password is read from the registry and decrypted so it can
                        ' be passed to setup and used for the sa login afterwards.
                        pwsd = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"), String)

                        pwsd = Decrypt(pwsd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV16_PLACEHOLDER", 192)
                        WriteLogServer("MELRANEX IS REBUILD SQL DATABASE BASE ON THE POST COLLATION")
                        ' Double quotes in the password are backslash-escaped and removed from the
                        ' collation so each quoted setup argument stays intact.
                        Dim param As String = "/q /ACTION=RebuildDatabase /INSTANCENAME=melranex /SAPWD=""" & Replace(pwsd, """", "\""") & """ /SQLSYSADMINACCOUNTS=BUILTIN\ADMINISTRATORS /SqlCollation=""" & Replace(postCollation, """", "") & """ /hideconsole"

                        Dim pro_Recollation As System.Diagnostics.Process = System.Diagnostics.Process.Start(Application.StartupPath + "\SQL\SETUP.exe", param)
                        ' Blocks until setup finishes, because the next steps connect to the
                        ' rebuilt master database.
                        pro_Recollation.WaitForExit()
                        WriteLogServer("MELRANEX DATABASE IS REBUILDED AND CHANGED THE COLLATION")
                        Dim csbRecollation As New SqlClient.SqlConnectionStringBuilder
                        csbRecollation.DataSource = sqlInstanceName
                        csbRecollation.InitialCatalog = "master"
                        csbRecollation.UserID = "sa"
                        csbRecollation.Password = pwsd
                        Dim connStringrecollation As String = csbRecollation.ConnectionString
                        Using conn As New SqlClient.SqlConnection(connStringrecollation)
                        conn.Open()
                        Dim createinstance As New SqlClient.SqlCommand
                        ' The rebuilt instance gets FILESTREAM access level 1 before
                        ' restoreDBatach reattaches the database, whose files include the FSname
                        ' location.
                        createinstance.CommandText = "EXEC sp_configure filestream_access_level, 1 RECONFIGURE"
                        createinstance.Connection = conn
                        createinstance.ExecuteNonQuery()
                        conn.Close()
                        End Using
                        WriteLogServer("FILESTREAM CONFIGURE SUCCESSFULLY AT INSTANCE LEVEL.")

                        restoreDBatach("recollation")
                        Dim connectionrecollation As New SqlClient.SqlConnection(connStringrecollation)
                        Dim serverrecollation As New Server(New ServerConnection(connectionrecollation))

                        Const RESOURCE_NAME As String = "CREATEMELRANEXLOGIN.sql"
                        ' The login script is an embedded resource; a fixed token in it is
                        ' replaced by DVsa with single quotes doubled, so the password lands
                        ' inside a valid SQL literal.
                        Dim RESOURCE_READER As New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType, RESOURCE_NAME))
                        Dim SqlscriptTobeExec As String = RESOURCE_READER.ReadToEnd()
                        RESOURCE_READER.Close()
                        RESOURCE_READER.Dispose()
                        SqlscriptTobeExec = SqlscriptTobeExec.Replace("DVSBSA_8uSr@CLd8", DVsa.Replace("'", "''"))
                        serverrecollation.ConnectionContext.ExecuteNonQuery(SqlscriptTobeExec)

                        WriteLogServer("MELRANEX LOGIN CREATED SUCCESSFULLY")
                        connWait.Dispose()
                        Invoke(showpicture, "restore", False, True)
                    End If
                End If
            End If
            ' Reached on every successful path, with or without a collation rebuild.
            Start_Service(Service.All)

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
            ' The wait dialog may still be open from the collation path, so it is disposed here
            ' before any message appears.
            If connWait IsNot Nothing Then connWait.Dispose()
            If Not exception_flag Then
                exception_flag = True
                XtraMessageBox.Show(Message("BR44"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

            ' The second visibility flag follows collationChanged, matching the value used on the
            ' success path after a rebuild.
            If collationChanged Then
                Invoke(showpicture, "restore", False, True)
            Else
                Invoke(showpicture, "restore", False, False)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Copies a tree recursively and returns rsCopyException whatever happens, since the Finally
    ''' block sets the result.
    ''' </summary>
    Function RestoreCopyDirectory(ByVal Src As String, ByVal Dst As String) As Boolean
        Try
            ' A trailing separator lets names be appended directly, e.g. "C:\Out" plus "a.txt"
            ' gives "C:\Out\a.txt".
            If Not Dst.EndsWith(Path.DirectorySeparatorChar) Then Dst &= Path.DirectorySeparatorChar
            If Not IO.Directory.Exists(Dst) Then IO.Directory.CreateDirectory(Dst)
            Dim folder As String
            For Each folder In IO.Directory.GetFileSystemEntries(Src)
                If IO.Directory.Exists(folder) Then
                    RestoreCopyDirectory(folder, Dst & IO.Path.GetFileName(folder))
                Else

                    ' An existing target is reset to Normal attributes so a read-only file can be
                    ' overwritten.
                    If File.Exists(Dst & IO.Path.GetFileName(folder)) Then IO.File.SetAttributes(Dst & IO.Path.GetFileName(folder), FileAttributes.Normal)

                    Try
                        ' Copy errors for a single file are swallowed, so the loop goes on with
                        ' the remaining entries.
                        IO.File.Copy(folder, Dst & IO.Path.GetFileName(folder), True)
                    Catch ex As Exception
                    End Try

                End If
            Next
        Catch ex As Exception
        Finally
            RestoreCopyDirectory = rsCopyException
        End Try
    End Function


    ''' <summary>
    ''' Returns True only when the safe point was created and the restore finished; on a failure the
    ''' safe point is left in place and createRestore then calls createsafepoint(False).
    ''' </summary>
    Private Function restorefulldocs(ByVal dirname As String) As Boolean
        Try
            source_Db = dirname & "\" & fullFoldername
            If Not createsafepoint(True) Then
                Return False
            End If

            restorefulldb(dirname)

            ' Runs only after restorefulldb returns; that method rethrows its errors, so a failed
            ' restore never deletes the safe point.
            deletesafepoint()


            Return True
        Catch ex As Exception
            If Not exception_flag Then
                exception_flag = True
                WriteLogServer(ex.ToString)
                If Show_Error Then MessageBox.Show(ex.ToString)

                ' A path-too-long error gets its own message BR42; any other error gets BR44, each
                ' shown once through exception_flag.
                If ex.Message.Contains(My.Resources.Err_PathLong) Then
                    XtraMessageBox.Show(Message("BR42"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    XtraMessageBox.Show(Message("BR44"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restores the first file in the full-backup folder over DBName; e.g. with DBName "Docs" and
    ''' strDocsLocation "D:\Data", files go to D:\Data\DB\Docs.mdf and D:\Data\DB\Docs_log.ldf.
    ''' </summary>
    Private Sub restorefulldb(ByVal path As String)
        Try
            source_Db = path & "\" & fullFoldername
            Dim di As DirectoryInfo = New DirectoryInfo(source_Db)
            Dim dra() As FileInfo = di.GetFiles()
            srvconnection()
            Dim srvcon As New ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
            Dim srv As New Server(srvcon)
            srvcon.ConnectTimeout = 0
            srv.ConnectionContext.ConnectTimeout = 0
            srv.ConnectionContext.StatementTimeout = 0
            rs = New Restore
            ' Recovery runs after this single restore, so the database comes online without
            ' further log restores.
            rs.NoRecovery = False
            Dim device As New BackupDeviceItem
            device = New BackupDeviceItem(dra(0).FullName, DeviceType.File)
            rs.Devices.Add(device)
            rs.Database = DBName
            rs.RelocateFiles.Add(New RelocateFile(DBName, strDocsLocation & "\DB\" & DBName & ".mdf"))
            ' A non-empty getLogFileName names the log file to move; Nothing or empty falls back
            ' to DBName & "_log".
            If Not getLogFileName Is Nothing Then
                If getLogFileName = "" Then
                    rs.RelocateFiles.Add(New RelocateFile(DBName & "_log", strDocsLocation & "\DB\" & DBName & "_log.ldf"))
                Else
                    rs.RelocateFiles.Add(New RelocateFile(getLogFileName.ToString(), strDocsLocation & "\DB\" & DBName & "_log.ldf"))
                End If

            Else
                rs.RelocateFiles.Add(New RelocateFile(DBName & "_log", strDocsLocation & "\DB\" & DBName & "_log.ldf"))
            End If
            ' The FSname file is moved straight under strDocsLocation rather than under its DB
            ' subfolder.
            rs.RelocateFiles.Add(New RelocateFile(FSname, strDocsLocation & "\" & FSname))
            rs.ReplaceDatabase = True
            ' ReplaceDatabase overwrites the existing database, and ContinueAfterError lets the
            ' restore proceed past errors in the backup.
            rs.ContinueAfterError = True
            rs.SqlRestore(srv)

            rs.Devices.Remove(device)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
            If Not exception_flag Then
                exception_flag = True
                XtraMessageBox.Show(Message("BR43"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            ' The rethrow lets restorefulldocs see the failure; exception_flag, already set here,
            ' stops it from showing a second message.
            Throw ex
        End Try

    End Sub

End Class
