' Lets the user return (check in) records that are currently checked out. The constructor receives
' the selected record IDs, Load reads the open checkout date of the first ID and defaults the
' return date to today, and validation stops a return date earlier than that checkout date. Save
' checks the date and the user's right, confirms that the first record still has an open checkout
' row, and then passes every ID to the RTNCORECORD stored procedure in save mode 2. The dialog
' closes with OK only after that call succeeds.
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DVCommon

Public Class frmRTNCheckInRecord
    ''' <summary>
    ''' With the parameterless constructor this list stays empty, so the arrRecID(0) lookups in Load
    ''' and Save throw, and the error is only logged.
    ''' </summary>
    Dim arrRecID As New ArrayList
    ''' <summary>
    ''' Checkout date of the open row, used as the lower bound for the return date; it keeps the
    ''' default Date value if the lookup in Load fails.
    ''' </summary>
    Dim dtCheck As Date

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal arrSelectedRecId As ArrayList)
        'Required for Windows form designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() statement

        'Assign the selected record IDs.
        arrRecID = arrSelectedRecId
    End Sub

    Private Sub frmRTNCustFieldsValuers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            ' An open checkout is a row whose CHECKINDATE is NULL or empty. Single quotes are
            ' doubled before the ID is embedded in the SQL, and only the first selected ID is
            ' looked up.
            dtCheck = objDB.cmdExecuteScalar("SELECT CHECKOUTDATE FROM RTNCHECKINOUTRECORD CR WHERE CR.FILEID='" & Replace(Convert.ToString(arrRecID(0)), "'", "''") & "' AND (CR.CHECKINDATE IS NULL OR CR.CHECKINDATE ='')", False)
            dtReturnDate.EditValue = Today

        Catch ex As Exception
            WriteLog(ex.ToString)
            If ModMain.show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Falls through to return False when an exception is caught, so a failure here blocks saving.
    ''' </summary>
    Private Function Checkrequired() As Boolean
        Try
            If dtReturnDate.EditValue Is Nothing Then
                XtraMessageBox.Show(Me, Message("RT30"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                dtReturnDate.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If ModMain.show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try
            If Checkrequired() = True Then
                If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) = True Then
                    ' A count of zero means the first record has no open checkout, so the RT25
                    ' warning is shown and nothing is saved.
                    If objDB.cmdExecuteScalar("SELECT COUNT(CR.FILEID) FROM RTNCHECKINOUTRECORD CR WHERE CR.FILEID='" & Replace(Convert.ToString(arrRecID(0)), "'", "''") & "' AND (CR.CHECKINDATE IS NULL OR CR.CHECKINDATE ='')", False) <> 0 Then
                        Dim strFileId As String = ""
                        ' The IDs are joined with no separator, so "A1" and "B2" become "A1B2".
                        For i As Integer = 0 To arrRecID.Count - 1
                            strFileId = strFileId & arrRecID(i)
                        Next
                        arrParam = New ArrayList()
                        arrValue = New ArrayList()
                        ' Mode 2 sends the return date, notes and current user, and sends DBNull
                        ' for all checkout-side fields.
                        arrParam.Add("INTSAVEMOD") : arrValue.Add(2)
                        arrParam.Add("RECORDCOLL") : arrValue.Add(strFileId)
                        arrParam.Add("CHECKOUTBY") : arrValue.Add(DBNull.Value)
                        arrParam.Add("CHECKOUTREASON") : arrValue.Add(DBNull.Value)
                        arrParam.Add("CHECKINDATE") : arrValue.Add(dtReturnDate.EditValue)
                        arrParam.Add("CHECCKINNOTES") : arrValue.Add(txtCINotes.Text.Trim)
                        arrParam.Add("RECORDDUEDATE") : arrValue.Add(DBNull.Value)
                        arrParam.Add("EMAILREMINDER") : arrValue.Add(DBNull.Value)
                        arrParam.Add("CHECKOUTTO") : arrValue.Add(DBNull.Value)
                        arrParam.Add("CHECKINBY") : arrValue.Add(strUserId)

                        Dim blnTran As Boolean
                        Try
                            ' Joins a transaction that is already open. It commits or rolls back
                            ' only if this method began the transaction.
                            If objDB.blnTran = False Then
                                objDB.BeginTran()
                                blnTran = True
                            Else
                                blnTran = False
                            End If
                            objDB.storeProcedureNonQuery("RTNCORECORD", arrParam, arrValue)
                            If blnTran = True Then
                                If objDB.blnTran = True Then objDB.CommitTran()
                            End If
                        Catch ex As Exception
                            If blnTran = True Then
                                If objDB.blnTran = True Then objDB.RollbackTran()
                            End If
                            ' The rethrow reaches the outer handler, so the error is logged and
                            ' the form stays open without OK.
                            Throw
                        End Try
                    Else
                        XtraMessageBox.Show(Me, Message("RT25"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Else
                    XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' This line is reached only after the return has been saved.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If ModMain.show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub dtReturnDate_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtReturnDate.Validating
        Try
            ' With a checkout on 10 March, a value of 9 March is <= 9 March and is cancelled,
            ' which keeps focus in the editor, while 10 March is accepted.
            If dtReturnDate.EditValue <= dtCheck.AddDays(-1) Then e.Cancel = True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If ModMain.show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
