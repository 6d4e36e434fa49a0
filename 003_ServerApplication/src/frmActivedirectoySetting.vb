Imports System.DirectoryServices
Imports DevExpress.XtraEditors
Imports DVCommon.ModMain
Imports Microsoft.Win32

''' <summary>
''' Edits the Active Directory connection (registry ADDomain, ADServer, ADPort, ADuser, ADpwd). OK
''' saves only settings the directory accepts; the caller sets ADEnabled.
''' </summary>
Public Class frmActivedirectoySetting
    ' Every caller passes False; the value is kept as given.
    Private blnOption As Boolean

    Public Sub New(ByVal blnValue As Boolean)
        InitializeComponent()
        blnOption = blnValue
    End Sub

    Private Sub frmActivedirectoySetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
            txtDomain.Text = CStr(key.GetValue("ADDomain", ""))
            txtServer.Text = CStr(key.GetValue("ADServer", ""))
            txtPort.Text = CStr(key.GetValue("ADPort", ""))
            If txtPort.Text = "" Then txtPort.Text = "389"
            txtUser.Text = CStr(key.GetValue("ADuser", ""))
            Dim pwd As String = CStr(key.GetValue("ADpwd", ""))
            If pwd <> "" Then txtPwd.Text = Decrypt(pwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>LDAP path of the domain's root: LDAP://server:port/DC=part,DC=part.</summary>
    Friend Shared Function LdapPath(ByVal domain As String, ByVal server As String, ByVal port As String) As String
        Dim dn As String = String.Join(",", (From p In domain.Split("."c) Where p.Trim <> "" Select "DC=" & p.Trim).ToArray)
        Return "LDAP://" & If(server.Trim = "", domain.Trim, server.Trim) & If(port.Trim = "", "", ":" & port.Trim) & "/" & dn
    End Function

    ''' <summary>The account as the directory takes it: DOMAIN\user, user@domain or a DN stay as typed.</summary>
    Friend Shared Function LdapUser(ByVal user As String, ByVal domain As String) As String
        If user.Contains("\") OrElse user.Contains("@") OrElse user.Contains("=") Then Return user
        Return user & "@" & domain
    End Function

    ''' <summary>Binds to the domain's root with the account; True when the directory answers.</summary>
    Friend Shared Function TryBind(ByVal domain As String, ByVal server As String, ByVal port As String, ByVal user As String, ByVal pwd As String) As Boolean
        Try
            Using entry As New DirectoryEntry(LdapPath(domain, server, port), LdapUser(user, domain), pwd, AuthenticationTypes.Secure)
                Using searcher As New DirectorySearcher(entry, "(objectClass=*)")
                    searcher.SearchScope = SearchScope.Base
                    Return searcher.FindOne() IsNot Nothing
                End Using
            End Using
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>The registry's directory settings: domain, server, port, account, password (decrypted).</summary>
    Friend Shared Function RegistrySettings() As String()
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
        Dim pwd As String = CStr(key.GetValue("ADpwd", ""))
        If pwd <> "" Then pwd = Decrypt(pwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        Return New String() {CStr(key.GetValue("ADDomain", "")), CStr(key.GetValue("ADServer", "")), CStr(key.GetValue("ADPort", "")), CStr(key.GetValue("ADuser", "")), pwd}
    End Function

    Private Function ValidInput() As Boolean
        For Each txt As TextEdit In New TextEdit() {txtDomain, txtServer, txtPort, txtUser, txtPwd}
            If txt.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txt.Focus()
                Return False
            End If
        Next
        If Not IsNumeric(txtPort.Text.Trim) Then
            XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtPort.Focus()
            Return False
        End If
        If Not TryBind(txtDomain.Text, txtServer.Text, txtPort.Text, txtUser.Text.Trim, txtPwd.Text) Then
            XtraMessageBox.Show(Me, Message("GU29"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Return True
    End Function

    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If ValidInput() Then
                XtraMessageBox.Show(Me, Message("SE14"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not ValidInput() Then Exit Sub
            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            key.SetValue("ADDomain", txtDomain.Text.Trim)
            key.SetValue("ADServer", txtServer.Text.Trim)
            key.SetValue("ADPort", txtPort.Text.Trim)
            key.SetValue("ADuser", txtUser.Text.Trim)
            key.SetValue("ADpwd", Encrypt(txtPwd.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
