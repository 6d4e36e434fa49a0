Imports DevExpress.XtraEditors
Imports DVCommon.ModMain
Imports Microsoft.Win32

''' <summary>
''' Shown when the database refused the stored password (objDB.blnDBpwd). Takes the login's current
''' password, checks it against the server, stores it (registry DVSBSa, or SAPwd for the sa login)
''' and leaves a new objDB on the working connection. Cancel: the caller ends the program.
''' </summary>
Public Class frmChangeSapwd

    ' The login the connection string uses: DVSBSA when a DVSBSA password is known, else sa.
    Private ReadOnly Property LoginName As String
        Get
            Return If(String.IsNullOrEmpty(DVsa), "sa", "DVSBSA")
        End Get
    End Property

    Private Sub frmChangeSapwd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            lblInfo.Text = Message("SE12") & " (" & LoginName & ")"
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If txtPwd.Text = "" Then
                XtraMessageBox.Show(Me, Message("SE7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtPwd.Focus()
                Exit Sub
            End If
            If txtPwd.Text <> txtConfirm.Text Then
                XtraMessageBox.Show(Me, Message("SE4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtConfirm.Focus()
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim strCon As String = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=" & LoginName & ";password=" & txtPwd.Text
            Dim objTest As New DBOperation.clsSQLDBOperation(strCon)
            Me.Cursor = Cursors.Default
            If Not objTest.blnConOpen Then
                XtraMessageBox.Show(Me, If(objTest.blnDBpwd, Message("SE12"), Message("SE13")), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtPwd.Focus()
                Exit Sub
            End If
            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            If LoginName = "sa" Then
                SApwd = txtPwd.Text
                key.SetValue("SAPwd", Encrypt(txtPwd.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Else
                DVsa = txtPwd.Text
                key.SetValue("DVSBSa", Encrypt(txtPwd.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            End If
            connectionString = strCon
            objDB = objTest
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
