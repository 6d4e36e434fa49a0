' Event handlers for the check-out tab of the record management form: maintaining the check-out
' users list, the check-out due-time and e-mail reminder settings, and the record series tree.
' Each action that changes data first checks the CHECKOUTRECORDS or EDITDELETERECORD right through
' ModRecordMgmt.RTNAppRight and shows the RT26 warning when it is missing. Settings changes go
' straight to SERVERSETTINGS rows while blnCosettings is false. After a dialog closes, the
' handlers reload the affected view through Disply_RTNCOUsers or Fill_RecordSeries. Errors are
' logged with WriteLog and shown only when show_error is set.
Imports DVCommon
Imports DVCommon.ModMain
Imports DBOperation
Imports DVCommon.OpenSupervisors
Imports DVCommon.SMTPSettings
Imports DevExpress.XtraEditors

Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Check Out Tab"

    Private Sub cmdCOAddUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddCOUser.Click
        Dim frmAddCOUser As New frmRTNCOUser()
        Try
            ' The rights check comes before the dialog is shown, so a user without the check-out
            ' right never sees the add form.
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.CHECKOUTRECORDS) = True Then
                frmAddCOUser.ShowDialog()
                ' The grid is reloaded whatever the dialog result, because the add form gives no
                ' result that this handler tests.
                Disply_RTNCOUsers()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        Finally
            ' The dialog is disposed on every path, including after the list has been reloaded.
            frmAddCOUser.Dispose()
        End Try
    End Sub

    Private Sub cmdCOEditUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditCOUser.Click
        Try
            EditCOUsers()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCODeleteUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteCOUser.Click
        Dim con As Boolean
        Try
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.CHECKOUTRECORDS) = True Then
                ' A negative handle means no data row is focused, so there is no user to delete
                ' and the handler stops without a message.
                If gvCOUsers.FocusedRowHandle < 0 Then
                    Exit Sub
                End If

                Dim strSql As String

                ModRecordMgmt.arrParam = New ArrayList
                ModRecordMgmt.arrValue = New ArrayList

                ' Counts this user's check-outs that are still open, meaning CHECKINDATE is NULL
                ' or empty. Single quotes in the ID are doubled so the value stays inside the
                ' string literal.
                strSql = String.Format("SELECT COUNT(FILEID) FROM RTNCHECKINOUTRECORD WHERE CHECKOUTTO='{0}' AND (CHECKINDATE IS NULL OR CHECKINDATE ='')", Convert.ToString(gvCOUsers.GetFocusedRowCellValue("COUSERID")).Replace("'", "''"))
                ' A user who still holds any unreturned record cannot be removed, and the RT60
                ' error is shown instead.
                If objDB.cmdExecuteScalar(strSql, False) > 0 Then
                    XtraMessageBox.Show(Me, Message("RT60"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                If XtraMessageBox.Show(Me, Message("RT59"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ModRecordMgmt.arrParam.Add("COUSERID")
                    ModRecordMgmt.arrValue.Add(gvCOUsers.GetFocusedRowCellValue("COUSERID"))
                    Try
                        ' The transaction is opened here only when no outer one is active; con
                        ' records whether this handler owns it, so it commits or rolls back only
                        ' what it began.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            con = True
                        Else
                            con = False
                        End If
                        objDB.storeProcedureNonQuery("RTNDELETECOUSER", ModRecordMgmt.arrParam, ModRecordMgmt.arrValue)
                        ' When an outer transaction was already open, con is False, so nothing is
                        ' committed here and the grid is not refreshed; the caller's transaction
                        ' decides the outcome.
                        If con = True Then
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                                ' The focused row is removed from the view and the list is then
                                ' reloaded from the database, so the grid matches the committed
                                ' state.
                                gvCOUsers.DeleteRow(gvCOUsers.FocusedRowHandle)
                                Me.gvCOUsers.Focus()
                                Disply_RTNCOUsers()
                            End If
                        End If
                    Catch ex As Exception
                        If con = True Then
                            If objDB.blnTran = True Then
                                objDB.RollbackTran()
                            End If

                        End If
                        ' After its own rollback, the exception is rethrown to the outer Catch,
                        ' which logs it.
                        Throw
                    End Try
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub chkCOEmailReminder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCOEmailReminder.CheckedChanged
        Try
            ' While blnCosettings is True the handler returns at once, so setting the checkbox in
            ' code under that flag writes nothing to SERVERSETTINGS.
            If blnCosettings = True Then Exit Sub
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.CHECKOUTRECORDS) = True Then

                ' Turning the reminder on requires both e-mail alerts and client-side alerts to be
                ' enabled in SMTPSettings, checked in that order.
                If chkCOEmailReminder.Checked = True Then
                    If SMTPSettings.EnableEmailAlerts = False Then
                        XtraMessageBox.Show(Me, Message("RT20"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Unchecking here raises CheckedChanged again; that nested call takes the
                        ' unchecked branch below, which disables the spinner, zeroes it and stores
                        ' 'False', and then this call exits.
                        chkCOEmailReminder.Checked = False
                        Exit Sub
                    End If

                    If SMTPSettings.ClientSideAlert = False Then
                        XtraMessageBox.Show(Me, Message("RT21"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        chkCOEmailReminder.Checked = False
                        Exit Sub
                    End If
                End If

                ' The on/off state is kept in TAGVAL of the RTNCOUREMTIME row, while the reminder
                ' value itself is kept in TAGPARAM of the same row.
                If chkCOEmailReminder.CheckState = CheckState.Checked Then
                    spnCOEmailReminder.Enabled = True
                    objDB.cmdExecuteNonQuery("UPDATE SERVERSETTINGS SET TAGVAL='True' WHERE TAGNAME ='RTNCOUREMTIME' ", Nothing, Nothing, Nothing, Nothing)
                Else
                    spnCOEmailReminder.Enabled = False
                    ' Setting 0 raises spnCOEmailReminder_EditValueChanged, which stores
                    ' TAGPARAM='0'. The Changing check is skipped because the checkbox is already
                    ' unchecked.
                    spnCOEmailReminder.EditValue = 0
                    objDB.cmdExecuteNonQuery("UPDATE SERVERSETTINGS SET TAGVAL='False' WHERE TAGNAME ='RTNCOUREMTIME' ", Nothing, Nothing, Nothing, Nothing)
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub spnCODueTime_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles spnCODueTime.EditValueChanged
        Try

            If blnCosettings = True Then Exit Sub
            ' The due-time value is written into TAGPARAM of the RTNCOUDUETIME row on every change
            ' unless blnCosettings is set.
            objDB.cmdExecuteNonQuery(String.Format("UPDATE SERVERSETTINGS SET TAGPARAM='{0}' WHERE TAGNAME ='RTNCOUDUETIME' ", spnCODueTime.EditValue), Nothing, Nothing, Nothing, Nothing)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub spnCOEmailReminder_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles spnCOEmailReminder.EditValueChanged
        Try
            If blnCosettings = True Then Exit Sub
            ' Writes the reminder value into TAGPARAM of RTNCOUREMTIME; its TAGVAL on/off flag is
            ' kept by the checkbox handler.
            objDB.cmdExecuteNonQuery(String.Format("UPDATE SERVERSETTINGS SET TAGPARAM='{0}' WHERE TAGNAME ='RTNCOUREMTIME' ", spnCOEmailReminder.EditValue), Nothing, Nothing, Nothing, Nothing)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub spnCODueTime_EditValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles spnCODueTime.EditValueChanging
        Try

            ' Only while reminders are on, the due time must stay strictly greater than the
            ' reminder time. For example, with reminder 3, changing due time to 3 is cancelled,
            ' but 4 is accepted.
            If chkCOEmailReminder.CheckState = CheckState.Checked Then
                If e.NewValue <= spnCOEmailReminder.EditValue Then
                    XtraMessageBox.Show(Me, Message("RT69"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub spnCOEmailReminder_EditValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles spnCOEmailReminder.EditValueChanging
        Try
            If chkCOEmailReminder.CheckState = CheckState.Checked Then
                ' This is the mirror of the due-time check: with due time 5, a reminder of 5 or
                ' more is cancelled and the spinner keeps its old value.
                If e.NewValue >= spnCODueTime.EditValue Then
                    XtraMessageBox.Show(Me, Message("RT69"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdEmailTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmailTemplate.Click
        Try
            Dim frmEmailTemp As New frmRTNEmailTemplate()
            frmEmailTemp.ShowDialog()
            frmEmailTemp.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub EditCOUsers()
        Try
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.CHECKOUTRECORDS) = True Then
                ' Opens the user form pre-filled from the focused grid row. A DBNull USERID is
                ' passed as an empty string.
                Dim frmAddCOUser As New frmRTNCOUser(gvCOUsers.GetFocusedRowCellValue("COUSERID"),
                                        gvCOUsers.GetFocusedRowCellValue("COUSERNAME"),
                                        gvCOUsers.GetFocusedRowCellValue("COUSERPHONE"),
                                        gvCOUsers.GetFocusedRowCellValue("COUSEREMAIL"),
                                        gvCOUsers.GetFocusedRowCellValue("COUSERNOTES"),
                                        IIf(gvCOUsers.GetFocusedRowCellValue("USERID") Is DBNull.Value, "", gvCOUsers.GetFocusedRowCellValue("USERID"))
                                        )
                ' The list is reloaded only when the dialog returns OK; cancelling leaves the grid
                ' as it was.
                If frmAddCOUser.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Disply_RTNCOUsers()
                End If
                frmAddCOUser.Dispose()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub gvCOUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvCOUsers.DoubleClick
        Try

            ' A right-button double-click is ignored, so only left-button or other double-clicks
            ' can open the editor.
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Button = Windows.Forms.MouseButtons.Right Then Exit Sub

            Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            info = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ' Hit-tests the click point so that double-clicks on headers or empty space do not
            ' open the editor.
            info = gvCOUsers.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Y))
            If (info.InRow Or info.InRowCell) Then
                If gvCOUsers.SelectedRowsCount > 0 Then
                    ' Non-negative handles are data rows, so the editor opens only for a real user
                    ' row.
                    If gvCOUsers.FocusedRowHandle >= 0 Then
                        EditCOUsers()
                    End If
                End If
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCloseCirculation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloseCirculation.Click
        Try
            ' Returns the form to its default screen instead of closing the window.
            SelectDefaultScreen()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub Fill_RecordSeries()
        Try
            Dim ds As New DataSet
            ModRecordMgmt.arrParam = New ArrayList
            ModRecordMgmt.arrValue = New ArrayList
            ModRecordMgmt.arrParam.Add("SERIESID")
            ModRecordMgmt.arrValue.Add(0)
            ' SERIESID 0 is passed to RTNGETRECORDSERIES, and the returned first table becomes the
            ' tree's data source.
            objDB.storeProcedureDataset("RTNGETRECORDSERIES", ds, ModRecordMgmt.arrParam, ModRecordMgmt.arrValue, Nothing, Nothing)
            ' The tree is built by linking each row's SERIESPARENTID to another row's SERIESID;
            ' both names must be set before DataSource so the hierarchy is formed.
            trvRecordSeries.ParentFieldName = "SERIESPARENTID"
            trvRecordSeries.KeyFieldName = "SERIESID"
            trvRecordSeries.DataSource = ds.Tables(0)
            trvRecordSeries.Columns("DURATIONTYPE").Visible = False
            trvRecordSeries.Columns("SERIESTITLE").Caption = My.Resources.Col_RecSerTitle_Cap
            trvRecordSeries.Columns("SERIESDESC").Caption = My.Resources.Col_Desc_Cap
            trvRecordSeries.Columns("YEARLABEL").Caption = My.Resources.Col_Duration_Cap
            trvRecordSeries.Columns("DURATION").Visible = False
            trvRecordSeries.Columns("BASEDATEREQUIRED").Visible = False
            trvRecordSeries.Columns("BASEDATELABEL").Visible = False
            trvRecordSeries.Columns("ALLOWBASEDATECHANGE").Visible = False
            trvRecordSeries.Columns("PROFILEID").Visible = False
            trvRecordSeries.Columns("PROPERTYID").Visible = False
            trvRecordSeries.Columns("SERIESDEPENDSON").Visible = False
            trvRecordSeries.Columns("SERIESDEPENDSONTYPE").Visible = False
            trvRecordSeries.Columns("SERIESTITLE").VisibleIndex = 0
            trvRecordSeries.Columns("YEARLABEL").VisibleIndex = 1
            trvRecordSeries.Columns("SERIESDESC").VisibleIndex = 2
            ' The widths are fractions of the panel width. For a panel 800 wide they come to 200,
            ' 100 and 266.67; the last is stored as 267 when it becomes an integer width. Together
            ' the three columns fill 17/24 of the panel.
            trvRecordSeries.Columns("SERIESTITLE").Width = pnlRecordSeries.Width / 4
            trvRecordSeries.Columns("YEARLABEL").Width = pnlRecordSeries.Width / 8
            trvRecordSeries.Columns("SERIESDESC").Width = pnlRecordSeries.Width / 3


            trvRecordSeries.Columns("SERIESTITLE").OptionsColumn.AllowMove = False
            trvRecordSeries.Columns("SERIESDESC").OptionsColumn.AllowMove = False
            trvRecordSeries.Columns("YEARLABEL").OptionsColumn.AllowMove = False
            ' Edit and delete are enabled only when at least one series exists, because both need
            ' a focused node.
            If ds.Tables(0).Rows.Count > 0 Then
                cmdEditRecordSeries.Enabled = True
                cmdEditDeleteSeries.Enabled = True


            Else
                cmdEditRecordSeries.Enabled = False
                cmdEditDeleteSeries.Enabled = False

            End If
            arrValue = Nothing
            arrValue = Nothing
            ds.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub CmdNewRecordSeriesRoot_Click(sender As Object, e As EventArgs) Handles CmdNewRecordSeriesRoot.Click
        Try
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.EDITDELETERECORD) = True Then
                ' With no arguments the series form is opened for a new series, and the tree is
                ' reloaded after it closes.
                Using frmRecordSerires As New frmRTNRecordSeries
                    frmRecordSerires.ShowDialog()
                End Using

                Fill_RecordSeries()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub CmdNewRecordSeries_Click(sender As Object, e As EventArgs) Handles CmdNewRecordSeries.Click
        Try
            ' A child series needs a focused parent node, so the handler does nothing when the
            ' tree has no focus.
            If ReferenceEquals(trvRecordSeries.FocusedNode, Nothing) Then Exit Sub
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.EDITDELETERECORD) = True Then
                ' Passes the focused node's key as text, together with True, to the series form.
                Using frmRecordSerires As New frmRTNRecordSeries(CStr(trvRecordSeries.FocusedNode(trvRecordSeries.KeyFieldName)), True)
                    frmRecordSerires.ShowDialog()
                End Using
                Fill_RecordSeries()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub cmdEditRecordSeries_Click(sender As Object, e As EventArgs) Handles cmdEditRecordSeries.Click
        Try
            If ModRecordMgmt.RTNAppRight(ModRecordMgmt.RTNRIGHT.EDITDELETERECORD) = True Then
                Dim strParentId As String
                ' A top-level node (level 0) has no parent, so an empty parent ID is passed. Any
                ' other node passes its parent's SERIESID.
                If trvRecordSeries.FocusedNode.Level = 0 Then
                    strParentId = ""
                Else
                    strParentId = trvRecordSeries.FocusedNode.ParentNode(trvRecordSeries.KeyFieldName).ToString()
                End If

                Using frmRecordSerires As New frmRTNRecordSeries(trvRecordSeries.FocusedNode(trvRecordSeries.KeyFieldName).ToString(), strParentId)
                    ' The form's buttons are set to the Save and Cancel captions and tagged 2
                    ' before it is shown.
                    frmRecordSerires.cmdSave.Text = My.Resources.ButtonCaptionSave
                    frmRecordSerires.cmdSave.Tag = 2
                    frmRecordSerires.cmdClose.Text = My.Resources.ButtonCaptionCancel
                    frmRecordSerires.cmdClose.Tag = 2
                    frmRecordSerires.ShowDialog()
                End Using
                Fill_RecordSeries()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub trvRecordSeries_DoubleClick(sender As Object, e As EventArgs) Handles trvRecordSeries.DoubleClick
        Try
            ' Goes through the edit button so that the same rights check and reload apply to a
            ' double-click.
            cmdEditRecordSeries.PerformClick()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)

        End Try

    End Sub

#End Region


End Class
