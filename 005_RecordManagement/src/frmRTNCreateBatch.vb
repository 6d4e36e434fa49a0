' Dialog that collects a name and description for a new batch but does not save them itself. On
' Save it checks that a name was entered, that the user holds the CREATEBATCH right, and that no
' existing batch has the same name, ignoring case. Only then are the trimmed values stored in
' getBatchName and getBatchDesc and the result set to OK, for the caller to read.
Imports DevExpress.XtraEditors
Imports DVCommon.ModMain

Public Class frmRTNCreateBatch
    ''' <summary>
    ''' These are filled only after a successful save, so they stay Nothing when the dialog is
    ''' cancelled.
    ''' </summary>
    Private _getBatchName, _getBatchDesc As Object

    Public Property getBatchName As Object
        Get
            Return _getBatchName
        End Get
        Set(value As Object)
            _getBatchName = value
        End Set
    End Property

    Public Property getBatchDesc As Object
        Get
            Return _getBatchDesc
        End Get
        Set(value As Object)
            _getBatchDesc = value
        End Set
    End Property

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            If Checkrequired() Then
                If RTNAppRight(RTNRIGHT.CREATEBATCH) Then
                    ' Counts batches whose upper-cased name equals the entered name, which is
                    ' upper-cased with Cl_En and has its quotes doubled. Only a count of 0 lets
                    ' the save continue.
                    If objDB.cmdExecuteScalar("SELECT COUNT(BATCHID) UNAME FROM RTNBATCHMASTER WHERE UPPER(BATCHNAME)='" & Replace(txtBatchName.Text.Trim.ToUpper(Cl_En), "'", "''") & "'", False) = 0 Then
                        getBatchName = txtBatchName.Text.Trim
                        getBatchDesc = txtBatchDesc.Text.Trim
                        ' When the form is shown with ShowDialog, setting DialogResult closes it,
                        ' and no Close call is made here.
                        Me.DialogResult = DialogResult.OK
                    Else
                        XtraMessageBox.Show(Me, Message("RT33"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' If an exception is caught, the function returns without a value, giving False, so the save
    ''' does not continue.
    ''' </summary>
    Private Function Checkrequired() As Boolean
        Try
            If txtBatchName.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("RT34"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtBatchName.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    Private Sub frmRTNCreateBatch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Retention_AppIcon
    End Sub
End Class
