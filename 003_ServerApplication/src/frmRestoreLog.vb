' Shows a message text in a dialog: the constructor stores the text, the Load handler copies it
' into txtBody, and the two buttons close the dialog with different DialogResult values for the
' caller to read. Each handler logs exceptions with WriteLogServer and also shows them in a
' message box when Show_Error is True.
Imports DVCommon

Public Class frmRestoreLog
    Public ErrMsg As String
    Public Sub New(ByVal ErrorMsg As String)
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' The text is held in this field until Load copies it into txtBody; if
            ' InitializeComponent throws, this line is skipped and the box stays empty.
            ErrMsg = ErrorMsg
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub frmErrorLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.txtBody.Text = ErrMsg
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Try
            ' Setting DialogResult closes a form shown with ShowDialog; returning OK here, and
            ' Cancel from cmdOK, is how the caller tells the copy button from a plain close.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


End Class
