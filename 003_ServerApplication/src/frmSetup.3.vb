' Drives the setup wizard form for the server application. On load it checks that Windows
' Installer is new enough, fills page captions from resources and prefills the current Windows
' user. SelectedPageChanging is the hub. It validates the page being left, cancelling the move on
' failure, then redirects the target page and fills the summary labels. The two radio groups
' rgdatabaseMelranexInstance and rgdatabaseExistInstance act as one exclusive choice: index 0
' means chosen, -1 means cleared. The handler shares form-level state (blnInstallDBbyUs,
' blnDocsExists, blnUserInfo, instName, databasepath) with the validators.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net
Imports System.Security.Principal
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports DVCommon
Partial Public Class frmSetup
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' When the installer version check fails, the explanatory dialog is shown modally and
            ' disposed before the form is closed.
            If CheckWindowsInstaller() = False Then
                Dim frm As frmInstallerMsg = New frmInstallerMsg
                frm.ShowDialog()
                frm.Dispose()
                Me.Close()
            End If
            wpdatabase.Text = My.Resources.frmSetup_wpdatabase_Text
            wpdatabase.DescriptionText = My.Resources.frmSetup_wpdatabase_DescriptionText
            wpBackup.Text = My.Resources.frmSetup_wpbackup_Text
            wpBackup.DescriptionText = My.Resources.frmSetup_wpbackup_DescriptionText
            ' The documents-location option group starts on its first entry.
            rgDocsLocation.SelectedIndex = 0
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
            txtUserName.Text = identity.Name.ToString

            deleteRegistry()
            lblSANote.Text = My.Resources.frmSetup_lblSANote_Text
            lblExistInstance.Text = My.Resources.frmSetup_lblExistInstance_Text
            wpSummary.Text = My.Resources.frmSetup_wpSummary_Text

            'Set taskbar & Form icon
            LoadApplicationIcon(Me)

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses late-bound COM through the "WindowsInstaller.Installer" ProgID and reads its Version
    ''' string. It accepts major 5 or higher, or major 4 with minor 5 or higher. "4.5.6001" gives 4
    ''' and 5, so True; "4.0.1" and "3.1.4000" give False; "5.0" passes through the first clause.
    ''' </summary>
    Public Function CheckWindowsInstaller() As Boolean
        Dim flag As Boolean
        Try
            Dim Installer As Object = CreateObject("WindowsInstaller.Installer")
            Dim strWindowInstallerVersion As String = CType(Installer.version, String)
            Dim strToSplit As String = strWindowInstallerVersion
            Dim splitstr() As String = strToSplit.Split(".")

            ' OrElse and AndAlso short-circuit, so splitstr(1) is read only when the major part is
            ' exactly 4. Val turns a non-numeric part into 0.
            If (Val(splitstr(0)) >= 5 OrElse (Val(splitstr(0)) >= 4 AndAlso Val(splitstr(1)) >= 5)) Then
                flag = True
            Else
                flag = False
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
        ' flag starts as False, so a failed COM creation or any other exception caught above
        ' reports the installer as too old.
        Return flag

    End Function

    ''' <summary>
    ''' Returning Nothing from a Boolean function yields False, so the error path also reports the
    ''' folder as missing.
    ''' </summary>
    Public Function chkPathExist(ByVal strSelectedPath As String) As Boolean
        Try
            If Directory.Exists(strSelectedPath) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return Nothing
        End Try
    End Function

    Private Sub ledatabase_EditValueChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ledatabase.EditValueChanged
        Try
            ' Re-runs chkEmpty_DB each time a different database is picked in the lookup.
            chkEmpty_DB()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Backward moves are only rerouted when leaving the summary; other backward moves keep their
    ''' target. A forward move first validates the page being left; any failure sets e.Cancel and
    ''' stops. It then rewrites e.Page or fills the summary depending on the target page.
    ''' </summary>
    Private Sub setupWC_SelectedPageChanging(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles setupWC.SelectedPageChanging
        Try
            If e.Direction = DevExpress.XtraWizard.Direction.Backward Then
                If e.PrevPage.Name = "wpSummary" Then
                    ' Or does not short-circuit, so chkSchduleExist is evaluated on every back
                    ' step from the summary, even when blnInstallDBbyUs is False.
                    If (chkSchduleExist() Or Not blnInstallDBbyUs) Then
                        e.Page = setupWC.Pages(0)
                    Else
                        e.Page = setupWC.Pages(1)
                    End If
                End If
                Exit Sub
            End If

            If e.PrevPage.Name = "wpdocs" Then
                ' The documents page is validated here only when this setup installs the database
                ' itself.
                If blnInstallDBbyUs Then
                    If Not wpdocs_PageValidating() Then
                        e.Cancel = True
                        Exit Sub
                    End If

                End If

            ElseIf e.PrevPage.Name = "wpdatabase" Then


                If Not wpdatabase_PageValidating() Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' For the own instance the SA password must pass the length check before the
                ' wizard moves on.
                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    If Not chkAlphaNumericValidation(txtSApwd.Text.Trim) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
                ' The documents location belongs to the own instance (its box is on pnlSA); an
                ' existing instance keeps the documents beside its database.
                If rgdatabaseMelranexInstance.SelectedIndex = 0 AndAlso Not wpdocs_PageValidating() Then
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf e.PrevPage.Name = "wpBackup" Then

                If Not wpbackup_Pagevalication() Then
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf e.PrevPage.Name = "wpSearch" Then

            End If
            ' Moving onto the documents page never shows it. The wizard jumps to the page at index
            ' 3 and fills the summary from the database choice. For the own instance, "D:\Data\"
            ' becomes "D:\Data\DVSB Data" and "D:\Data" gets the separator added. For an existing
            ' instance, the getDBPath result is shown as returned.
            If e.Page.Name = "wpdocs" Then

                e.Page = setupWC.Pages(3)
                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    lblDatabaseServer_summary.Text = "<b>" & "Local\Melranex" & "</b>"
                    lblDBUserpwd_summary.Text = "<b>" & getPasswordString(txtSApwd.Text.Trim) & "</b>"
                    lblDatabase_summary.Text = "<b>" & "DVSB" & "</b>"
                ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then
                    lblDatabaseServer_summary.Text = "<b>" & txtInstanceName.Text & "</b>"
                    lblDBUserpwd_summary.Text = getPasswordString(txtpwd.Text.Trim)
                    lblDatabase_summary.Text = "<b>" & ledatabase.EditValue.ToString.Trim & "</b>"
                End If
                ' Changes for hide unhide
                lnkHideUnhidePwd.Location = New Point(lblDBUserpwd_summary.Location.X + lblDBUserpwd_summary.Width + 5, lblDBUserpwd_summary.Location.Y - 1)
                ' The link's position is taken from the password label after its text is set. It
                ' sits 5 pixels to the right of the label and 1 pixel higher, following the
                ' label's current width.
                lnkHideUnhidePwd.Text = My.Resources.frmSetup_lnkHideUnhidePwd_Text

                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    lblDocsLoc_summary.Text = IIf(txtDocsLoc.Text.Trim.ToString.EndsWith("\"), txtDocsLoc.Text.Trim & "DVSB Data", txtDocsLoc.Text.Trim & "\DVSB Data")
                    lblDocsLoc_summary.Text = "<b>" & lblDocsLoc_summary.Text & "</b>"
                Else
                    lblDocsLoc_summary.Text = getDBPath(txtInstanceName.Text.Trim, txtpwd.Text.Trim, ledatabase.EditValue.ToString.Trim, "DB", txtDBUser.Text.Trim, False)
                End If

                Exit Sub
            End If


            'wpdatabase
            If e.Page.Name = "wpdatabase" Then


                ' Makes the two radio groups exclusive by clearing the other one. The
                ' existing-instance group is moved below pnlSA (5 pixels gap) when the SA panel is
                ' shown, or directly under the own-instance group otherwise. If neither group has
                ' index 0, the layout is left unchanged.
                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    rgdatabaseExistInstance.SelectedIndex = -1
                    rgdatabaseExistInstance.Location = New Point(rgdatabaseMelranexInstance.Location.X, pnlSA.Location.Y + pnlSA.Height + 5)
                    pnlSA.Visible = True
                    pnlExistanceInstance.Visible = False
                ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then
                    rgdatabaseMelranexInstance.SelectedIndex = -1
                    rgdatabaseExistInstance.Location = New Point(rgdatabaseMelranexInstance.Location.X, rgdatabaseMelranexInstance.Location.Y + rgdatabaseMelranexInstance.Height)
                    pnlSA.Visible = False
                    pnlExistanceInstance.Visible = True
                End If

                'wpSearch
            ElseIf e.Page.Name = "wpSearch" Then

                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then

                ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then

                End If

            ElseIf e.Page.Name = "wpSummary" Then
                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    lblDatabaseServer_summary.Text = "<b>" & "Local\Melranex" & "</b>"
                    lblDBUserpwd_summary.Text = "<b>" & getPasswordString(txtSApwd.Text.Trim) & "</b>"
                    lblDatabase_summary.Text = "<b>" & "DVSB" & "</b>"
                    ' This overwrites the "Local\Melranex" text set just above, so the summary
                    ' shows the machine's DNS host name as the server.
                    lblDatabaseServer_summary.Text = "<b>" & Dns.GetHostName.ToString.Trim & "</b>"
                    lbldbInstaceName.Text = "<b>" & "Melranex" & "</b>"
                ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then

                    lblDatabaseServer_summary.Text = "<b>" & txtInstanceName.Text & "</b>"
                    lblDBUserpwd_summary.Text = getPasswordString(txtpwd.Text.Trim)
                    lblDatabase_summary.Text = "<b>" & ledatabase.EditValue.ToString.Trim & "</b>"

                    ' A named instance such as "SRV01\SQLEXPRESS" splits into server "SRV01" and
                    ' instance "SQLEXPRESS". Only the first two parts are used. Without a
                    ' backslash, both labels show the whole name.
                    If txtInstanceName.Text.Trim.Contains("\") Then
                        instName = txtInstanceName.Text.ToString.Split("\")

                        lblDatabaseServer_summary.Text = "<b>" & instName(0).ToString & "</b>"
                        lbldbInstaceName.Text = "<b>" & instName(1).ToString & "</b>"

                    Else

                        lblDatabaseServer_summary.Text = "<b>" & txtInstanceName.Text.ToString & "</b>"
                        lbldbInstaceName.Text = "<b>" & txtInstanceName.Text.ToString & "</b>"

                    End If

                End If

                'Changes for hide unhide
                lnkHideUnhidePwd.Location = New Point(lblDBUserpwd_summary.Location.X + lblDBUserpwd_summary.Width + 5, lblDBUserpwd_summary.Location.Y - 1)
                lnkHideUnhidePwd.Text = My.Resources.frmSetup_lnkHideUnhidePwd_Text

                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    lblDocsLoc_summary.Text = IIf(txtDocsLoc.Text.Trim.ToString.EndsWith("\"), txtDocsLoc.Text.Trim & "DVSB Data", txtDocsLoc.Text.Trim & "\DVSB Data")
                    lblDocsLoc_summary.Text = "<b>" & lblDocsLoc_summary.Text & "</b>"
                Else
                    ' Each LastIndexOfAny cut drops the last path segment, so two cuts turn
                    ' "E:\X\DB\DVSB.mdf" into "E:\X". A value with no separator makes
                    ' LastIndexOfAny return -1 and Substring throw, which the outer Catch logs.
                    databasepath = getDBPath(txtInstanceName.Text.Trim, txtpwd.Text.Trim, ledatabase.EditValue.ToString.Trim, "DB", txtDBUser.Text.Trim, False)
                    databasepath = databasepath.ToString.Substring(0, databasepath.ToString.LastIndexOfAny({"\"c, "/"c}))
                    databasepath = databasepath.ToString.Substring(0, databasepath.ToString.LastIndexOfAny({"\"c, "/"c}))
                    lblDocsLoc_summary.Text = "<b>" & databasepath & "</b>"
                    ' The tooltip repeats the path without the bold tags.
                    lblDocsLoc_summary.ToolTip = databasepath
                End If


                'wpBackup
            ElseIf e.Page.Name = "wpBackup" Then
                'code to check the service account in case of win2003 domain machine
                If chkWin2003Domain() Then
                    ' On a machine where chkWin2003Domain is True, the user-information dialog is
                    ' asked only once. OK sets blnUserInfo so it is not asked again, Ignore
                    ' cancels the move, and any other result ends the whole application through
                    ' End.
                    If Not blnUserInfo Then
                        Dim usf As New frmUserInformation("WIN2003")
                        Dim result As DialogResult = usf.ShowDialog()
                        If result = DialogResult.OK Then
                            blnUserInfo = True
                        ElseIf result = DialogResult.Ignore Then
                            e.Cancel = True
                            Exit Sub
                        Else
                            End
                        End If
                    End If
                End If

                ' When a schedule already exists or the database is not installed by this setup,
                ' the backup page is skipped by redirecting to the page at index 2. The summary is
                ' filled the same way as in the summary branch.
                If (chkSchduleExist() Or Not blnInstallDBbyUs) Then

                    e.Page = setupWC.Pages(2)

                    If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                        lblDatabaseServer_summary.Text = "<b>" & "Local\Melranex" & "</b>"
                        lblDBUserpwd_summary.Text = "<b>" & getPasswordString(txtSApwd.Text.Trim) & "</b>"
                        lblDatabase_summary.Text = "<b>" & "DVSB" & "</b>"
                        lblDatabaseServer_summary.Text = "<b>" & Dns.GetHostName.ToString.Trim & "</b>"
                        lbldbInstaceName.Text = "<b>" & "Melranex" & "</b>"


                    ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then

                        lblDatabaseServer_summary.Text = "<b>" & txtInstanceName.Text & "</b>"
                        lblDBUserpwd_summary.Text = getPasswordString(txtpwd.Text.Trim)
                        lblDatabase_summary.Text = "<b>" & ledatabase.EditValue.ToString.Trim & "</b>"

                        If txtInstanceName.Text.Trim.Contains("\") Then
                            instName = txtInstanceName.Text.ToString.Split("\")

                            lblDatabaseServer_summary.Text = "<b>" & instName(0).ToString & "</b>"
                            lbldbInstaceName.Text = "<b>" & instName(1).ToString & "</b>"

                        Else

                            lblDatabaseServer_summary.Text = "<b>" & txtInstanceName.Text.ToString & "</b>"
                            lbldbInstaceName.Text = "<b>" & txtInstanceName.Text.ToString & "</b>"

                        End If

                    End If

                    ' Changes for hide unhide
                    lnkHideUnhidePwd.Location = New Point(lblDBUserpwd_summary.Location.X + lblDBUserpwd_summary.Width + 5, lblDBUserpwd_summary.Location.Y - 1)
                    lnkHideUnhidePwd.Text = My.Resources.frmSetup_lnkHideUnhidePwd_Text

                    If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                        lblDocsLoc_summary.Text = IIf(txtDocsLoc.Text.Trim.ToString.EndsWith("\"), txtDocsLoc.Text.Trim & "DVSB Data", txtDocsLoc.Text.Trim & "\DVSB Data")
                        lblDocsLoc_summary.Text = "<b>" & lblDocsLoc_summary.Text & "</b>"
                    Else

                        databasepath = getDBPath(txtInstanceName.Text.Trim, txtpwd.Text.Trim, ledatabase.EditValue.ToString.Trim, "DB", txtDBUser.Text.Trim, False)
                        databasepath = databasepath.ToString.Substring(0, databasepath.ToString.LastIndexOfAny({"\"c, "/"c}))
                        databasepath = databasepath.ToString.Substring(0, databasepath.ToString.LastIndexOfAny({"\"c, "/"c}))
                        lblDocsLoc_summary.Text = "<b>" & databasepath & "</b>"
                        lblDocsLoc_summary.ToolTip = databasepath
                    End If

                End If
            End If

        Catch ex As Exception
            ' An exception does not cancel the page change. Whatever was already assigned to
            ' e.Page or e.Cancel before the failure stays in effect.
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ' Changes for hide unhide
    Private Function HideUnhidePwd(ByVal pwd As String) As String
        ' Builds one asterisk per character, so "abc" gives "***". shpwd starts as Nothing and
        ' concatenating Nothing with "*" yields "*". An empty password returns Nothing, and a null
        ' one throws on Length and returns "".
        Try
            Dim shpwd As String
            For i As Integer = 0 To pwd.Length - 1
                shpwd = shpwd + "*"
            Next
            Return shpwd
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Only the length is tested: "abc12" (5 characters) shows message SE22 and fails, while
    ''' "abc123" passes. If an exception is caught, the function falls off its end and returns
    ''' False.
    ''' </summary>
    Private Function chkAlphaNumericValidation(ByVal strSaPwd As String) As Boolean
        Try
            If strSaPwd.Length < 6 Then
                XtraMessageBox.Show(Message("SE22"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Rejects an empty location and a UNC path starting with "\\". While this setup installs the
    ''' database and no earlier call found data, it probes "&lt;location&gt;\DVSB Data". Once
    ''' blnDocsExists is True, later calls skip the probe and only run the two text checks.
    ''' </summary>
    Private Function wpdocs_PageValidating() As Boolean

        Try


            If txtDocsLoc.Text.Trim = "" Then
                XtraMessageBox.Show(Message("SE5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return False
            End If
            If txtDocsLoc.Text.Trim.ToString.StartsWith("\\") Then
                XtraMessageBox.Show(Message("SE1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return False
            End If

            If blnInstallDBbyUs AndAlso blnDocsExists = False Then

                Dim Checkdirinfo As New DirectoryInfo(txtDocsLoc.Text & "\DVSB Data")
                If Checkdirinfo.Exists Then
                    blnDocsExists = True
                    ' The shared FileInfo/DirectoryInfo fields point at the data file, log file
                    ' and the FSname folder under the existing data folder.
                    fileinfo_mdf = New FileInfo(txtDocsLoc.Text + "\DVSB Data\" & databaseFolderName & "\DVSB.mdf")
                    fileinfo_ldf = New FileInfo(txtDocsLoc.Text + "\DVSB Data\" & databaseFolderName & "\DVSB_log.ldf")
                    dirinfo_fs = New DirectoryInfo(txtDocsLoc.Text + "\DVSB Data\" & FSname)

                    ' When all three already exist, message SE15 is shown as information only.
                    ' Validation still returns True, so the wizard proceeds with the existing
                    ' data.
                    If (fileinfo_mdf.Exists And fileinfo_ldf.Exists And dirinfo_fs.Exists) Then
                        XtraMessageBox.Show(Message("SE15"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    End If
                Else
                    ' A missing data folder keeps the flag False, so the probe runs again on the
                    ' next validation.
                    blnDocsExists = False
                End If
                Checkdirinfo = Nothing

            End If
            Return True


        Catch ex As Exception

            ' Any exception here is logged and shown, then fails validation, so the page change is
            ' cancelled.
            WriteLogServer(ex.ToString)
            XtraMessageBox.Show(ex.Message, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End Try

    End Function


End Class
