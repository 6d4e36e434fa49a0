' Restores the application's SQL Server database and its document folder from a chosen backup set,
' and fills the audit event and user pickers. restoreincdocs drives the restore: for the "Full"
' folder it calls createsafepoint(True), which calls dbDetach and moves the live folder aside,
' then fulldbrestore loads the full backup without recovery, and restore_all_db applies the one
' increment whose folder date equals the selected date. deletesafepoint then removes or renames
' the moved-aside folder, using the parent path that createsafepoint stored in
' strdocslocation_drive, so createsafepoint must run first. createsafepoint(False) and
' restoreDBatach put the moved-aside folder back and reattach the database. The shared
' exception_flag lets only the first failure in a run show a message box.
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports DVCommon
Imports Microsoft.Win32
Imports System.Drawing
Imports DevExpress.Utils
Imports System.Security.AccessControl
Imports System.Globalization
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Threading.Thread

Partial Public Class frmServer


    Inherits DevExpress.XtraEditors.XtraForm


#Region "Restore"
    ''' <summary>
    ''' Returns True once the full set and the matching increment under path are restored and the
    ''' safe point is handled. Any exception, including one rethrown by the two restore methods,
    ''' lands in the catch and returns False. incdate is parsed with the same format as the
    ''' increment folder names, so both sides compare as DateTime values rather than as text.
    ''' </summary>
    Private Function restoreincdocs(ByVal path As String) As Boolean
        Try
            Dim lang_selected As String
            ' The registry culture decides how the MMM month abbreviation is read: Turkish names
            ' under tr-TR, English under any other value. A missing key or value throws and ends
            ' in the catch.
            lang_selected = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            Dim info As IFormatProvider
            If lang_selected = "tr-TR" Then
                info = New CultureInfo("tr-TR", True)
            Else
                info = New CultureInfo("en-GB", True)
            End If
            selected_incpath_date = Date.ParseExact(incdate, "dd-MMM-yyyy HH.mm", info)
            Dim di As New IO.DirectoryInfo(path)
            Dim aryFi As IO.DirectoryInfo() = di.GetDirectories()
            ' In name order, as Windows lists them: the full set ("Full") before its increments.
            Array.Sort(aryFi, Function(x, y) String.CompareOrdinal(x.Name, y.Name))

            For i As Short = 0 To aryFi.Length - 1
                If aryFi(i).Name = "Full" Then
                    ' The source path is built from fullFoldername rather than from the listed
                    ' folder itself. The safe point is taken before the full restore overwrites
                    ' anything, and if it cannot be made the method returns False without
                    ' restoring.
                    source_Db = path & "\" & fullFoldername
                    If createsafepoint(True) = False Then
                        Return False
                    Else
                        fulldbrestore(source_Db)
                    End If
                Else
                    Dim increment_date As String = aryFi(i).Name
                    ' Any folder other than Full must be named "Increment backup" plus one
                    ' separator and a stamp, and Substring(17) skips those 17 characters to leave
                    ' the stamp. A shorter name throws ArgumentOutOfRangeException, and a stamp
                    ' not in the exact format throws FormatException; both end the restore in the
                    ' catch.
                    increment_date = increment_date.Substring("Increment backup".Length + 1)
                    all_folder_date = Date.ParseExact(increment_date, "dd-MMM-yyyy HH.mm", info)
                    ' Together the two tests restore only the increment whose stamp equals the
                    ' selected date to the minute, so earlier and later increments are skipped.
                    If selected_incpath_date >= all_folder_date Then
                        If selected_incpath_date = all_folder_date Then
                            restore_all_db(aryFi(i).FullName)
                        End If
                    End If
                End If
            Next
            ' The result of deletesafepoint is ignored, so the method returns True even if the
            ' safe-point folder could not be removed or renamed.
            deletesafepoint()
            Return True
        Catch ex As Exception
            ' exception_flag is not reset here. A failure that restore_all_db or fulldbrestore has
            ' already reported and rethrown is therefore not logged or shown a second time.
            If exception_flag = False Then
                exception_flag = True
                WriteLogServer(ex.ToString())
                If Show_Error Then
                    Windows.Forms.MessageBox.Show(ex.ToString)
                End If
                ' Err.Number is filled from the caught exception: codes 5 and 57 get message BR42,
                ' and every other failure gets BR44.
                If (Err.Number = 5 Or Err.Number = 57) Then
                    XtraMessageBox.Show(Message("BR42"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                Else
                    XtraMessageBox.Show(Message("BR44"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If

            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Selected restore point, parsed from incdate on each restoreincdocs call.
    ''' </summary>
    Dim selected_incpath_date As DateTime
    ''' <summary>
    ''' Stamp of the increment folder being examined, only read inside the restoreincdocs loop.
    ''' </summary>
    Dim all_folder_date As DateTime
    ''' <summary>
    ''' Restores one increment from dirname with recovery, so it must follow the NoRecovery full
    ''' restore done by fulldbrestore. An empty folder makes aryFi(0) throw, and that is handled
    ''' like any other failure.
    ''' </summary>
    Private Sub restore_all_db(ByVal dirname As String)
        Dim smoConnection As New Microsoft.SqlServer.Management.Common.ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
        Dim srv As Microsoft.SqlServer.Management.Smo.Server
        Try
            srv = New Microsoft.SqlServer.Management.Smo.Server(smoConnection)
            ' Zero timeouts mean no limit, so a long restore is not cut off on the client side.
            smoConnection.ConnectTimeout = 0
            srv.ConnectionContext.ConnectTimeout = 0
            srv.ConnectionContext.StatementTimeout = 0

            Dim backupDevice As Microsoft.SqlServer.Management.Smo.BackupDeviceItem

            Dim di As New IO.DirectoryInfo(dirname & "\")

            Dim aryFi As IO.FileInfo() = di.GetFiles()

            Dim dbRestore As New Microsoft.SqlServer.Management.Smo.Restore

            ' Only the first file that GetFiles returns is used, so the folder should hold a
            ' single backup file.
            backupDevice = New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(aryFi(0).FullName, Microsoft.SqlServer.Management.Smo.DeviceType.File)
            dbRestore.NoRecovery = False
            dbRestore.Devices.Add(backupDevice)
            dbRestore.Database = DBName
            ' ContinueAfterError lets SQL Server carry on past damaged pages instead of stopping
            ' the restore.
            dbRestore.ContinueAfterError = True
            dbRestore.SqlRestore(srv)

            dbRestore.Devices.Remove(backupDevice)
        Catch ex As Exception
            ' On failure the partly restored database is dropped. srv may still be Nothing if the
            ' Server could not be created, and the inner Try swallows that and any other drop
            ' error.
            Try
                srv.KillDatabase(DBName)
            Catch ex1 As Exception
            End Try

            If exception_flag = False Then
                exception_flag = True
                WriteLogServer(ex.ToString())
                If Show_Error Then
                    Windows.Forms.MessageBox.Show(ex.ToString)
                End If
                XtraMessageBox.Show(Message("BR43"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            End If
            ' Rethrowing makes restoreincdocs return False, and its handler stays silent because
            ' exception_flag is already set.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Restores the full backup over DBName and moves its files under strDocsLocation. With
    ''' NoRecovery the database is left in the restoring state, waiting for an increment.
    ''' </summary>
    Private Sub fulldbrestore(ByVal dirname As String)
        Try
            Dim backupDevice As Microsoft.SqlServer.Management.Smo.BackupDeviceItem
            Dim smoConnection As New ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
            srv = New Server(smoConnection)
            smoConnection.ConnectTimeout = 0
            srv.ConnectionContext.ConnectTimeout = 0
            srv.ConnectionContext.StatementTimeout = 0
            ' Open sessions are ended first so the replace is not blocked. Any error here, such as
            ' the database not existing yet, is ignored.
            Try
                Dim db As Database = srv.Databases(DBName)
                If Not db Is DBNull.Value Then
                    srv.KillAllProcesses(DBName)
                End If
            Catch ex As Exception


            End Try

            Dim di As New IO.DirectoryInfo(dirname)
            Dim aryFi As IO.FileInfo() = di.GetFiles()

            backupDevice = New Microsoft.SqlServer.Management.Smo.BackupDeviceItem
            Dim dbRestore As New Microsoft.SqlServer.Management.Smo.Restore
            dbRestore.NoRecovery = True
            backupDevice = New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(aryFi(0).FullName, Microsoft.SqlServer.Management.Smo.DeviceType.File)
            dbRestore.Devices.Add(backupDevice)
            dbRestore.Database = DBName
            ' Each RelocateFile maps a logical file name in the backup to a new physical path, so
            ' the restored files land in the freshly created folder. The data file's logical name
            ' is taken to be DBName.
            dbRestore.RelocateFiles.Add(New RelocateFile(DBName, strDocsLocation & "\DB\" & DBName & ".mdf"))

            ' The log's logical name comes from getLogFileName when it has a value, and DBName &
            ' "_log" is used when it is Nothing or empty. Either way the physical file is
            ' DBName_log.ldf, the path restoreDBatach later checks.
            If getLogFileName IsNot Nothing Then
                If getLogFileName = "" Then
                    dbRestore.RelocateFiles.Add(New RelocateFile(DBName & "_log", strDocsLocation & "\DB\" & DBName & "_log.ldf"))
                Else
                    dbRestore.RelocateFiles.Add(New RelocateFile(getLogFileName.ToString, strDocsLocation & "\DB\" & DBName & "_log.ldf"))
                End If
            Else
                dbRestore.RelocateFiles.Add(New RelocateFile(DBName & "_log", strDocsLocation & "\DB\" & DBName & "_log.ldf"))
            End If

            ' FSname is relocated to a directory directly under strDocsLocation, the same
            ' directory restoreDBatach requires before it will attach.
            dbRestore.RelocateFiles.Add(New RelocateFile(FSname, strDocsLocation & "\" & FSname))

            dbRestore.ReplaceDatabase = True

            dbRestore.ContinueAfterError = True
            dbRestore.SqlRestore(srv)

            dbRestore.Devices.Remove(backupDevice)
        Catch ex As Exception
            ' Unlike restore_all_db, this logs every failure, but the message box is still shown
            ' only once per run.
            WriteLogServer(ex.ToString())
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
            If exception_flag = False Then
                exception_flag = True
                XtraMessageBox.Show(Message("BR43"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)

            End If
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' flag True moves the live folder aside as the safe point and prepares an empty one for the
    ''' restore. flag False undoes that by moving the safe point back and reattaching the database.
    ''' Inner failures are logged and return False.
    ''' </summary>
    Private Function createsafepoint(ByVal flag As Boolean) As Boolean
        ' Keeps strDocsLocation up to and including its last slash, which is its parent folder:
        ' D:\Docs\DVSB Data gives D:\Docs\. deletesafepoint reuses this value, and a path with no
        ' slash gives an empty string.
        strdocslocation_drive = strDocsLocation.Substring(0, strDocsLocation.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        Try

            If flag = True Then
                ' Sessions are ended and the database detached before the services stop, which
                ' frees its files to be moved.
                srvconnection()


                dbDetach()
                Stop_Service(Service.All, False)
                Try
                    ' A safe point left over from an earlier run is first renamed back to DVSB
                    ' Data, replacing any folder of that name, so it is not overwritten when the
                    ' current folder takes the safe-point name.
                    If Directory.Exists(strdocslocation_drive & safepoint_foldername) Then

                        If Directory.Exists(strdocslocation_drive & "\" & "DVSB Data") Then
                            DeleteFolder(strdocslocation_drive & "\" & "DVSB Data")
                        End If
                        My.Computer.FileSystem.RenameDirectory(strdocslocation_drive & "\" & safepoint_foldername, "DVSB Data")
                    End If

                    If Directory.Exists(strDocsLocation) Then
                        ' Moving the whole folder keeps the detached database files and everything
                        ' else in it intact for a rollback.
                        Directory.Move(strDocsLocation, strdocslocation_drive & safepoint_foldername)
                    End If

                    ' The new folder path is built from the DocsLocation registry value, read
                    ' again here, not from strDocsLocation.
                    My.Computer.FileSystem.CreateDirectory(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation") & "\" & databaseFolderName)

                    Start_Service(Service.All)

                Catch ex As Exception
                    WriteLogServer(ex.ToString())
                    If Show_Error Then
                        Windows.Forms.MessageBox.Show(ex.ToString)
                    End If
                    Return False


                End Try

            ElseIf flag = False Then

                Try


                    ' Only SQL Server is stopped to release the folder. The live folder is deleted
                    ' before the safe point is renamed back, and if that delete fails the method
                    ' returns False with the safe point untouched.
                    Stop_Service(Service.SQL_Server, False)

                    If Directory.Exists(strdocslocation_drive & safepoint_foldername) Then
                        If Directory.Exists(strDocsLocation) = True Then
                            If DeleteFolder(strDocsLocation) = False Then
                                Return False
                            End If
                        End If
                        My.Computer.FileSystem.RenameDirectory(strdocslocation_drive & safepoint_foldername, "DVSB Data")
                    End If

                    Start_Service(Service.SQL_Server)
                    ' restoreDBatach reports failure through restoreDBatach_failed, not through a
                    ' return value.
                    restoreDBatach()
                    If restoreDBatach_failed Then
                        Return False
                    End If

                Catch ex As Exception
                    ' Tries to restart SQL Server before reporting, so a failed rollback does not
                    ' leave it stopped.
                    Start_Service(Service.SQL_Server)
                    WriteLogServer(ex.ToString())
                    If Show_Error Then
                        Windows.Forms.MessageBox.Show(ex.ToString)
                    End If
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try


    End Function

#Region "restoring database after restoring safe point"
    ''' <summary>
    ''' Reattaches DBName from the files under DocsLocation unless a database of that name is
    ''' already listed. A status of "RECOLLATION", in any letter case, sends the outcome to the log
    ''' instead of an error box.
    ''' </summary>
    Public Sub restoreDBatach(Optional ByVal status As String = "")
        Dim comm As SqlCommand
        Dim sqlcon As SqlConnection
        ' Cleared on every call, so the flag reflects only this attempt.
        restoreDBatach_failed = False
        Try
            strDocsLocation = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation")
            sqlInstanceName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")

            Dim col As New System.Collections.Specialized.StringCollection

            sqlcon = New SqlConnection("Data Source='" & sqlInstanceName & "';User ID=sa;Password='" & SApwd & "'")
            sqlcon.Open()
            comm = New SqlCommand("SELECT COUNT(*) FROM SYS.DATABASES WHERE [NAME] = @dbName")
            comm.Parameters.AddWithValue("@dbName", If(DBName, String.Empty))
            comm.Connection = sqlcon

            ' A count of 1 means the database is already attached, so nothing is changed.
            If comm.ExecuteScalar = 1 Then
                comm.Dispose()
                sqlcon.Dispose()
                Return
            End If
            Dim serverConnection As New Microsoft.SqlServer.Management.Common.ServerConnection(sqlcon)
            srv = New Microsoft.SqlServer.Management.Smo.Server(serverConnection)
            ' Filelog holds the data (.mdf) path and File holds the log (.ldf) path. They go into
            ' col in that order, followed by the directory.
            Dim Filelog As String = strDocsLocation & "\DB\" & DBName & ".mdf"
            Dim File As String = strDocsLocation & "\DB\" & DBName & "_log.ldf"
            Dim Folderctsimg As String = strDocsLocation & "\" & FSname

            ' All three must exist. Otherwise GN20 is shown and the method returns without setting
            ' restoreDBatach_failed, so createsafepoint(False) still returns True.
            If IO.File.Exists(Filelog) And IO.File.Exists(File) And IO.Directory.Exists(Folderctsimg) Then

                col.Add(Filelog)
                col.Add(File)
                col.Add(Folderctsimg)

            Else
                XtraMessageBox.Show(Message("GN20"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                sqlcon.Dispose()
                Return

            End If

            comm = New SqlCommand()
            ' RebuildLog lets the attach build a new log if the listed one cannot be used.
            srv.AttachDatabase(DBName, col, Microsoft.SqlServer.Management.Smo.AttachOptions.RebuildLog)

            If status.ToUpper(Cl_En) = "RECOLLATION" Then
                WriteLogServer("MELRANEX DATABASE ATTACHED SUCCESSFULLY AFTER CHANGE THE COLLATION")
            End If
            sqlcon.Dispose()
        Catch ex As Exception
            ' Any exception, including a failed attach, sets the flag that createsafepoint(False)
            ' checks.
            restoreDBatach_failed = True
            sqlcon.Dispose()
            WriteLogServer(ex.ToString())
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
            If status.ToUpper(Cl_En) = "RECOLLATION" Then
                WriteLogServer("MELRANEX COULD NOT ATTACH THE DATABASE AFTER CHANGED THE COLLATION")
            Else
                XtraMessageBox.Show(Message("GN21"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            End If

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Parent folder of strDocsLocation, set by createsafepoint and read by deletesafepoint.
    ''' </summary>
    Dim strdocslocation_drive As String
    Dim restoreDBatach_failed As Boolean
    ''' <summary>
    ''' Returns True when no safe point exists, when it is deleted, or when it is renamed aside. It
    ''' returns False only if an exception escapes.
    ''' </summary>
    Private Function deletesafepoint() As Boolean
        Try

            If Directory.Exists(strdocslocation_drive & safepoint_foldername) Then
                ' Or, unlike OrElse, evaluates both calls, so both subfolders are attempted even
                ' when the first fails. If either fails, the whole safe point is renamed to
                ' RenameSafeFolder, replacing an older one, so the next createsafepoint will not
                ' find it and move it back.
                If Not DeleteFolder(strdocslocation_drive & safepoint_foldername & "\" & databaseFolderName) Or Not DeleteFolder(strdocslocation_drive & safepoint_foldername & "\" & FSname) Then
                    If Directory.Exists(strdocslocation_drive & "\" & RenameSafeFolder) Then
                        DeleteFolder(strdocslocation_drive & "\" & RenameSafeFolder)
                    End If
                    My.Computer.FileSystem.RenameDirectory(strdocslocation_drive & "\" & safepoint_foldername, RenameSafeFolder)
                    Return True
                Else
                    DeleteFolder(strdocslocation_drive & safepoint_foldername)
                End If
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Ends every session on DBName, first with dbUserName and SApwd and then with DVSBSA. Each
    ''' failure is only logged, so one working login is enough, and srv is left on the second
    ''' connection.
    ''' </summary>
    Private Sub srvconnection()
        Try
            Dim smoConnection As New ServerConnection(sqlInstanceName, dbUserName, SApwd)
            srv = New Server(smoConnection)
            Dim db As Database = srv.Databases(DBName)
            If Not db Is DBNull.Value Then

                srv.KillAllProcesses(DBName)

            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString())

        End Try
        Try
            Dim smoConnection As New ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
            srv = New Server(smoConnection)
            Dim db As Database = srv.Databases(DBName)
            If Not db Is DBNull.Value Then

                srv.KillAllProcesses(DBName)

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())

        End Try
    End Sub

#End Region

#Region "Audit"

    ''' <summary>
    ''' Resource strings for the audit events, in event order.
    ''' </summary>
    Dim auditValues() As String
    Private Sub filluserold()
        Dim dsUser As New DataSet, DR As DataRow, dtAuditEvents As DataTable

        Try

            dtAuditEvents = New DataTable
            dtAuditEvents.Columns.Add("EventName", Type.GetType("System.String"))
            dtAuditEvents.Columns.Add("EventID", Type.GetType("System.Int32"))
            auditValues = New String() {My.Resources.frmAudit_Events_Items1, My.Resources.frmAudit_Events_Items2, My.Resources.frmAudit_Events_Items3, My.Resources.frmAudit_Events_Items4, My.Resources.frmAudit_Events_Items5, My.Resources.frmAudit_Events_Items6, My.Resources.frmAudit_Events_Items7, My.Resources.frmAudit_Events_Items8, My.Resources.frmAudit_Events_Items9, My.Resources.frmAudit_Events_Items10, My.Resources.frmAudit_Events_Items11, My.Resources.frmAudit_Events_Items12, My.Resources.frmAudit_Events_Items13, My.Resources.frmAudit_Events_Items14, My.Resources.frmAudit_Events_Items15, My.Resources.frmAudit_Events_Items16, My.Resources.frmAudit_Events_Items17, My.Resources.frmAudit_Events_Items18, My.Resources.frmAudit_Events_Items19, My.Resources.frmAudit_Events_Items20, My.Resources.frmAudit_Events_Items21, My.Resources.frmAudit_Events_Items22, My.Resources.frmAudit_Events_Items23, My.Resources.frmAudit_Events_Items24, My.Resources.frmAudit_Events_Items25, My.Resources.frmAudit_Events_Items26, My.Resources.frmAudit_Events_Items27, My.Resources.frmAudit_Events_Items28, My.Resources.frmAudit_Events_Items29, My.Resources.frmAudit_Events_Items30, My.Resources.frmAudit_Events_Items31, My.Resources.frmAudit_Events_Items32, My.Resources.frmAudit_Events_Items33, My.Resources.frmAudit_Events_Items34, My.Resources.frmAudit_Events_Items35}

            ' The item at position k gets EventID k + 1, so IDs run from 2 to 36. The 18th item is
            ' skipped, so ID 19 never appears, but i still advances and keeps later IDs aligned.
            ' Without ShowShareLink, IDs 24 to 35 are left out, while the 35th item, ID 36, still
            ' appears.
            Dim strValue As String, i As Int32 = 1
            For Each strValue In auditValues
                If i <> 18 Then
                    If ShowShareLink Then
                        DR = dtAuditEvents.NewRow
                        DR("EventName") = strValue
                        DR("EventID") = i + 1
                        dtAuditEvents.Rows.Add(DR)
                    Else
                        If i + 1 < 24 Or i + 1 > 35 Then
                            DR = dtAuditEvents.NewRow
                            DR("EventName") = strValue
                            DR("EventID") = i + 1
                            dtAuditEvents.Rows.Add(DR)
                        End If
                    End If
                    i += 1
                Else
                    i += 1
                End If
            Next

            ' Checked values are joined with ';', so a selection is read as a list of EventIDs
            ' such as 2;5;20.
            chkAudit.Properties.SeparatorChar = ";"c
            chkAudit.Properties.DataSource = dtAuditEvents
            chkAudit.Properties.DisplayMember = "EventName"
            chkAudit.Properties.ValueMember = "EventID"
            ' The user picker's value member is the USERID+DELFLAG expression aliased as DELFLAG,
            ' so each user's value is built from both columns.
            objDB.cmdDataset("SELECT USERNAME,USERID+DELFLAG DELFLAG FROM USERMASTER ORDER BY USERNAME", dsUser, "FILLUSERNAME")
            chkUser.Properties.DataSource = dsUser.Tables("FILLUSERNAME")
            chkUser.Properties.DisplayMember = "USERNAME"
            chkUser.Properties.ValueMember = "DELFLAG"

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

#End Region

#Region "IO"

#End Region

End Class
