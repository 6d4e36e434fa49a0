Imports DVCommon.ModMain

''' <summary>
''' The window of the developer test button (SimpleButton1) on the Others page. Its caller passes
''' and reads nothing; it shows the server manager's connection (instance and database).
''' </summary>
Public Class TempServer

    Private Sub TempServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            lblInfo.Text = sqlInstanceName & vbCrLf & DBName
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
