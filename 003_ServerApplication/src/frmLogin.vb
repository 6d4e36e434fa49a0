Imports DevExpress.XtraEditors
Imports DVCommon.ModMain
Imports Microsoft.Win32

''' <summary>
''' Server login (ShowLogin): a member of the administrators group GR0001 logs in with the password
''' stored for the user, or a directory user with the directory password. OK logs in
''' (strConnectMode 1), Cancel returns Ignore (the window runs logged off), Exit returns Abort (the
''' program ends). New(False) is the login after a logout, which offers no Exit.
''' </summary>
Public Class frmLogin
    Private blnShowExit As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal blnExit As Boolean)
        InitializeComponent()
        blnShowExit = blnExit
    End Sub

    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleLongServer
            cmdExit.Visible = blnShowExit
            Dim strUID As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("UserID", ""))
            If strUID <> "" AndAlso objDB IsNot Nothing Then
                Dim strName As Object = objDB.cmdExecuteScalar("SELECT USERNAME FROM USERMASTER WHERE USERID=@USERID AND DELFLAG='1'", False, New ArrayList From {"USERID"}, New ArrayList From {strUID})
                If CStr(strName) <> "-1" Then txtUserName.Text = CStr(strName)
            End If
            If txtUserName.Text <> "" Then Me.ActiveControl = txtPassword
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogin.Click
        Try
            If txtUserName.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtUserName.Focus()
                Exit Sub
            End If
            If objDB Is Nothing OrElse Not objDB.blnConOpen Then objDB = New DBOperation.clsSQLDBOperation(connectionString)
            Me.Cursor = Cursors.WaitCursor
            Dim dt As DataTable = objDB.cmdDataTable("SELECT USERID,USERNAME,AUTHENTICATION,PASSWARD FROM USERMASTER WHERE UPPER(USERNAME)=@USERNAME AND DELFLAG='1' AND ACTIVE=1", New ArrayList From {"USERNAME"}, New ArrayList From {txtUserName.Text.Trim.ToUpper})
            Dim blnValid As Boolean = False
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                If CInt(dr("AUTHENTICATION")) = 1 Then
                    Dim ad() As String = frmActivedirectoySetting.RegistrySettings()
                    blnValid = txtPassword.Text <> "" AndAlso frmActivedirectoySetting.TryBind(ad(0), ad(1), ad(2), dr("USERNAME").ToString, txtPassword.Text)
                Else
                    blnValid = dr("PASSWARD").ToString <> "" AndAlso Decrypt(dr("PASSWARD").ToString, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192) = txtPassword.Text
                End If
            End If
            Me.Cursor = Cursors.Default
            If Not blnValid Then
                XtraMessageBox.Show(Me, Message("SE12"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtPassword.Text = ""
                txtPassword.Focus()
                Exit Sub
            End If
            Dim strUID As String = dt.Rows(0)("USERID").ToString
            ' Only administrators may use the server manager.
            If CStr(objDB.cmdExecuteScalar("SELECT USERID FROM USERGROUP WHERE USERID=@USERID AND GROUPID='GR0001'", False, New ArrayList From {"USERID"}, New ArrayList From {strUID})) = "-1" Then
                XtraMessageBox.Show(Me, Message("UL9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            strUserId = strUID
            strUserName = dt.Rows(0)("USERNAME").ToString
            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            key.SetValue("UserID", strUserId)
            key.SetValue("RemPass", chkRemember.Checked.ToString)
            strConnectMode = 1
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Ignore
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    ' Closing the window is the same as Cancel: the program goes on logged off.
    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.None OrElse Me.DialogResult = Windows.Forms.DialogResult.Cancel Then Me.DialogResult = Windows.Forms.DialogResult.Ignore
    End Sub
End Class
