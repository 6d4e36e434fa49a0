' Removes records in bulk once the user confirms. It first checks the edit/delete right, then
' picks a confirmation message from the record ID box's Tag. It then calls the RTNREMOVERECORD
' stored procedure for each matching row of dtrecords. The form closes at the end whatever the
' outcome, including a missing right, a declined prompt or an error. The RecordLog enum names the
' record attributes: name, description, series, base date, custom field, hold type, hold reason
' and volume.
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports CustomFieldsControl
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try
            Dim blnres As Boolean
            Dim blnAllOk As Boolean
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then
                ' A blank or "Multiple" Tag gets prompt RT75, "1" gets RT18 and "2" gets RT19. Any
                ' other Tag value leaves blnres False, so nothing is removed before the form
                ' closes.
                If txtRecordID.Tag.ToString.Trim = "" Or txtRecordID.Tag.ToString.Trim = "Multiple" Then
                    If XtraMessageBox.Show(Me, Message("RT75"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        blnres = True
                    End If
                ElseIf txtRecordID.Tag.ToString.Trim = "1" Then
                    If XtraMessageBox.Show(Me, Message("RT18"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        blnres = True
                    End If
                ElseIf txtRecordID.Tag.ToString.Trim = "2" Then
                    If XtraMessageBox.Show(Me, Message("RT19"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        blnres = True
                    End If
                End If

                If blnres = True Then
                    Dim drRemove As DataRow
                    ' Only rows with a non-empty SERIESID, or whose FILEID starts with "FD", are
                    ' sent for removal. Rows matching neither are left untouched.
                    For Each drRemove In dtrecords.Select("SERIESID <> '' OR FILEID LIKE 'FD%'")
                        arrParam = New ArrayList
                        arrValue = New ArrayList

                        arrParam.Add("DOCUMENTTYPE")
                        arrValue.Add(drRemove("DOCUMENTTYPE").ToString)

                        arrParam.Add("FID")
                        arrValue.Add(drRemove("FILEID").ToString)

                        arrParam.Add("USERID")
                        arrValue.Add(strUserId)

                        arrParam.Add("APPLYTOSUBFILESANDFOLDERS")
                        ' The radio group's selected index is passed as a number, not its caption
                        ' text.
                        arrValue.Add(rbnApplySubFileFolders.SelectedIndex)

                        Try
                            ' The handler owns the transaction only if none is open. It then
                            ' begins one and commits or rolls back per row, so each row succeeds
                            ' or fails on its own. If a transaction is already running, the call
                            ' joins it and leaves commit or rollback to whoever started it.
                            If objDB.blnTran = False Then
                                'tran not started start tran and set tran start success var true
                                objDB.BeginTran()
                                blnAllOk = True
                            Else
                                'tran already started
                                blnAllOk = False
                            End If
                            objDB.storeProcedureNonQuery("RTNREMOVERECORD", arrParam, arrValue)
                            If blnAllOk = True Then
                                If objDB.blnTran = True Then
                                    objDB.CommitTran()
                                End If
                            End If
                        Catch ex As Exception
                            If blnAllOk = True Then
                                If objDB.blnTran = True Then
                                    objDB.RollbackTran()
                                End If
                            End If
                            WriteLog(ex.ToString)
                            XtraMessageBox.Show(Me, ex.Message, strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Next
                End If
            Else
                ' Without the edit/delete right, error RT26 is shown and the Finally block still
                ' closes the form.
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            ' The full exception text is shown only when show_error is set; otherwise the failure
            ' is only logged.
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Members number 0 (Name) through 7 (Volume) in declaration order, so reordering or inserting
    ''' members changes their numeric values.
    ''' </summary>
    Public Enum RecordLog
        Name
        Desc
        Series
        BaseDate
        CustomField
        HoldType
        HoldReason
        Volume
    End Enum

End Class
