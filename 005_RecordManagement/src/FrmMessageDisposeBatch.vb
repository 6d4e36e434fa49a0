' Confirmation dialog for disposing a batch. Yes can be pressed only while the agree box is
' checked, and the trimmed notes are copied into getDisposeNotes for the caller at the moment the
' box is checked.
Imports DevExpress.XtraEditors
Public Class FrmMessageDisposeBatch
    Public Property getDisposeNotes As Object

    Private Sub cmdYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdYes.Click
        ' Setting DialogResult closes the dialog when it is shown modally and returns this value
        ' to the caller.
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub cmdNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNo.Click
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub FrmMessageDisposeBatch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Retention_AppIcon
    End Sub

    Private Sub chkAgree_CheckedChanged(sender As Object, e As EventArgs) Handles chkAgree.CheckedChanged
        If chkAgree.CheckState = CheckState.Checked Then
            cmdYes.Enabled = True
            ' Notes edited after the box is checked are not captured unless the box is unchecked
            ' and checked again; if the box is never checked, getDisposeNotes stays unset.
            getDisposeNotes = txtDispoNotes.Text.Trim()
        Else
            cmdYes.Enabled = False
        End If
    End Sub
End Class
