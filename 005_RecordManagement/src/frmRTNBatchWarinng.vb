''' <summary>
''' Modal warning dialog: Yes closes it returning OK, No closes it returning Cancel, and loading
''' applies the retention application icon.
''' </summary>
Public Class frmRTNBatchWarinng

    Private Sub cmdNO_Click(sender As Object, e As EventArgs) Handles cmdNO.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub CmdYes_Click(sender As Object, e As EventArgs) Handles CmdYes.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmRTNBatchWarinng_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Retention_AppIcon
    End Sub
End Class
