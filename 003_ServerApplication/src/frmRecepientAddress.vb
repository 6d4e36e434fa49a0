Imports DevExpress.XtraEditors
Imports DVCommon.ModMain

''' <summary>
''' Asks for the address the test e-mail goes to; the caller reads txtEmail after OK.
''' </summary>
Public Class frmRecepientAddress

    Private Sub frmRecepientAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadApplicationIcon(Me)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If txtEmail.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("EA6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtEmail.Focus()
                Exit Sub
            End If
            If Not System.Text.RegularExpressions.Regex.IsMatch(txtEmail.Text.Trim, "^[^@\s]+@[^@\s]+\.[^@\s]+$") Then
                XtraMessageBox.Show(Me, Message("LC7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtEmail.Focus()
                Exit Sub
            End If
            txtEmail.Text = txtEmail.Text.Trim
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
