''' <summary>
''' Asked on Windows Server 2003 in a domain before SQL Server is installed
''' (frmUpdateStatus.SQLinstallation): the account the full-text service runs under. The caller
''' reads txtUserName and txtPassword when the dialog ends with OK.
''' </summary>
Public Class frmUserInformation

    Private Sub frmUserInformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            txtUserName.Text = Environment.UserDomainName & "\" & Environment.UserName
            txtPassword.Select()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If txtUserName.Text.Trim = "" Then
            txtUserName.Select()
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
