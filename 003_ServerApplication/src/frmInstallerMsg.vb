''' <summary>
''' Controls, text and layout come from the designer half's resources.
''' </summary>
Public Class frmInstallerMsg

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

End Class
