''' <summary>
''' Told when the SQL Server setup archive could not be extracted (frmUpdateStatus.UnRARFile): OK
''' lets the caller delete the archive so that it is downloaded again, Cancel quits. The layout is
''' 003's (frmMessageUnrar.Designer.vb, linked); this half uses the updater's own module.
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
