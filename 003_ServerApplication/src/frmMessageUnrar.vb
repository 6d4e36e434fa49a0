''' <summary>
''' Told when the SQL Server setup archive could not be extracted: OK lets the caller delete the
''' archive so that it is downloaded again, Cancel quits. Used by the setup of 003 and by 004 (the
''' files are shared), so it uses only what both programs have (LoadApplicationIcon, strDVTitleServer, WriteLogServer).
''' </summary>
Public Class frmMessageUnrar

    Private Sub frmMessageUnrar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub
End Class
