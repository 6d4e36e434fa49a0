Imports DevExpress.XtraEditors
Imports DVCommon
Imports DVCommon.ModMain

''' <summary>
''' Sends one e-mail to the chosen users (their USERMASTER addresses, as blind copies) through the
''' SMTP settings of the e-mail setup page.
''' </summary>
Public Class frmBroadcastEmail

    Private Sub frmBroadcastEmail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Dim dt As DataTable = objDB.cmdDataTable("SELECT USERNAME,EMAIL FROM USERMASTER WHERE DELFLAG='1' AND ACTIVE=1 AND EMAIL IS NOT NULL AND EMAIL<>'' ORDER BY USERNAME")
            For Each dr As DataRow In dt.Rows
                clbUsers.Items.Add(New DevExpress.XtraEditors.Controls.CheckedListBoxItem(dr("EMAIL").ToString, dr("USERNAME").ToString & " <" & dr("EMAIL").ToString & ">"))
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub chkAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        If chkAll.Checked Then clbUsers.CheckAll() Else clbUsers.UnCheckAll()
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        Try
            RefreshEmailAlertFlags()
            If SMTPSettings.SMTPHost = "" Then
                XtraMessageBox.Show(Me, Message("EA2"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim lstTo As New List(Of String)
            For i As Integer = 0 To clbUsers.ItemCount - 1
                If clbUsers.GetItemChecked(i) Then lstTo.Add(clbUsers.GetItemValue(i).ToString)
            Next
            If lstTo.Count = 0 Then
                XtraMessageBox.Show(Me, Message("EA6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If txtSubject.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSubject.Focus()
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim strBody As String = System.Net.WebUtility.HtmlEncode(txtBody.Text).Replace(vbCrLf, "<br>").Replace(vbLf, "<br>")
            Dim strResult As String = clsSendEmail.SendEmail(SMTPSettings.SenderEmail, String.Join(";", lstTo.ToArray), "", SMTPSettings.SenderEmail, txtSubject.Text.Trim, strBody, Nothing, _
                                                            SMTPSettings.SMTPHost, SMTPSettings.PortNo, SMTPSettings.UserName, SMTPSettings.Pwd, SMTPSettings.EnabledSSL, SMTPSettings.SenderName)
            Me.Cursor = Cursors.Default
            ' SendEmail returns an empty string on success and the error text otherwise.
            If strResult = "" Then
                XtraMessageBox.Show(Me, Message("EA21"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                XtraMessageBox.Show(Me, Message("EA20") & vbCrLf & strResult, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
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
