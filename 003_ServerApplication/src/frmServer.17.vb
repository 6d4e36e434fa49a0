' Manages the Windows scheduled tasks that run dvScheduleBackup.exe in full or incremental mode,
' and drives the restore tab that finds backup folders on disk and starts a restore on a worker
' thread. Both schedule handlers call checkScheduleData, then open a named task. If the task is
' missing they collect run-as credentials through frmUserInformation and create it; if it exists
' they only reopen its schedule sheet. The cancel handlers delete one task and then show the
' warning link only when the other task is also gone. For restore, defaultSettingRestore or the
' browse button passes a folder to devfullddl, which fills the full-backup combo and the fields
' dinames and finalfullrestorepath that the combo's change handler reads to list incremental
' folders.
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.Threading
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraEditors
Imports DVCommon


Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Root backup folder, used only when the chosen path lies inside a main backup folder;
    ''' devfullddl sets it and the full-combo handler reads it when dinames is Nothing.
    ''' </summary>
    Private finalfullrestorepath As String
    ''' <summary>
    ''' Main backup folders found under a chosen path, filtered so their order matches the
    ''' full-backup combo items and SelectedIndex can index into it; Nothing marks the single-folder
    ''' case.
    ''' </summary>
    Private dinames() As String
    ''' <summary>
    ''' Working list that drops rejected folders before dinames is rebuilt from it.
    ''' </summary>
    Private getDinames As ArrayList
    ''' <summary>
    ''' The path segment that contains mainFolderName, cut at the next backslash.
    ''' </summary>
    Private backup_foldername As String
    Private combo_index As Integer
    Private restore_pathlocation As String

    ''' <summary>
    ''' Both collations are cleared at the start of every restore; preCollation is read from tempdb
    ''' before the restore runs.
    ''' </summary>
    Public preCollation As String
    Public postCollation As String
    Private verifyFormPopup As String


#Region "Task Scheduler"
    ''' <summary>
    ''' Creates the full-backup task the first time, or reopens the schedule sheet of the existing
    ''' one. The task is saved only when the property sheet returns True, so closing the sheet
    ''' leaves nothing saved.
    ''' </summary>
    Private Sub SimpleButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFullbackup.Click
        Dim sc As New TaskScheduler.ScheduledTasks
        Dim blnPassword As Boolean = True
        Try
            'Melranex scheduler checking
            If Not checkScheduleData() Then
                Exit Sub
            End If

            sc = New TaskScheduler.ScheduledTasks
            ' OpenTask returning Nothing means no task with this name exists yet, which selects
            ' the create path.
            Dim t As TaskScheduler.Task = sc.OpenTask("MelranexSB Full Backup")
            If t Is Nothing Then
                XtraMessageBox.Show(MainModule.Message("BR17"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Dim frmUserInfo As frmUserInformation
                ' A destination starting with \\ is a network share, so the credential form opens
                ' in its network mode.
                If (txtBackupSchLoc.Text.Trim.StartsWith("\\")) Then
                    frmUserInfo = New frmUserInformation("BACKUP_NETWORK")
                Else
                    frmUserInfo = New frmUserInformation("BACKUP")
                End If
                If frmUserInfo.ShowDialog() = DialogResult.OK Then
                    t = sc.CreateTask("MelranexSB Full Backup")
                    t.ApplicationName = Application.StartupPath & "\" & "dvScheduleBackup.exe"
                    t.WorkingDirectory = Application.StartupPath
                    t.Parameters = "\F"
                    If frmUserInfo.chkSkipBackup.Checked Then
                        Dim currentWindowsUser As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                        ' With the skip box checked, the task runs as the current Windows user
                        ' with no stored password.
                        t.SetAccountInformation(currentWindowsUser.Name.ToString, Nothing)
                        blnPassword = False
                    Else
                        t.SetAccountInformation(frmUserInfo.txtUserName.Text, frmUserInfo.txtPassword.Text)
                        blnPassword = True
                    End If

                    If t.DisplayPropertySheet(TaskScheduler.Task.PropPages.PPG_SCHEDULE) Then
                        ' Without a stored password, Task Scheduler can only run the task while
                        ' that user is logged on, so the flag is set before Save.
                        If Not blnPassword Then : t.Flags = TaskScheduler.TaskFlags.RunOnlyIfLoggedOn : End If
                        t.Save()
                        lblMainBackup.Enabled = True
                        lblMainBackup.Visible = True
                        btnCancelMain.Visible = True
                        ' Only the first trigger is shown in the label and tooltip, even if the
                        ' sheet defined more than one.
                        lblMainBackup.Text = t.Triggers(0).ToString
                        btnFullbackup.Visible = False
                        lblMainBackup.ToolTip = t.Triggers(0).ToString
                        hypLnkBackupWarning.Visible = False
                    End If
                Else
                    Exit Sub
                End If
            Else
                If t.DisplayPropertySheet(TaskScheduler.Task.PropPages.PPG_SCHEDULE) Then
                    t.Save()
                    ' Each pass overwrites the label, so it ends with the last trigger's text,
                    ' while the tooltip always shows the first trigger.
                    For j As Int16 = 0 To t.Triggers.Count - 1
                        lblMainBackup.Text = t.Triggers(j).ToString
                        lblMainBackup.Enabled = True
                        btnCancelMain.Visible = True
                        lblFullbackup.Enabled = False
                        btnFullbackup.Visible = False
                        lblMainBackup.ToolTip = t.Triggers(0).ToString
                    Next
                End If
            End If
            ' Reached after both the create and the reopen paths unless the credential form was
            ' cancelled; the key is opened writable because SetValue needs write access.
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "manual")
        Catch ex As Exception
            ' On any failure, deletes the task and puts the buttons and label back to the
            ' unscheduled state. Errors during this cleanup are swallowed so the message and log
            ' below still run.
            Try
                sc = New TaskScheduler.ScheduledTasks
                sc.DeleteTask("MelranexSB Full Backup")
                lblMainBackup.Visible = False : btnCancelMain.Visible = False
                lblFullbackup.Enabled = True : btnFullbackup.Visible = True
                lblMainBackup.Text = "Main" : lblMainBackup.ToolTip = ""
            Catch ex1 As Exception
            End Try

            XtraMessageBox.Show(MainModule.Message("BR47"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub brnIncBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles brnIncBackup.Click
        Dim sc As New TaskScheduler.ScheduledTasks
        Dim blnPassword As Boolean = True
        Try
            'Melranex scheduler checking
            If Not checkScheduleData() Then
                Exit Sub
            End If

            sc = New TaskScheduler.ScheduledTasks
            Dim t As TaskScheduler.Task = sc.OpenTask("MelranexSB Incremental Backup")
            If t Is Nothing Then
                XtraMessageBox.Show(MainModule.Message("BR17"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Dim frmUserInfo As frmUserInformation
                If (txtBackupSchLoc.Text.Trim.StartsWith("\\")) Then
                    frmUserInfo = New frmUserInformation("BACKUP_NETWORK")
                Else
                    frmUserInfo = New frmUserInformation("BACKUP")
                End If
                If frmUserInfo.ShowDialog() = DialogResult.OK Then
                    t = sc.CreateTask("MelranexSB Incremental Backup")
                    t.ApplicationName = Application.StartupPath & "\" & "dvScheduleBackup.exe"
                    t.WorkingDirectory = Application.StartupPath
                    t.Parameters = "\I"

                    If frmUserInfo.chkSkipBackup.Checked Then
                        Dim currentWindowsUser As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
                        t.SetAccountInformation(currentWindowsUser.Name.ToString, Nothing)
                        blnPassword = False
                    Else
                        t.SetAccountInformation(frmUserInfo.txtUserName.Text, frmUserInfo.txtPassword.Text)
                        blnPassword = True
                    End If

                    If t.DisplayPropertySheet(TaskScheduler.Task.PropPages.PPG_SCHEDULE) Then
                        If Not blnPassword Then : t.Flags = TaskScheduler.TaskFlags.RunOnlyIfLoggedOn : End If
                        t.Save()
                        lblIncrBackup.Visible = True
                        btnIncreCancel.Visible = True
                        lblIncrBackup.Text = t.Triggers(0).ToString
                        brnIncBackup.Visible = False
                        lblIncrBackup.ToolTip = t.Triggers(0).ToString
                        hypLnkBackupWarning.Visible = False
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                If t.DisplayPropertySheet(TaskScheduler.Task.PropPages.PPG_SCHEDULE) Then
                    t.Save()
                    ' The body always reads trigger 0, so the result is the same however many
                    ' triggers exist.
                    For j As Int16 = 0 To t.Triggers.Count - 1
                        lblIncrBackup.Visible = True
                        btnIncreCancel.Visible = True
                        lblIncrBackup.Text = t.Triggers(0).ToString
                        brnIncBackup.Visible = False
                        lblIncrBackup.ToolTip = t.Triggers(0).ToString
                    Next
                End If
            End If
        Catch ex As Exception
            Try
                sc = New TaskScheduler.ScheduledTasks
                sc.DeleteTask("MelranexSB Incremental Backup")
                lblIncrBackup.Visible = False
                btnIncreCancel.Visible = False
                brnIncBackup.Visible = True
                lblIncrBackup.Text = My.Resources.frmServer_lblIncrBackup_Text
                lblIncrBackup.ToolTip = ""

                ' Sits inside the inner Try, so a registry failure here is swallowed with the rest
                ' of the cleanup.
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "manual")
            Catch ex1 As Exception

            End Try
            XtraMessageBox.Show(MainModule.Message("BR47"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then deletes the full-backup task and restores the schedule button.
    ''' The warning link is shown only when the bkWarning setting is True and no incremental task
    ''' exists either.
    ''' </summary>
    Private Sub btnCancelMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMain.Click
        Try
            If XtraMessageBox.Show(MainModule.Message("BR18"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
            Dim sc As New TaskScheduler.ScheduledTasks
            sc.DeleteTask("MelranexSB Full Backup")
            lblMainBackup.Visible = False : btnCancelMain.Visible = False
            lblFullbackup.Enabled = True : btnFullbackup.Visible = True
            lblMainBackup.Text = My.Resources.frmServer_lblMainBackup_Text : lblMainBackup.ToolTip = ""

            ' The key is opened read-only here because the value is only read.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkWarning") = True Then
                Dim checkTask As TaskScheduler.Task = sc.OpenTask("MelranexSB Incremental Backup")
                If checkTask Is Nothing Then
                    hypLnkBackupWarning.Visible = True
                Else
                    hypLnkBackupWarning.Visible = False
                End If
            Else
                hypLnkBackupWarning.Visible = False
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of btnCancelMain_Click for the incremental task. It also writes backupflag as
    ''' manual before re-checking the warning link against the full-backup task.
    ''' </summary>
    Private Sub btnIncreCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncreCancel.Click
        Try
            If XtraMessageBox.Show(MainModule.Message("BR18"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If


            Dim sc As New TaskScheduler.ScheduledTasks
            sc.DeleteTask("MelranexSB Incremental Backup")
            lblIncrBackup.Visible = False
            btnIncreCancel.Visible = False
            brnIncBackup.Visible = True
            lblIncrBackup.Text = My.Resources.frmServer_lblIncrBackup_Text
            lblIncrBackup.ToolTip = ""

            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("backupflag", "manual")

            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkWarning") = True Then
                Dim checkTask As TaskScheduler.Task = sc.OpenTask("MelranexSB Full Backup")
                If checkTask Is Nothing Then
                    hypLnkBackupWarning.Visible = True
                Else
                    hypLnkBackupWarning.Visible = False
                End If
            Else
                hypLnkBackupWarning.Visible = False
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Restore Data"
    ''' <summary>
    ''' Prepares the restore tab. When SQL Server isn't handled by this application, only the
    ''' message panel is shown and nothing else runs.
    ''' </summary>
    Private Sub defaultSettingRestore()
        Try
            Dim path_location As String = ""
            If blnSQLhandleByUS Then
                grpRestore.Visible = True : pnlRestoreMesssage.Visible = False
            Else
                grpRestore.Visible = False : pnlRestoreMesssage.Visible = True : pnlRestoreMesssage.Top = 12
                Exit Sub
            End If

            ' "sch" reads the scheduled backup location and "manual" reads the full backup
            ' location; any other value leaves the text box as it was.
            If backupflag = "sch" Then
                txtRestoreLocation.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("scheduleBackupLocation")
            ElseIf backupflag = "manual" Then
                txtRestoreLocation.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Full_backuplocation")
            End If

            ' Only an existing folder is scanned; otherwise the full combo is disabled and the
            ' path is cleared.
            If Directory.Exists(txtRestoreLocation.Text.Trim) Then
                devfullddl(txtRestoreLocation.Text.Trim)
            Else
                cmbFullRestoreFile.Enabled = False
                txtRestoreLocation.Text = ""
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick a restore folder and rescans it. A cancelled dialog returns an empty
    ''' SelectedPath, which clears the text box and leaves the combos untouched.
    ''' </summary>
    Private Sub btnBrowseLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseLocation.Click
        Try
            Dim fldr1 As New FolderBrowserDialog()
            fldr1.ShowNewFolderButton = True
            fldr1.Description = My.Resources.frmServer_fldr1_Description
            fldr1.ShowDialog()

            If Not (fldr1.SelectedPath.Length = 0) Then
                txtRestoreLocation.Text = fldr1.SelectedPath
            Else
                txtRestoreLocation.Text = ""
                Exit Sub
            End If
            fldr1.Dispose()
            restore_pathlocation = fldr1.SelectedPath
            cmbFullRestoreFile.Properties.Items.Clear()
            cmbIncRestoreFile.Properties.Items.Clear()

            devfullddl(restore_pathlocation)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the full-backup combo from pathloc in one of two ways. If the path contains
    ''' mainFolderName, only that one backup set is offered and dinames stays Nothing. Otherwise
    ''' every matching folder directly under pathloc is checked. A set is rejected when its full
    ''' folder holds no .bak file or contains documentFolderName.
    ''' </summary>
    Private Sub devfullddl(ByVal pathloc As String)
        cmbFullRestoreFile.Enabled = True
        finalfullrestorepath = Nothing
        dinames = Nothing
        getDinames = New ArrayList
        Try
            cmbFullRestoreFile.Properties.Items.Clear()
            cmbFullRestoreFile.SelectedIndex = -1
            cmbIncRestoreFile.Properties.Items.Clear()
            cmbIncRestoreFile.SelectedIndex = -1

            Dim j As Integer
            Dim remove As String = ""
            ' InStr is 1-based and returns 0 when there is no match, so a nonzero result counts as
            ' True below.
            Dim instringno As Integer = InStr(pathloc, mainFolderName)
            'Application path contains main backup folder
            If instringno Then
                ' Example with mainFolderName M: for pathloc D:\Bk\M01\Full, InStr gives 7, remove
                ' is D:\Bk\, the segment becomes M01 after cutting at the backslash, and
                ' finalfullrestorepath is D:\Bk\M01.
                remove = pathloc.Substring(0, instringno - 1)
                backup_foldername = pathloc.Substring(remove.Length, pathloc.Length - remove.Length)
                If backup_foldername.Contains("\") Then
                    backup_foldername = backup_foldername.Substring(0, backup_foldername.IndexOf("\"))
                End If
                finalfullrestorepath = remove + backup_foldername

                ' A full folder that contains documentFolderName makes the whole set unusable
                ' here, so the path and both lists are cleared.
                If Directory.Exists(finalfullrestorepath & "\" & fullFoldername & "\" & documentFolderName) Then
                    txtRestoreLocation.Text = ""
                    cmbFullRestoreFile.Properties.Items.Clear()
                    cmbIncRestoreFile.Properties.Items.Clear()
                    XtraMessageBox.Show(MainModule.Message("BR61"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If chkBKfileExist(finalfullrestorepath & "\" & fullFoldername) Then
                    cmbFullRestoreFile.Properties.Items.Add(backup_foldername)
                Else
                    XtraMessageBox.Show(MainModule.Message("BR63"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    cmbFullRestoreFile.Properties.Items.Clear()
                    Exit Sub
                End If
            Else
                'Application path doesn't contains main backup folder
                dinames = Directory.GetDirectories(pathloc, mainFolderName & "*", SearchOption.TopDirectoryOnly)
                Array.Sort(dinames, StringComparer.Ordinal)
                getDinames.AddRange(dinames)

                For j = 0 To dinames.Length - 1
                    If chkBKfileExist(dinames(j).ToString & "\" & fullFoldername) Then
                        If Not Directory.Exists(dinames(j).ToString & "\" & fullFoldername & "\" & documentFolderName) Then
                            ' The combo shows only the folder's leaf name; the full path stays in
                            ' dinames at the same index.
                            cmbFullRestoreFile.Properties.Items.Add(dinames(j).Remove(0, dinames(j).LastIndexOf("\") + 1))
                        Else
                            getDinames.Remove(dinames(j))
                        End If
                    Else
                        getDinames.Remove(dinames(j))
                    End If
                Next
                ' Rebuilding from getDinames drops the rejected folders, so combo index i and
                ' dinames(i) refer to the same folder.
                dinames = getDinames.ToArray(Type.GetType("System.String"))
            End If

            ' Changing SelectedIndex from -1 to 0 raises SelectedIndexChanged, which fills the
            ' incremental combo for the first set.
            If cmbFullRestoreFile.Properties.Items.Count >= 1 Then
                cmbFullRestoreFile.SelectedIndex = 0
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Lists the incremental folders of the selected full backup: every subfolder other than
    ''' fullFoldername that holds a .bak file. The incremental combo's Enabled state follows the
    ''' last folder that touched it in name order, so the full folder disables it and each later
    ''' incremental re-enables it.
    ''' </summary>
    Private Sub ComboBoxEdit1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFullRestoreFile.SelectedIndexChanged
        Try
            If Not checkRestoreData() Then
                Exit Sub
            End If

            Dim fileinfo() As System.IO.DirectoryInfo
            Dim dirinfo As System.IO.DirectoryInfo
            Dim i, j As Integer

            If dinames Is Nothing Then
                dirinfo = New System.IO.DirectoryInfo(finalfullrestorepath)
                fileinfo = dirinfo.GetDirectories
                ' In name order, as Windows lists them: "Full" before its increments.
                Array.Sort(fileinfo, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
                For i = 0 To fileinfo.Length - 1
                    If Not fileinfo(i).Name = fullFoldername Then
                        If chkBKfileExist(fileinfo(i).FullName) Then
                            cmbIncRestoreFile.Properties.Items.Add(fileinfo(i).Name)
                            cmbIncRestoreFile.Enabled = True
                        End If
                    Else
                        cmbIncRestoreFile.Enabled = False
                    End If
                Next
            Else
                ' The combo index is used directly as an index into dinames, which devfullddl kept
                ' aligned with the items.
                combo_index = cmbFullRestoreFile.SelectedIndex
                dirinfo = New System.IO.DirectoryInfo(dinames(combo_index))
                fileinfo = dirinfo.GetDirectories
                Array.Sort(fileinfo, Function(x, y) String.CompareOrdinal(x.Name, y.Name))
                For j = 0 To fileinfo.Length - 1
                    If Not fileinfo(j).Name = fullFoldername Then
                        If chkBKfileExist(fileinfo(j).FullName) Then
                            cmbIncRestoreFile.Properties.Items.Add(fileinfo(j).Name)
                            cmbIncRestoreFile.Enabled = True
                        End If
                    Else
                        cmbIncRestoreFile.Enabled = False
                        ' In this branch, meeting the full folder also clears any items added
                        ' before it in the sort order.
                        cmbIncRestoreFile.Properties.Items.Clear()
                        cmbIncRestoreFile.SelectedIndex = -1
                    End If
                Next
            End If

            If cmbIncRestoreFile.Enabled Then
                ' A blank choice is appended after the folders, so index 0 still selects the first
                ' incremental found. For subfolders F (full), I1 and I2, the list becomes I1, I2
                ' and a blank, with I1 selected.
                cmbIncRestoreFile.Properties.Items.Add("")
                If cmbIncRestoreFile.Properties.Items.Count >= 1 Then
                    cmbIncRestoreFile.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the folder holds at least one file with the .bak extension. A missing or
    ''' unreadable folder throws, and the error is logged and returns False.
    ''' </summary>
    Private Function chkBKfileExist(ByVal bkfilepath As String) As Boolean
        Try
            ' A folder with no files at all returns False before any FileInfo objects are built.
            If Directory.GetFiles(bkfilepath).Length = 0 Then
                Return False
            End If

            Dim fiDBA As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(bkfilepath)
            For Each fi As System.IO.FileInfo In fiDBA.GetFiles
                If fi.Extension = ".bak" Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks the state before a restore and starts it. It resets the collation and flag fields,
    ''' records the tempdb collation, requires a full-backup choice, and refuses while a
    ''' dvScheduleBackup process is running. It then starts SQL Server, calls verifyRestore, and
    ''' only then runs createRestore on a separate thread.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Try
            preCollation = ""
            postCollation = ""
            collationChanged = False
            verifyFormPopup = Nothing

            ' The collation query runs only when strConnectMode isn't 3; a failed query leaves
            ' preCollation empty and still lets the restore continue.
            If Not strConnectMode = 3 Then
                'For SQL Instance only
                Try
                    preCollation = objDB.cmdExecuteScalar("SELECT DATABASEPROPERTYEX('tempdb', 'Collation') SQLCollation", False)
                Catch ex As Exception
                    'does not show the error message if the excution fails.
                End Try
            End If

            WriteLogServer("Precollation is " & preCollation)
            blnScheduleProcess = False
            exception_flag = False
            If cmbFullRestoreFile.SelectedIndex = -1 Then
                XtraMessageBox.Show(MainModule.Message("BR48"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim p As Process
                ' Finding one process with this name is enough to block the restore, so the loop
                ' stops at the first match.
                For Each p In Process.GetProcessesByName("dvScheduleBackup")
                    blnScheduleProcess = True
                    Exit For
                Next
            Catch ex As Exception

            End Try
            If blnScheduleProcess Then
                XtraMessageBox.Show(MainModule.Message("BR56"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Start_Service(Service.SQL_Server)
            If Not verifyRestore() Then
                Exit Sub
            End If
            ' The restore runs off the UI thread, so this handler returns at once. The apartment
            ' state must be set to STA before Start, because it can't be changed once the thread
            ' is running.
            Dim restore_thread As New Thread(AddressOf createRestore)
            restore_thread.SetApartmentState(System.Threading.ApartmentState.STA)
            restore_thread.Start()
        Catch ex As Exception
            ' Called through Invoke so the form is updated on its UI thread.
            Invoke(showpicture, "restore", False, False)
            WriteLogServer(ex.ToString)
            If Show_Error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try

    End Sub

#End Region


End Class
