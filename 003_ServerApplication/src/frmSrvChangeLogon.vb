' Lets an administrator switch one Windows service between the LocalSystem account and a named
' user account. The constructor takes the service name and a status string. Load fills the labels
' and records which account mode was active, so btnOK can tell whether anything changed. When
' something did change, chkValidation first proves a named account with LogonUser. Then
' changeLogon stops the service if it is one of five known names, rewrites its logon through WMI
' Win32_Service.Change, and starts it again. Each handler and helper except the constructor logs
' exceptions with WriteLogServer and shows the full text only when show_error is True.
Imports DVCommon.ModMain
Public Class frmSrvChangeLogon
    ''' <summary>
    ''' strSerName is the service name used for the labels, the WMI path and every name check;
    ''' strStatus is only passed to chkServices when the form loads.
    ''' </summary>
    Dim strSerName, strStatus As String
    ''' <summary>
    ''' Set by changeLogon to the WMI object for the service being changed.
    ''' </summary>
    Dim services As Management.ManagementObject
    ''' <summary>
    ''' Recomputed on each OK click; True means the chosen mode differs from what Load saw, or a
    ''' different name or a new password was typed.
    ''' </summary>
    Dim blnChangeLogon As Boolean = False
    ''' <summary>
    ''' 0 when the service logged on as LocalSystem at load, 1 otherwise, matching the
    ''' rgLocalAccount index so btnOK can compare them directly.
    ''' </summary>
    Dim oldStatus As Integer
    ''' <summary>
    ''' Only set when oldStatus is 1, and holds the name of the Windows user running this form with
    ''' forward slashes turned into backslashes; btnOK reads it only in that same case, so it is
    ''' never read while still Nothing.
    ''' </summary>
    Dim oldLogon As String
    Public Sub New(ByVal serName As String, ByVal status As String)
        strSerName = serName
        strStatus = status
        InitializeComponent()
    End Sub

    Private Sub frmSrvChangeLogon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = DVCommon.ModMain.strDVTitleLongServer
            lblName1.Text = strSerName
            lblDesc1.Text = getSerDescription(strSerName)
            lblDesc1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
            ' chkServices decides from the status string passed to the constructor whether the
            ' label reads running or stopped.
            If chkServices(strStatus) Then
                lblStatus1.Text = My.Resources.ServiceStatus_Running
            Else
                lblStatus1.Text = My.Resources.ServiceStatus_Stopped
            End If
            lblStartType1.Text = getSerStartMode(strSerName)
            ' Any logon other than the exact text LocalSystem counts as a user account. Setting
            ' SelectedIndex can raise rgLocalAccount_SelectedIndexChanged, which fills txtLogonAs
            ' with the current user, the same text stored in oldLogon.
            If getServiceLogon(strSerName) = "LocalSystem" Then
                oldStatus = 0
                rgLocalAccount.SelectedIndex = 0
            Else
                oldStatus = 1
                oldLogon = Security.Principal.WindowsIdentity.GetCurrent().Name().Replace("/", "\")
                rgLocalAccount.SelectedIndex = 1
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Function chkValidation() As Boolean
        Try
            ' A blank or all-space password is refused before any logon attempt, so an account
            ' with an empty password can't be chosen here.
            If txtPwd.Text.Trim = "" Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("ER19"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            'Check account have already
            Dim username As String
            Dim wdas_host As String = System.Environment.UserDomainName
            If txtLogonAs.Text.Trim.Contains("@") Then
                username = txtLogonAs.Text.Trim
                wdas_host = Nothing
            Else
                ' Example: CORP\svcuser gives username svcuser and domain CORP, split at the first
                ' backslash; a plain svcuser keeps the domain of the user running the form.
                If txtLogonAs.Text.Trim.Contains("\") Then
                    username = txtLogonAs.Text.Trim.Substring(txtLogonAs.Text.Trim.IndexOf("\") + 1)
                    wdas_host = txtLogonAs.Text.Trim.Substring(0, txtLogonAs.Text.Trim.IndexOf("\"))
                Else
                    username = txtLogonAs.Text.Trim
                End If
            End If
            'Get host wdas name     
            Dim phToken As IntPtr = IntPtr.Zero
            ' Logon type 2 is interactive and provider 0 is the default. The domain is the one
            ' typed with the name, or the one of the user running this dialog when none was
            ' typed; a name with "@" is passed whole with no domain.
            Dim userAccountRet As Boolean = LogonUser(username, wdas_host, txtPwd.Text, CInt(2), CInt(0), phToken)
            If userAccountRet = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("UL1"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            ' The token only proves that the name and password work, so it is released at once; on
            ' failure the method has already returned.
            CloseHandle(phToken)
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            ' Any exception counts as failed validation, so btnOK leaves the dialog open.
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Auto picks the Unicode or ANSI entry point to match the platform; the Boolean result is
    ''' False when the credentials are rejected.
    ''' </summary>
    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername _
   As [String], ByVal lpszDomain As [String], ByVal lpszPassword As [String], _
   ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
   ByRef phToken As IntPtr) As Boolean
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean
    Private Sub rgLocalAccount_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rgLocalAccount.SelectedIndexChanged
        Try
            ' Index 0 is LocalSystem, which needs no name or password, so the panel is disabled;
            ' index 1 refills the name with the current user each time, overwriting anything
            ' typed.
            If rgLocalAccount.SelectedIndex = 0 Then
                pnlLocalAccount.Enabled = False
            Else
                pnlLocalAccount.Enabled = True
                txtLogonAs.Text = Security.Principal.WindowsIdentity.GetCurrent().Name().Replace("/", "\")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            blnChangeLogon = False
            ' Worked case: the service loaded as a user account (oldStatus 1), the index is still
            ' 1, the name equals oldLogon ignoring case, and the password is blank, so there is no
            ' change and the dialog closes with OK. Switching mode, typing a different name or
            ' typing only a password each sets the flag.
            If rgLocalAccount.SelectedIndex <> oldStatus Then
                blnChangeLogon = True
            Else
                If rgLocalAccount.SelectedIndex = 1 Then
                    If oldLogon.ToUpper(Cl_En) <> txtLogonAs.Text.Trim.ToUpper(Cl_En) Then
                        blnChangeLogon = True
                    Else
                        If txtPwd.Text.Trim <> "" Then
                            blnChangeLogon = True
                        End If
                    End If
                End If
            End If
            If blnChangeLogon Then
                ' Only the user account mode is checked with LogonUser; a failed check exits
                ' before DialogResult is set, which keeps the dialog open for another try.
                If rgLocalAccount.SelectedIndex = 1 Then
                    If chkValidation() = False Then
                        Exit Sub
                    End If
                End If
                changeLogon(strSerName)
            End If
            ' Reached after changeLogon returns, whatever it returned, because changeLogon reports
            ' its own failures to the user.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    Private Function changeLogon(ByVal strSerName As String) As Boolean
        Try
            ' In the stop phase the five known names are stopped before the account is changed and
            ' started again afterwards, so each comes up under the new logon; any other name is
            ' changed without a restart.
            If strSerName = "MelranexOCRSB" Then
                ' When the OCRService value compares as False, nothing is stopped or changed and
                ' False is returned.
                If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("OCRService") = False Then
                    Return False
                End If
                docsOCR.Refresh()
                If docsOCR.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    docsOCR.Stop()
                    ' The form waits until the service reports Stopped, for 30 seconds at most.
                    docsOCR.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                End If
            ElseIf strSerName = "MelranexFileServer" Then
                ' These two services ask the user first; answering No returns False before
                ' anything is stopped or changed.
                If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR1"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    docsFileServer.Refresh()
                    If docsFileServer.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        docsFileServer.Stop()
                        ' With no timeout, WaitForStatus blocks the form until the service reaches
                        ' Stopped.
                        docsFileServer.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                    End If
                Else
                    Return False
                End If
            ElseIf strSerName = "MSSQL$MELRANEX" Then
                If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR1"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    docsSQL.Refresh()
                    If docsSQL.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        docsSQL.Stop()
                        docsSQL.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                    End If
                Else
                    Return False
                End If
            ElseIf strSerName = "MelranexJobs" Then
                docsMISC.Refresh()
                If docsMISC.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    docsMISC.Stop()
                    docsMISC.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                End If
            ElseIf strSerName = "MelranexAlerts" Then
                docsAlert.Refresh()
                If docsAlert.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    docsAlert.Stop()
                    docsAlert.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped)
                End If
            End If
            'Get service needed to start
            Dim selectqueryService As String
            ' Builds a WMI object path that binds directly to the one service instance with this
            ' name, without running a query.
            selectqueryService = String.Format("Win32_Service.Name='{0}'", strSerName)
            services = New Management.ManagementObject(New Management.ManagementPath(selectqueryService))
            'Set Logon Account
            Dim input(11) As Object
            ' input holds positional arguments for Win32_Service.Change. Entries left as Nothing
            ' are passed as null, which leaves that setting unchanged. Index 6 is the start name
            ' and index 7 the start password.
            If rgLocalAccount.SelectedIndex = 0 Then
                Try
                    'Local sys account
                    input(6) = "LocalSystem"
                    input(7) = ""
                    Dim changeRet As Object = services.InvokeMethod("Change", input)
                    ' Change reports success as 0; any other code is turned into an exception so
                    ' the catch below reports it and returns False.
                    If Convert.ToUInt32(changeRet) <> 0 Then
                        Throw New InvalidOperationException("Win32_Service.Change returned " & changeRet.ToString)
                    End If
                    ' DesktopInteract is turned on only after the switch to LocalSystem, since
                    ' Windows allows an interactive service only under that account.
                    If strSerName = "MSSQL$MELRANEX" Then
                        Dim serviceOptions As Management.ManagementBaseObject = services.GetMethodParameters("Change")
                        serviceOptions("DesktopInteract") = True
                        services.InvokeMethod("Change", serviceOptions, Nothing)
                    End If
                Catch ex As Exception
                    WriteLogServer(ex.ToString)
                    If show_error = True Then
                        MessageBox.Show(ex.ToString)
                    End If
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("ER21") & " " & ex.Message, DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    WaitCursor()
                    Return False
                End Try
            End If

            If rgLocalAccount.SelectedIndex = 1 Then
                Try
                    ' The reverse order applies here: interaction is turned off before the move to
                    ' a user account, for the same reason.
                    If strSerName = "MSSQL$MELRANEX" Then
                        Dim serviceOptions As Management.ManagementBaseObject = services.GetMethodParameters("Change")
                        serviceOptions("DesktopInteract") = False
                        services.InvokeMethod("Change", serviceOptions, Nothing)
                    End If
                    input(6) = txtLogonAs.Text.Trim
                    ' The password is passed untrimmed, while the name is trimmed.
                    input(7) = txtPwd.Text
                    Dim changeRet As Object = services.InvokeMethod("Change", input)
                    If Convert.ToUInt32(changeRet) <> 0 Then
                        Throw New InvalidOperationException("Win32_Service.Change returned " & changeRet.ToString)
                    End If
                Catch ex As Exception
                    WriteLogServer(ex.ToString)
                    If show_error = True Then
                        MessageBox.Show(ex.ToString)
                    End If
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("ER20") & " " & ex.Message, DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    WaitCursor()
                    Return False
                End Try
            End If
            Try
                ' In the start phase a service that was already stopped before the change is
                ' started too, because only the Stopped state is checked. Only the OCR wait has a
                ' 30 second limit; the others wait without one.
                If strSerName = "MelranexOCRSB" Then
                    docsOCR.Refresh()
                    If docsOCR.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        docsOCR.Start()
                        docsOCR.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                    End If
                ElseIf strSerName = "MelranexFileServer" Then
                    docsFileServer.Refresh()
                    If docsFileServer.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        docsFileServer.Start()
                        docsFileServer.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
                    End If
                ElseIf strSerName = "MSSQL$MELRANEX" Then
                    docsSQL.Refresh()
                    If docsSQL.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        docsSQL.Start()
                        docsSQL.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
                    End If
                ElseIf strSerName = "MelranexJobs" Then
                    docsMISC.Refresh()
                    If docsMISC.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        docsMISC.Start()
                        docsMISC.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
                    End If
                ElseIf strSerName = "MelranexAlerts" Then
                    docsAlert.Refresh()
                    If docsAlert.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        docsAlert.Start()
                        docsAlert.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
                    End If
                End If
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("ER21") & " " & ex.Message, DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                WaitCursor()
                Return False
            End Try
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            ' The message chosen depends on the exception text containing that phrase;
            ' String.Format puts vbCrLf into the placeholder of the ER24 text.
            If ex.ToString.Contains("due to a logon failure") Then
                DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(Message("ER24"), vbCrLf), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("ER22") & " " & ex.Message, DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            WaitCursor()
            Return False
        End Try
    End Function

End Class
