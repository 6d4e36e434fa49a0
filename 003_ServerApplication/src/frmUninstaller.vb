' Dialog titled with the DVCommon server title that closes with OK and enables the remove-data
' checkbox only for the second uninstall choice, blinking a label while that box is checked.
Imports DVCommon

Public Class frmUninstaller


    Private Sub frmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = strDVTitleServer
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub


    Private Sub rgUnistall_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rgUnistall.SelectedIndexChanged


        ' Only index 1 allows data removal; any other choice also clears the checkbox, so an
        ' earlier tick cannot survive.
        If rgUnistall.SelectedIndex = 1 Then
            ceRemoveData.Enabled = True
        Else
            ceRemoveData.Checked = False
            ceRemoveData.Enabled = False

        End If

    End Sub

    Private Sub ceRemoveData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ceRemoveData.CheckedChanged

        If ceRemoveData.Checked Then
            lblUninstallData.Visible = True
            ' Unchecking stops the timer and hides the label, so it never stays mid-blink.
            tmrFalsh.Enabled = True
        Else
            lblUninstallData.Visible = False
            tmrFalsh.Enabled = False
        End If

    End Sub

    Private Sub tmrFalsh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrFalsh.Tick
        ' Each tick flips visibility, producing the flash.
        If lblUninstallData.Visible = True Then
            lblUninstallData.Visible = False
        Else
            lblUninstallData.Visible = True
        End If

    End Sub

End Class
