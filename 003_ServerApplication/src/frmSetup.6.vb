Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports System.Management
Imports System.Environment
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraEditors
Imports TaskScheduler
Imports DVCommon
Partial Public Class frmSetup
    Inherits DevExpress.XtraEditors.XtraForm

    ' LogonUser is declared in frmSetup.vb; this second declaration is left out.
    ' Private Declare Auto Function LogonUser Lib "advapi32.dll" Alias "LogonUser" (ByVal lpszUsername As String, _
    '      ByVal lpszDomain As String, ByVal lpszPassword As String, _
    '      ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
    '      ByRef phToken As IntPtr) As Boolean

    Private Sub btnDocBrowse_Click(sender As Object, e As System.EventArgs) Handles btnDocBrowse.Click
        ' Handles picking the documents folder. A chosen path is checked only when
        ' blnInstallDBbyUs is True; otherwise the dialog result is ignored and txtDocsLoc is left
        ' as it was.
        Try
            'Alow user to designate themselves the location of the Documents directory
            If FolderBrowser.ShowDialog() = DialogResult.OK Then

                Dim strPath As String = FolderBrowser.SelectedPath
                ' Paths longer than 52 characters switch the text box to right-to-left layout, and
                ' shorter ones switch it back. This happens before any validation, so a path that
                ' is rejected later still changes the layout.
                If strPath.ToString.Length > 52 Then
                    txtDocsLoc.RightToLeft = Windows.Forms.RightToLeft.Yes
                Else
                    txtDocsLoc.RightToLeft = Windows.Forms.RightToLeft.No
                End If
                If blnInstallDBbyUs = True Then
                    ' UNC paths are rejected here with message SE1, so the documents location must
                    ' start with a drive prefix.
                    If strPath.StartsWith("\\") Then
                        XtraMessageBox.Show(Message("SE1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtDocsLoc.Text = ""
                    Else
                        Dim strPath1 As String
                        ' The first two characters, for example "C:", are passed to GetDriveType.
                        ' Codes "3" and "2" are accepted, "4" is rejected with SE1 like a UNC
                        ' path, and any other code is rejected with SE2.
                        strPath1 = GetDriveType(strPath.Substring(0, 2))
                        If strPath1 = "3" OrElse strPath1 = "2" Then
                            ' If the user picked a folder inside "DVSB Data", the path is cut back
                            ' to that folder's parent. The minus one also drops the separator. For
                            ' "D:\Apps\DVSB Data\x", IndexOf gives 8 and Substring(0, 7) gives
                            ' "D:\Apps". For "D:\DVSB Data", it gives "D:", and the next step
                            ' turns that into "D:\".
                            If InStr(strPath, "DVSB Data") > 0 Then
                                strPath = strPath.Substring(0, strPath.IndexOf("DVSB Data") - 1)
                                If strPath.EndsWith(":") Then
                                    strPath = strPath & "\"
                                End If
                            End If
                            txtDocsLoc.Text = strPath.Trim()

                            'We  will check here that is DB and FS exists at that given location
                            Dim dirinfo_temp As System.IO.DirectoryInfo
                            ' The existence checks use the trimmed text box value, not strPath, so
                            ' both always describe the same location.
                            dirinfo_temp = New DirectoryInfo(txtDocsLoc.Text & "\DVSB Data")
                            If dirinfo_temp.Exists Then 'IF WE ARE HERE THAN FOLDER OF MDF only WILL BE THERE NOT THE MDF INSIDE
                                ' blnDocsExists and the three file-system objects below are
                                ' class-level state. They stay set after this handler returns for
                                ' the rest of the form to use. The database and FS paths are built
                                ' from databaseFolderName and FSname under "DVSB Data".
                                blnDocsExists = True
                                fileinfo_mdf = New System.IO.FileInfo(txtDocsLoc.Text & "\DVSB Data\" & databaseFolderName & "\DVSB.mdf")
                                fileinfo_ldf = New System.IO.FileInfo(txtDocsLoc.Text & "\DVSB Data\" & databaseFolderName & "\DVSB_log.ldf")
                                dirinfo_fs = New System.IO.DirectoryInfo(txtDocsLoc.Text & "\DVSB Data\" & FSname)
                                ' The SE15 notice is shown only when the MDF, the LDF and the FS
                                ' folder are all present. Finding only the "DVSB Data" folder
                                ' still sets blnDocsExists to True.
                                If fileinfo_mdf.Exists = True And fileinfo_ldf.Exists = True And dirinfo_fs.Exists = True Then
                                    XtraMessageBox.Show(Message("SE15"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                blnDocsExists = False
                            End If
                            dirinfo_temp = Nothing
                        ElseIf strPath1 = "4" Then
                            XtraMessageBox.Show(Message("SE1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtDocsLoc.Text = ""

                        Else
                            XtraMessageBox.Show(Message("SE2"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtDocsLoc.Text = ""
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are always written to the server log, and are shown to the user only when
            ' show_error is set.
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        Finally
            FolderBrowser.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The skip-backup option is offered only for choice 0, the local drive. Choosing the other
    ''' option unchecks it before hiding it. This means wpbackup_Pagevalication always demands
    ''' credentials for a network backup.
    ''' </summary>
    Private Sub rgDocsLocation_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles rgDocsLocation.SelectedIndexChanged
        Try
            If rgDocsLocation.SelectedIndex = 0 Then

                chkSkipBackup.Visible = True
            Else
                chkSkipBackup.Checked = False
                chkSkipBackup.Visible = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Handles picking the backup folder. The selected path is put in txtBacupLocation before it is
    ''' checked, and each rejection branch clears the box again.
    ''' </summary>
    Private Sub btnDocsBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnDocsBrowse.Click
        Try
            If FolderBrowser.ShowDialog() = DialogResult.OK Then
                txtBacupLocation.Text = FolderBrowser.SelectedPath
                Dim strPath As String
                ' In local mode (index 0), a UNC path or a GetDriveType code other than "3" or "2"
                ' is refused. Code "4" gets the same bkmsg1 text as a UNC path, and the remaining
                ' codes get bkmsg3.
                If rgDocsLocation.SelectedIndex = 0 Then
                    If txtBacupLocation.Text.ToString.Trim.StartsWith("\\") Then
                        XtraMessageBox.Show(String.Format(Message("frmSetup_bkmsg1"), vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBacupLocation.Text = ""
                        Exit Sub
                    Else
                        strPath = GetDriveType(txtBacupLocation.Text.ToString.Trim.Substring(0, 2))
                    End If
                    ' This branch is intentionally empty: accepted drive codes need no further
                    ' action.
                    If strPath = "3" Or strPath = "2" Then
                    Else

                        If strPath = "4" Then

                            XtraMessageBox.Show(String.Format(Message("frmSetup_bkmsg1"), vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtBacupLocation.Text = ""
                        Else
                            XtraMessageBox.Show(Message("frmSetup_bkmsg3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtBacupLocation.Text = ""
                        End If
                        Exit Sub
                    End If
                Else
                    ' In network mode, a UNC path is kept exactly as typed. Only drive-letter
                    ' paths are examined further.
                    If txtBacupLocation.Text.ToString.Trim.StartsWith("\\") Then
                    Else
                        strPath = GetDriveType(txtBacupLocation.Text.ToString.Trim.Substring(0, 2))
                        If strPath = "4" Then
                            Dim strCDnumber As String
                            ' For code "4", the drive prefix is translated with UNCPath and
                            ' replaces the first two characters. For example, if UNCPath("Z:")
                            ' returns "\\host\share", then "Z:\Backups" becomes
                            ' "\\host\share\Backups". An empty result shows SE24 and leaves the
                            ' text unchanged.
                            strCDnumber = UNCPath(Mid(txtBacupLocation.Text.Trim, 1, 2))
                            If strCDnumber = "" Then
                                XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                Exit Sub
                            Else

                                txtBacupLocation.Text = strCDnumber & txtBacupLocation.Text.Substring(2)
                            End If
                        ElseIf strPath = "3" Or strPath = "2" Then
                            XtraMessageBox.Show(String.Format(Message("frmSetup_bkmsg2"), vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtBacupLocation.Text = ""
                            Exit Sub
                        Else
                            XtraMessageBox.Show(Message("frmSetup_bkmsg3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtBacupLocation.Text = ""
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Validates the backup page and writes the backup settings to HKLM under
    ''' Software\Melranex\DVSB\Server. It returns True only after schBackupLocation has been stored.
    ''' </summary>
    Public Function wpbackup_Pagevalication() As Boolean
        Try
            If txtBacupLocation.Text.ToString.Trim = "" Then
                XtraMessageBox.Show(Message("SE21"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If


            ' Credentials are written to the registry before the location is validated. A later
            ' False return therefore still leaves bkUserName and bkPwd stored.
            If Not chkSkipBackup.Checked Then
                If txtUserName.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("SE38"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                ElseIf txtUserPwd.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("BR52"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                Dim userName As String
                Dim domainName As String = Environment.UserDomainName
                If txtUserName.Text.Trim.Contains("@") Then
                    userName = txtUserName.Text.Trim
                    domainName = Nothing
                ElseIf txtUserName.Text.Trim.Contains("\") Then
                    userName = txtUserName.Text.Trim.Substring(txtUserName.Text.Trim.IndexOf("\") + 1)
                    domainName = txtUserName.Text.Trim.Substring(0, txtUserName.Text.Trim.IndexOf("\"))
                Else
                    userName = txtUserName.Text.Trim
                End If
                Dim phToken As New IntPtr(0)
                ' The password is passed untrimmed, even though the emptiness check above trimmed
                ' it. Only the success flag is kept; the logon token is closed straight away.
                Dim logonSuccessfulNet As Boolean = LogonUser(userName, domainName, txtUserPwd.Text, 2, 0, phToken)
                If phToken <> IntPtr.Zero Then CloseHandle(phToken)
                If (Not logonSuccessfulNet) Then
                    XtraMessageBox.Show(Message("UL1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                ' backup_network is only ever set to "True" here and is never reset to another
                ' value. A later switch back to local mode leaves it as it was.
                If rgDocsLocation.SelectedIndex = 1 Then 'on network
                    Dim regKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
                    regKey.SetValue("backup_network", "True")
                End If
                Dim regKey1 As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
                regKey1.SetValue("bkUserName", txtUserName.Text.Trim)
                ' The password is stored as the result of Encrypt, not as the typed text.
                regKey1.SetValue("bkPwd", Encrypt(txtUserPwd.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Else
                ' Skipping backup clears both stored credential values instead of deleting them.
                Dim regKey1 As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
                regKey1.SetValue("bkUserName", "")

                regKey1.SetValue("bkPwd", "")
            End If
            ' The location checks repeat those in btnDocsBrowse_Click, because the text box can
            ' also be edited by hand. A text shorter than two characters makes Substring throw,
            ' and the Catch block then returns False.
            If rgDocsLocation.SelectedIndex = 0 Then 'ON LOCAL DRIVE
                If txtBacupLocation.Text.ToString.Trim.StartsWith("\\") Then
                    XtraMessageBox.Show(String.Format(Message("frmSetup_bkmsg1"), vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtBacupLocation.Text = ""
                    Return False
                Else
                    Dim strPath As String
                    strPath = GetDriveType(txtBacupLocation.Text.ToString.Trim.Substring(0, 2))
                    If strPath = "3" Or strPath = "2" Then
                        ' If the documents and backup locations share a drive prefix, the user
                        ' must confirm with Yes to continue. Answering No returns False without
                        ' changing anything.
                        If txtDocsLoc.Text.Trim.Substring(0, 2) = txtBacupLocation.Text.Trim.Substring(0, 2) Then
                            If XtraMessageBox.Show(String.Format(Message("SE39"), vbCrLf), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                Return False
                            End If
                        End If

                        ' The backup folder must already exist; nothing here creates it.
                        If System.IO.Directory.Exists(txtBacupLocation.Text.Trim) = False Then
                            XtraMessageBox.Show(Message("SE23"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtBacupLocation.Text = ""
                            Return False
                        Else
                            ' OpenSubKey with writable True relies on the key existing.
                            ' CreateSubKey in one of the credential branches above has already
                            ' created it during this same call.
                            Dim regKey1 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                            regKey1.SetValue("schBackupLocation", txtBacupLocation.Text.Trim)
                            Return True
                        End If
                    ElseIf strPath = "4" Then
                        XtraMessageBox.Show(String.Format(Message("frmSetup_bkmsg1"), vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBacupLocation.Text = ""
                        Return False
                    Else
                        XtraMessageBox.Show(Message("frmSetup_bkmsg3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBacupLocation.Text = ""
                        Return False
                    End If
                End If
            Else  'ON NETWORK
                ' On the network path, a UNC location only needs to exist before it is saved as
                ' schBackupLocation.
                If txtBacupLocation.Text.ToString.Trim.StartsWith("\\") Then
                    If System.IO.Directory.Exists(txtBacupLocation.Text.Trim) = False Then
                        XtraMessageBox.Show(Message("SE23"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBacupLocation.Text = ""
                        Return False
                    Else
                        Dim regKey1 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                        regKey1.SetValue("schBackupLocation", txtBacupLocation.Text.Trim)
                        Return True
                    End If
                Else


                    Dim strPath As String
                    strPath = GetDriveType(txtBacupLocation.Text.ToString.Trim.Substring(0, 2))
                    If strPath = "4" Then

                        Dim strCDnumber As String
                        ' The drive-letter form is rewritten to its UNC form in the text box
                        ' before the existence check. What gets saved is therefore the translated
                        ' path.
                        strCDnumber = UNCPath(Mid(txtBacupLocation.Text.Trim, 1, 2))
                        If strCDnumber = "" Then
                            XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        Else

                            txtBacupLocation.Text = strCDnumber & txtBacupLocation.Text.Substring(2)

                            If System.IO.Directory.Exists(txtBacupLocation.Text.Trim) = False Then
                                XtraMessageBox.Show(Message("SE23"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                txtBacupLocation.Text = ""
                                Return False
                            Else
                                Dim regKey1 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                                regKey1.SetValue("schBackupLocation", txtBacupLocation.Text.Trim)
                                Return True
                            End If

                        End If
                    End If
                    ' This point is reached only for codes other than "4", because that branch
                    ' always returns. Codes "3" and "2" are refused here with bkmsg2, and any
                    ' other code with bkmsg3.
                    If strPath = "3" Or strPath = "2" Then
                        XtraMessageBox.Show(String.Format(Message("frmSetup_bkmsg2"), vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBacupLocation.Text = ""
                        Return False
                    Else
                        XtraMessageBox.Show(Message("frmSetup_bkmsg3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBacupLocation.Text = ""
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            ' Any exception, including a failed registry write, also shows the UL1 message and
            ' fails validation.
            XtraMessageBox.Show(Message("UL1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True if either the full or the incremental backup task exists. A missing task comes
    ''' back as Nothing from OpenTask. If an exception occurs, the function falls through and
    ''' returns the default False.
    ''' </summary>
    Function chkSchduleExist() As Boolean
        Dim schd As New ScheduledTasks
        Try
            schd = New TaskScheduler.ScheduledTasks()
            Dim mySchedule As TaskScheduler.Task = schd.OpenTask("MelranexSB Full Backup")
            Dim mySchedule1 As TaskScheduler.Task = schd.OpenTask("MelranexSB Incremental Backup")

            If Not mySchedule Is Nothing OrElse Not mySchedule1 Is Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Reads the name of each Win32_OperatingSystem instance, keeping the last one, and returns
    ''' True when it contains "Windows Server 2003". The DomainRole value is read but does not
    ''' affect the result. If no name was read, Contains throws, and the Catch block lets the
    ''' function return the default False.
    ''' </summary>
    Function chkWin2003Domain() As Boolean
        Dim wmiData As ManagementObjectSearcher
        Dim wmiData1 As ManagementObjectSearcher
        Dim strOsName As String
        Dim queryCollection As ManagementObjectCollection
        Dim queryCollection1 As ManagementObjectCollection
        Dim m As ManagementObject
        Dim strDomainRole As String
        Try
            wmiData = New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
            wmiData1 = New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
            queryCollection = wmiData.Get
            For Each m In queryCollection
                strOsName = m("name").ToString
            Next

            queryCollection1 = wmiData1.Get()
            For Each m In queryCollection1

                strDomainRole = m("DomainRole").ToString
            Next
            If (strOsName.Contains("Windows Server 2003")) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' The credential boxes are disabled while backup is skipped, since wpbackup_Pagevalication
    ''' then ignores them and clears the stored values.
    ''' </summary>
    Private Sub chkSkipBackup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSkipBackup.CheckedChanged
        Try
            If chkSkipBackup.Checked = True Then
                txtUserName.Enabled = False
                txtUserPwd.Enabled = False
            Else
                txtUserName.Enabled = True
                txtUserPwd.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
