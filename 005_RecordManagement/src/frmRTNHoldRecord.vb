' Places a hold on a single record through a dialog. The constructor stores the record id, the
' record name and a form type. Load fills the hold-type lookup from RTNGETHOLDTYPE and shows the
' id and name in labels. Save checks the edit/delete right and that a hold type is chosen, then
' runs RTNHOLDRECORD and closes with DialogResult OK. Parameters travel through the shared
' arrParam/arrValue lists, and the database object's blnTran flag decides whether this form owns
' the transaction.
Imports DevExpress.XtraEditors
Imports DVCommon

Public Class frmRTNHoldRecord

    ''' <summary>
    ''' Shown in lblRecNoValue on load; the save reads the id back from that label as RECID.
    ''' </summary>
    Dim strHTID As String
    Dim strHTName As String
    Dim intfrmtype As Integer
    Public Sub New(ByVal HoldTID As String, ByVal HoldName As String, ByVal FrmType As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        strHTID = HoldTID
        strHTName = HoldName
        intfrmtype = FrmType
    End Sub
    Private Sub frmRTNHoldRecord_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon

            FillHoldType()

            lblRecNoValue.Text = strHTID
            lblRecNameValue.Text = strHTName

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdSaveHoldRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveHoldRecord.Click
        ' True only when this handler began the transaction, so only then does it commit or roll
        ' back; a transaction already open by a caller is left to that caller.
        Dim Trn As Boolean
        Try
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then
                If Not (LkpHoldtype.EditValue = "" OrElse LkpHoldtype.EditValue Is Nothing) Then
                    arrParam = New ArrayList
                    arrValue = New ArrayList

                    ' Each name in arrParam pairs with the value at the same index in arrValue, so
                    ' the Add calls must stay in step.
                    arrParam.Add("STATE")
                    arrValue.Add(1)
                    arrParam.Add("RECID")
                    arrValue.Add(lblRecNoValue.Text.Trim)
                    arrParam.Add("HOLDID")
                    arrValue.Add(LkpHoldtype.EditValue)
                    arrParam.Add("HOLDREASON")
                    arrValue.Add(txtHoldReason.Text.Trim)
                    Try
                        ' When blnTran is already True, the procedure call joins the transaction
                        ' that is already open.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            Trn = True
                        Else
                            Trn = False
                        End If

                        objDB.storeProcedureNonQuery("RTNHOLDRECORD", arrParam, arrValue)

                        If Trn = True Then
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                            End If
                        End If

                    Catch ex As Exception
                        If Trn = True Then
                            If objDB.blnTran = True Then
                                objDB.RollbackTran()
                            End If
                        End If
                        ' Rethrowing hands the error to the outer Catch for logging, so
                        ' DialogResult is never set and the dialog stays open.
                        Throw
                    End Try
                    arrParam.Clear()
                    arrValue.Clear()
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    ' Without a selected hold type nothing is saved and the user is shown message
                    ' RT42.
                    XtraMessageBox.Show(Me, Message("RT42"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            Else
                ' A user lacking the edit/delete right gets message RT26 and no database call is
                ' made.
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    Private Sub FillHoldType()
        Try
            Dim objDataSet As DataSet

            objDataSet = New DataSet
            arrParam = New ArrayList
            arrValue = New ArrayList
            ' The procedure takes no parameters, hence the empty lists; its rows land in a table
            ' named HOLDTYPE.
            objDB.storeProcedureDataset("RTNGETHOLDTYPE", objDataSet, arrParam, arrValue, "HOLDTYPE", Nothing)

            LkpHoldtype.Properties.DataSource = objDataSet.Tables("HOLDTYPE")
            LkpHoldtype.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(objDataSet.Tables("HOLDTYPE").Columns("HOLDTYPEID").ToString))
            LkpHoldtype.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(objDataSet.Tables("HOLDTYPE").Columns("HOLDTYPENAME").ToString))
            ' The list shows HOLDTYPENAME while EditValue holds HOLDTYPEID, which the save sends
            ' as HOLDID.
            LkpHoldtype.Properties.DisplayMember = objDataSet.Tables("HOLDTYPE").Columns("HOLDTYPENAME").ToString
            LkpHoldtype.Properties.ValueMember = objDataSet.Tables("HOLDTYPE").Columns("HOLDTYPEID").ToString
            LkpHoldtype.Properties.Columns("HOLDTYPEID").Visible = False
            LkpHoldtype.Properties.ShowHeader = False
            ' The user must pick a hold type from the list instead of typing one.
            LkpHoldtype.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor

            arrValue = Nothing
            arrValue = Nothing
            objDataSet.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
End Class
