Imports DVCommon.ModMain
Imports Microsoft.Win32

''' <summary>
''' Warns that no backup is scheduled. With "do not show again" checked, OK sets the registry value
''' bkWarning to False, which hides the warning link.
''' </summary>
Public Class FrmBackupWarning

    Private Sub FrmBackupWarning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If chkDontShow.Checked Then
                Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("bkWarning", "False")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
End Class
