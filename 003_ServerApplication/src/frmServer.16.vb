' Runs the backup side of the server admin form: it loads saved backup settings and scheduled-task
' state into the controls, lets the user pick folders for manual and scheduled backups, and runs a
' manual full SQL Server backup. The settings sit under one LocalMachine registry key that these
' methods read and write, so the chosen folder, the backup set count and the last full-backup
' folder are shared through it. A backup click checks the folder and looks for a running
' scheduled-backup process, then starts manual_fullbackup on a new thread. That worker reaches the
' form only through Invoke: it calls visibility to show the processing image and disable the form,
' and it shows the verify wait dialog while the new backup file is checked with a restore-verify.
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.SqlServer.Management.Smo
Imports System.Threading
Imports System.DirectoryServices
Imports System.ServiceProcess
Imports System.Net.Mail
Imports DevExpress.XtraEditors

Imports DVCommon.ModMain
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Security.Principal
Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' SMO server object built by manual_fullbackup on its worker thread; it is reused for the
    ''' verify step after the backup.
    ''' </summary>
    Dim srv As Microsoft.SqlServer.Management.Smo.Server
    ''' <summary>
    ''' Verify wait dialog. It is created and disposed on the UI thread through ShowVerifyWait and
    ''' CloseVerifyWait, and the error paths check it for Nothing before closing it.
    ''' </summary>
    Dim connWait As DevExpress.Utils.WaitDialogForm

    ''' <summary>
    ''' Processing image for a backup. It is created by a start call to visibility and closed by the
    ''' matching stop call.
    ''' </summary>
    Dim frmBackupImage As frmBackuRestoreProcessingImage
    Dim frmRestore As frmBackuRestoreProcessingImage
    ''' <summary>
    ''' Delegate pointing at visibility, so the worker thread can marshal start and stop calls
    ''' through Me.Invoke.
    ''' </summary>
    Dim showpicture As displaypicture

