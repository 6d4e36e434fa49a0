Imports System.IO

''' <summary>
''' Shown by ShowUpdateLog when an update step failed: the updater's log (Update_Log.log under the
''' common application data folder), read only, so the user sees why the update stopped.
''' </summary>
Public Class frmErrorLog

    Private Sub frmErrorLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            Dim logFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log"
            If File.Exists(logFile) Then
                Using sr As New StreamReader(New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    txtLog.Text = sr.ReadToEnd
                End Using
                txtLog.SelectionStart = txtLog.Text.Length
                txtLog.ScrollToCaret()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub

End Class
