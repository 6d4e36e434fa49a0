Imports System.ComponentModel
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports DevExpress.XtraEditors.Controls
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports Microsoft.Win32
Imports DVCommon

''' <summary>
''' Asks the user for Windows credentials, checks them with the Win32 LogonUser call, and reports
''' the outcome through DialogResult. The string passed to the constructor picks the prompt text and
''' whether the skip-backup checkbox is shown. OK means the credentials were accepted or backup was
''' skipped, Ignore comes from the second button, and Cancel is set when the form closes any other
''' way. In the "WIN2003" mode, an accepted user name and the encrypted password are also saved
''' under HKEY_LOCAL_MACHINE.
''' </summary>
Public Class frmUserInformation
    ''' <summary>
    ''' Stays True until a button handler sets a result on purpose, so FormClosing can tell a
    ''' deliberate choice from the window simply being closed.
    ''' </summary>
    Dim chkStatus As Boolean = True
    Dim status As String
    Public Sub New(ByVal callFor As String)
        ' This call is required by the designer.
        InitializeComponent()

        status = callFor
    End Sub

    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As [String], _
          ByVal lpszDomain As [String], ByVal lpszPassword As [String], _
          ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
          ByRef phToken As IntPtr) As Boolean

    Private Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Boolean

    Private Sub frmUserInformation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Skipped after OK, skip or Ignore, so the result set by those handlers is kept.
            If chkStatus = True Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
        Catch ex As Exception
            ModMain.WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub frmUserInformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            LoadApplicationIcon(Me)
            ' Any other mode string leaves the label and checkbox as they are set in the designer.
            If status = "WIN2003" Then
                lblMsg.Text = My.Resources.frmUserInfo_Msg1
                chkSkipBackup.Visible = False
            ElseIf status = "BACKUP" Then
                lblMsg.Text = My.Resources.frmUserInfo_Msg2
                chkSkipBackup.Visible = True
            ElseIf status = "BACKUP_NETWORK" Then
                lblMsg.Text = My.Resources.frmUserInfo_Msg2
                chkSkipBackup.Visible = False
            ElseIf status = "EXPORT" Then
                lblMsg.Text = My.Resources.frmUserInfo_Msg3
                chkSkipBackup.Visible = False
            End If
            Dim wi As WindowsIdentity = WindowsIdentity.GetCurrent()

            txtUserName.Text = wi.Name.ToString
            txtUserName.DeselectAll()
            txtPassword.Select()

        Catch ex As Exception
            ModMain.WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim userName As String

            ' Skipping backup returns OK without checking any credentials.
            If chkSkipBackup.Checked = True Then
                chkStatus = False
                Me.DialogResult = Windows.Forms.DialogResult.OK

                Exit Sub
            End If
            Dim tokenHandle As New IntPtr(0)
            tokenHandle = IntPtr.Zero
            Dim domainName As String = System.Environment.UserDomainName
            If txtUserName.Text.Trim.Contains("@") Then
                userName = txtUserName.Text.Trim
                domainName = Nothing
            ElseIf txtUserName.Text.Trim.Contains("\") Then
                userName = txtUserName.Text.Trim.Substring(txtUserName.Text.Trim.IndexOf("\") + 1)
                domainName = txtUserName.Text.Trim.Substring(0, txtUserName.Text.Trim.IndexOf("\"))
            Else
                userName = txtUserName.Text.Trim
            End If

            Dim pwd As String = txtPassword.Text
            ' Logon type 2 is an interactive logon with the default provider.
            Dim returnValue As Boolean = LogonUser(userName, domainName, pwd, 2, 0, tokenHandle)
            ' The token only proves the credentials are valid and is not kept, so it is closed
            ' whether the logon succeeded or not.
            If tokenHandle <> IntPtr.Zero Then CloseHandle(tokenHandle)
            If returnValue = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show(MainModule.Message("UL1"), ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                chkStatus = False
                If status = "WIN2003" Then
                    ' Only the "WIN2003" mode saves anything. The user name is stored as typed,
                    ' including any domain prefix.
                    Using serverKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\TORRIVEL\Server")
                        serverKey.SetValue("win2003User", txtUserName.Text.Trim)
                        serverKey.SetValue("win2003pwd", Encrypt(pwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
                    End Using
                End If
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If


        Catch ex As Exception
            ModMain.WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton1.Click
        Try
            chkStatus = False
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
        Catch ex As Exception
            ModMain.WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub chkSkipBackup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipBackup.CheckedChanged
        Try
            ' The credential boxes are locked while skip is checked, because OK ignores them in
            ' that state.
            txtUserName.Enabled = IIf(chkSkipBackup.Checked = True, False, True)
            txtPassword.Enabled = IIf(chkSkipBackup.Checked = True, False, True)

        Catch ex As Exception
            ModMain.WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
End Class