#Region " Show or hide the backup/restore processing image"
    ''' <summary>
    ''' Shows or hides the processing image for "BACKUP" or "RESTORE" (matched without regard to
    ''' case) and disables the form while work runs. A stop call must follow a start call of the
    ''' same type, because it closes the image form that the start call stored. For RESTORE with
    ''' collationStat True, only the form's Enabled state changes and no image is created or closed.
    ''' </summary>
    Public Sub visibility(ByVal type As String, ByVal blnStartStop As Boolean, ByVal collationStat As Boolean)
        Try

            ' Any other type string matches no case, so the call does nothing.
            Select Case type.ToUpper(Cl_En)

                Case "BACKUP"
                    If blnStartStop Then
                        frmBackupImage = New frmBackuRestoreProcessingImage("BACKUP")
                        frmBackupImage.Show()
                        Me.Enabled = False
                    Else
                        frmBackupImage.Close()
                        frmBackupImage.Dispose()
                        Me.Enabled = True
                    End If
                Case "RESTORE"
                    If blnStartStop Then
                        If collationStat = False Then
                            frmRestore = New frmBackuRestoreProcessingImage("RESTORE")
                            frmRestore.Show()
                        End If
                        Me.Enabled = False

                    Else

                        If collationStat = False Then
                            frmRestore.Close()
                            frmRestore.Dispose()
                        End If


                        Me.Enabled = True
                    End If

            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region " function to check whether the backup is scheduled or not"
    '**********************************************************************
    '	function to check whether the backup is scheduled or not
    '**********************************************************************
    Private Function chkBackupWarning() As Boolean
        ' Returns True when either the full or the incremental scheduled task exists, and False
        ' only when both are missing. If an exception is caught, it is logged and the function
        ' ends with the default Boolean value, False.
        Try
            Dim tasks As New TaskScheduler.ScheduledTasks
            Dim task As TaskScheduler.Task
            Dim taskf As TaskScheduler.Task

            task = tasks.OpenTask("MelranexSB Incremental Backup")
            taskf = tasks.OpenTask("MelranexSB Full Backup")
            ' Both operands are evaluated, and both must be Nothing for the False result.
            If task Is Nothing And taskf Is Nothing Then
                Return False
            End If

            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
#End Region

#Region " Functions to create Default Setting for backup when admin System is loading"

    ''' <summary>
    ''' Fills the backup settings controls from the registry and the task scheduler when the form
    ''' loads. When blnSQLhandleByUS is False, it stops after swapping panels, so the folder boxes
    ''' and the task labels stay untouched.
    ''' </summary>
    Private Sub defaultSettingBackup()
        Dim strfbtloc As String
        Dim strschloc As String

        strfbtloc = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Full_backuplocation")
        strschloc = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("schBackupLocation")
        Try

            ' Setting blnBkSets lets later spinner edits be saved. Locking events while the stored
            ' value is loaded keeps EditValueChanged from writing that same value straight back.
            blnBkSets = True
            With spnBackupSet
                .Properties.LockEvents()
                .EditValue = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkSets")
                .Properties.UnLockEvents()
            End With
            pnlOwn.Visible = True
            If blnSQLhandleByUS = True Then
                pnlOwn.Visible = True
                pnlUser.Visible = False
            Else
                pnlOwn.Visible = False
                pnlUser.Visible = True
                Exit Sub
            End If

            ' A missing Full_backuplocation falls back to the general BackupLocation value.
            If strfbtloc = Nothing Then

                txtBackupLoc.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("BackupLocation")
            Else
                ' Full_backuplocation holds the timestamped folder that manual_fullbackup created,
                ' so cutting after the last backslash gives its parent. Example:
                ' "\\host\share\Bk\Main 01.00" becomes "\\host\share\Bk\".
                txtBackupLoc.Text = strfbtloc.Substring(0, strfbtloc.LastIndexOf("\") + 1)

            End If

            If strschloc = Nothing Then
                txtBackupSchLoc.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("BackupLocation")
            Else
                txtBackupSchLoc.Text = strschloc

            End If
            Dim tasks As New TaskScheduler.ScheduledTasks
            Dim task As TaskScheduler.Task
            Dim i As Short

            ' A full-backup task that exists swaps the schedule button for its trigger description
            ' and a cancel button.
            task = tasks.OpenTask("MelranexSB Full Backup")

            If task IsNot Nothing Then
                ' Each pass overwrites the label, so it ends with the text of the last trigger.
                ' With no triggers the loop runs zero times and the label keeps its earlier text.
                For i = CShort(0) To CShort(task.Triggers.Count - 1)
                    Me.lblMainBackup.Text = task.Triggers(i).ToString()
                    Me.lblMainBackup.ToolTip = task.Triggers(i).ToString()
                Next
                task.Close()
                task = Nothing
                Me.lblMainBackup.Enabled = True
                Me.btnCancelMain.Visible = True
                Me.btnFullbackup.Visible = False
            Else
                Me.lblMainBackup.Visible = False
                Me.btnCancelMain.Visible = False
                Me.lblFullbackup.Enabled = True
                Me.btnFullbackup.Visible = True
                Me.lblMainBackup.ToolTip = ""

            End If


            task = tasks.OpenTask("MelranexSB Incremental Backup")
            If task IsNot Nothing Then

                ' The loop body always reads trigger 0, so the label shows the first trigger
                ' however many there are.
                For i = CShort(0) To CShort(task.Triggers.Count - 1)
                    Me.lblIncrBackup.Visible = True
                    Me.btnIncreCancel.Visible = True

                    Me.lblIncrBackup.Text = task.Triggers(0).ToString()
                    Me.brnIncBackup.Visible = False
                    Me.lblIncrBackup.ToolTip = task.Triggers(0).ToString()
                Next
                task.Close()
                task = Nothing
            Else
                Me.lblIncrBackup.Visible = False
                Me.btnIncreCancel.Visible = False
                Me.brnIncBackup.Visible = True
                Me.lblIncrBackup.ToolTip = ""
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region " Event Handlers"
#Region " Settings Event Handlers"
    ''' <summary>
    ''' Saves the backup set count to the registry as text on each change, but only after
    ''' defaultSettingBackup has set blnBkSets.
    ''' </summary>
    Private Sub spnBackupSet_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles spnBackupSet.EditValueChanged
        Try
            If blnBkSets = True Then

                Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("bkSets", Me.spnBackupSet.EditValue.ToString())
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    '====================================================================================================================
    Private Sub btnBrowLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowLoc.Click, btnBrowSche.Click
        Dim strTemp As String
        If blnSQLhandleByUS = False Then
            XtraMessageBox.Show(Message("BR45"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim objDir As New FolderBrowserDialog
        Try
            objDir.ShowNewFolderButton = True

            objDir.Description = My.Resources.frmServer_fldr1_Description

            objDir.ShowDialog()

            ' A cancelled dialog leaves SelectedPath empty, so nothing changes.
            If objDir.SelectedPath.Length <> 0 Then
                If DirectCast(sender, DevExpress.XtraEditors.SimpleButton).Name = "btnBrowLoc" Then
                    Me.txtBackupLoc.Text = objDir.SelectedPath

                    ' A UNC path while the SQL service logs on as LocalSystem brings up the BR62
                    ' notice, and the method returns before anything is saved.
                    If Me.txtBackupLoc.Text.ToString().StartsWith("\\") = True Then
                        If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then


                            XtraMessageBox.Show((String.Format(Message("BR62"), vbCrLf, vbCrLf)), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub


                        End If
                    End If
                ElseIf DirectCast(sender, DevExpress.XtraEditors.SimpleButton).Name = "btnBrowSche" Then
                    Me.txtBackupSchLoc.Text = objDir.SelectedPath
                    If Me.txtBackupSchLoc.Text.StartsWith("\\") = True Then
                        If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then
                            XtraMessageBox.Show((String.Format(Message("BR62"), vbCrLf, vbCrLf)), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' After a rejected folder, the box goes back to the stored schedule
                            ' location, or to blank when none is stored.
                            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation") = "" Then
                                Me.txtBackupSchLoc.Text = ""
                            Else
                                Me.txtBackupSchLoc.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation")
                            End If

                            Exit Sub
                        End If
                    End If

                    ' The first two characters are taken as the drive, for example "Z:" from
                    ' "Z:\Bk". A path shorter than two characters throws, and the exception is
                    ' logged by the Catch.
                    strTemp = GetDriveType(Me.txtBackupSchLoc.Text.Trim().Substring(0, 2))
                    If strTemp = "4" Then
                        If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then
                            XtraMessageBox.Show((String.Format(Message("BR62"), vbCrLf, vbCrLf)), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation") = "" Then
                                Me.txtBackupSchLoc.Text = ""
                            Else
                                Me.txtBackupSchLoc.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation")
                            End If
                            Exit Sub
                        Else
                            ' The drive letter is swapped for its UNC prefix so that the stored
                            ' path does not depend on a drive mapping. Example: with
                            ' "\\host\share" returned for "Z:", the path "Z:\Bk" becomes
                            ' "\\host\share\Bk". An empty result shows SE24 and restores the
                            ' stored location.
                            Dim strUNCPath As String
                            strUNCPath = UNCPath(Mid(Me.txtBackupSchLoc.Text.Trim(), 1, 2))
                            If strUNCPath = "" Then
                                XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.txtBackupSchLoc.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation")
                                Exit Sub
                            Else
                                Me.txtBackupSchLoc.Text = strUNCPath & Me.txtBackupSchLoc.Text.Substring(2)
                            End If
                        End If
                    End If

                    ' backupflag is set to "manual" when the new location differs from the stored
                    ' one, or when none is stored. Re-selecting the same folder leaves the flag as
                    ' it is.
                    If chkOldSchBackupLocationComparison(Me.txtBackupSchLoc.Text.Trim) = False Then
                        Dim kkey As RegistryKey
                        kkey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                        'Set the value
                        kkey.SetValue("backupflag", "manual")
                        kkey.Close()
                    End If
                    Using schKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                        schKey.SetValue("schBackupLocation", Me.txtBackupSchLoc.Text.Trim())
                    End Using
                End If
            End If


        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            objDir.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when a stored schedule location exists and equals strLocPath exactly (the
    ''' comparison is case-sensitive). An exception is logged and gives the default False.
    ''' </summary>
    Private Function chkOldSchBackupLocationComparison(ByVal strLocPath As String) As Boolean
        Dim strOldPath As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("schBackupLocation")
        Try
            If strOldPath = Nothing Or strOldPath = "" Then
                Return False
            Else
                If strLocPath <> strOldPath Then
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
#End Region
#Region " Backup handling Event handlers"


    ''' <summary>
    ''' Checks the manual backup folder, refuses to run while a "dvScheduleBackup" process exists,
    ''' and then starts manual_fullbackup on its own thread so the form stays responsive.
    ''' </summary>
    Private Sub btnBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        Try
            Dim db As System.Diagnostics.Process()
            Dim dbp As System.Diagnostics.Process
            blnScheduleProcess = False

            If Me.txtBackupLoc.Text.Trim() = "" Then
                XtraMessageBox.Show(Message("BR51"), strDVTitleServer, MessageBoxButtons.OK)
                Exit Sub
            Else

                If Me.txtBackupLoc.Text.ToString().StartsWith("\\") = True Then
                    If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then
                        XtraMessageBox.Show((String.Format(Message("BR62"), vbCrLf, vbCrLf)), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If
            Try
                'Verify whether scheduled backup is running or not
                db = Process.GetProcessesByName("dvScheduleBackup")
                For Each dbp In db
                    blnScheduleProcess = True
                    Exit For
                Next
            Catch ex As Exception

            End Try
            If blnScheduleProcess Then
                XtraMessageBox.Show(Message("BR55"), strDVTitleServer, MessageBoxButtons.OK)
                Exit Sub
            End If

            Dim thrd1 As Thread
            thrd1 = New Thread(AddressOf manual_fullbackup)
            thrd1.Start()

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Worker-thread body of a manual full backup. It builds a timestamped destination folder,
    ''' backs the database up with SMO, records the folder in the registry, and then verifies the
    ''' file. Every read or write of form state goes through Invoke.
    ''' </summary>
    Private Sub manual_fullbackup()
        SetThreadSkin()
        Dim deviceitem As Microsoft.SqlServer.Management.Smo.BackupDeviceItem
        If blnSQLhandleByUS = False Then
            XtraMessageBox.Show(Message("BR45"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim db As Microsoft.SqlServer.Management.Smo.Database
        Dim strTemp As String
        Dim strMessage As String = ""
        Dim path As String
        Dim recoverymodel As Integer
        Dim rst As Microsoft.SqlServer.Management.Smo.Restore
        Dim ServerPath As String
        Dim strPath As String
        Dim strLocText As String
        Dim bln As Boolean
        Dim coninfo As Microsoft.SqlServer.Management.Common.ServerConnection

        Try


            showpicture = AddressOf visibility
            ' Disables the form and shows the backup image. Each exit path after this line needs a
            ' matching stop call, as in the early returns and in the outer Catch.
            Me.Invoke(showpicture, "backup", True, False)
            ' The text box is read through Invoke because this method runs off the UI thread.
            strLocText = CStr(Me.Invoke(New GetTextDelegate(AddressOf GetBackupLocText)))
            strPath = strLocText.Trim()
            If strPath.StartsWith("\\") Then
                If strPath.EndsWith("\") Then
                    ' Example: "\\host\share\Bk" becomes "\\host\share\Bk\" + mainFolderName + a
                    ' stamp in dd-MMM-yyyy HH.mm form. A trailing backslash is not doubled.
                    path = strLocText + mainFolderName + Format(Now, "dd-MMM-yyyy HH.mm")
                Else
                    path = strLocText + "\" + mainFolderName + Format(Now, "dd-MMM-yyyy HH.mm")
                End If
            Else

                strTemp = GetDriveType(strPath.Substring(0, 2))
                path = strLocText
                If strTemp = "4" Then

                    If getServiceLogon("MSSQL$MELRANEX") = "LocalSystem" Then
                        XtraMessageBox.Show((String.Format(Message("BR62"), vbCrLf, vbCrLf)), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Invoke(showpicture, "backup", False, False)
                        Exit Sub
                    End If
                    ' As in the browse handler, the drive letter is replaced by its UNC prefix, so
                    ' the folder saved for later runs is the resolved network path.
                    path = UNCPath(Mid(strPath, 1, 2))

                    If path = "" Then
                        XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Invoke(showpicture, "backup", False, False)
                        Exit Sub
                    End If
                    path = path + strLocText.Substring(2)
                End If
                If path.EndsWith("\") Then
                    path = path + mainFolderName + Format(Now, "dd-MMM-yyyy HH.mm")
                Else
                    path = path + "\" + mainFolderName + Format(Now, "dd-MMM-yyyy HH.mm")
                End If

            End If
            ' The backup file goes into the fullFoldername subfolder and is named after the
            ' current minute with a ".bak" extension.
            IO.Directory.CreateDirectory(path + "\" + fullFoldername)

            ServerPath = path + "\" + fullFoldername + "\" + Format(Now, "dd-MMM-yyyy HH.mm") + ".bak"
            coninfo = New Microsoft.SqlServer.Management.Common.ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
            srv = New Microsoft.SqlServer.Management.Smo.Server(coninfo)

            ' A value of 0 removes the connect and statement time limits, so a long backup is not
            ' cut off.
            coninfo.ConnectTimeout = 0
            srv.ConnectionContext.ConnectTimeout = 0
            srv.ConnectionContext.StatementTimeout = 0
            db = srv.Databases(DBName)
            recoverymodel = db.DatabaseOptions.RecoveryModel
            bk.Action = Microsoft.SqlServer.Management.Smo.BackupActionType.Database

            bk.Database = DBName
            deviceitem = New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(ServerPath, Microsoft.SqlServer.Management.Smo.DeviceType.File)
            bk.Devices.Add(deviceitem)
            ' The file device is removed in Finally, whether or not SqlBackup throws, so it does
            ' not stay in the Devices collection for the next manual backup.
            Try
                bk.Incremental = False
                bk.SqlBackup(srv)
            Finally
                bk.Devices.Remove(deviceitem)
            End Try


            ' The registry is written before verification, so Full_backuplocation points at this
            ' new folder even if the verify step fails later.
            Using kkey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                kkey.SetValue("Full_backuplocation", path)
                'Set the value
                kkey.SetValue("backupflag", "manual")
            End Using
            Me.Invoke(showpicture, "backup", False, False)

            WriteLogServer("Manual Full Backup Complete successfully before verify")
            Me.Invoke(New MethodInvoker(AddressOf ShowVerifyWait))
            ' SqlVerify reads the new file back. A False result reports SMO's message instead of
            ' the success message BR46.
            Try
                rst = New Microsoft.SqlServer.Management.Smo.Restore
                deviceitem = New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(ServerPath, Microsoft.SqlServer.Management.Smo.DeviceType.File)
                rst.Devices.Add(deviceitem)
                bln = rst.SqlVerify(srv, strMessage)
                rst.Devices.Remove(deviceitem)
                If Not bln Then
                    WriteLogServer("Manual full backup could not verify at path " & ServerPath)
                    WriteLogServer("Manual Full Backup could not verify with error message " & strMessage)
                    Me.Invoke(New MethodInvoker(AddressOf CloseVerifyWait))
                    XtraMessageBox.Show(strMessage, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Me.Invoke(New MethodInvoker(AddressOf CloseVerifyWait))
                XtraMessageBox.Show(Message("BR46"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                WriteLogServer("Manual full backup completed successfully and it is verified")
            Catch ex As Exception
                WriteLogServer("Error while verifying manual full backup. Error is " & ex.ToString)
                If Not connWait Is Nothing Then
                    Me.Invoke(New MethodInvoker(AddressOf CloseVerifyWait))
                End If
                XtraMessageBox.Show(ex.Message.ToString, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch Ex As Exception
            If Not connWait Is Nothing Then
                Me.Invoke(New MethodInvoker(AddressOf CloseVerifyWait))
            End If


            ' A path-too-long error, detected by matching the resource text in the message, gets
            ' BR39. Any other failure gets BR41.
            If Ex.Message.Contains(My.Resources.Err_PathLong) Then
                XtraMessageBox.Show(Message("BR39"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show(Message("BR41"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            WriteLogServer(Ex.ToString())
            If Show_Error Then
                MessageBox.Show(Ex.ToString)
            End If

            ' Re-enables the form and closes the image after a failure.
            Me.Invoke(showpicture, "backup", False, False)
        End Try
    End Sub

    Private Delegate Function GetTextDelegate() As String

    ''' <summary>
    ''' Called through Invoke from manual_fullbackup so that the text is read on the UI thread.
    ''' </summary>
    Private Function GetBackupLocText() As String
        Return txtBackupLoc.Text
    End Function

    Private Sub ShowVerifyWait()
        ' Owned by the form, with a fixed 425 by 50 size and the verify caption from resources.
        connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.Backup_Verify, New Size(425, 50), Me)
        connWait.Show()
    End Sub

    Private Sub CloseVerifyWait()
        ' Only disposes the dialog and does not reset the field, so the Nothing checks in
        ' manual_fullbackup still see the old instance.
        If Not connWait Is Nothing Then
            connWait.Dispose()
        End If
    End Sub

#End Region
#End Region


End Class
