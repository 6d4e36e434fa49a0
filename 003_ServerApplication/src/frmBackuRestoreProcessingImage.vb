Imports DVCommon.ModMain

''' <summary>
''' Shown while a backup ("BACKUP") or a restore ("RESTORE") runs; frmServer.visibility shows and
''' closes it through the displaypicture delegate.
''' </summary>
Public Class frmBackuRestoreProcessingImage
    Private strType As String

    Public Sub New(ByVal type As String)
        InitializeComponent()
        strType = type
        Select Case type.ToUpperInvariant()
            Case "BACKUP"
                lblMessage.Text = "The backup is running. Please wait..."
            Case "RESTORE"
                lblMessage.Text = "The restore is running. Please wait..."
        End Select
    End Sub

    Private Sub frmBackuRestoreProcessingImage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub
End Class
