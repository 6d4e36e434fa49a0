' Reorders, edits and closes the custom-field list, and loads, adds and deletes fiscal year
' definitions on the record management form. A custom-field move swaps the CFORDER values of the
' focused row and its neighbour in RTNCUSTOMFIELDS, then writes the same values into the
' gvCustomFields cells. The focus-change handler keeps the up and down buttons in step with the
' row position. Fiscal-year changes go through stored procedures and rebuild the grid with
' Fill_FiscalYear afterwards. Database writes share objDB and its blnTran flag, opening a
' transaction only when none is active, and handlers log failures with WriteLog and show them only
' when show_error is set.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DVCommon

Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

    'Declaration Of form object

    ''' <summary>
    ''' Date         : 02/21/2011
    ''' Description  : move custom fields up
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdMoveUpCF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveUpCF.Click
        Try
            ' Reordering counts as an edit, so it needs the EDITDELETERECORD right; without it the
            ' RT26 warning is shown and nothing changes.
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                If gvCustomFields.RowCount > 1 Then
                    ' The top row has no row above it to swap with.
                    If gvCustomFields.FocusedRowHandle = 0 Then Exit Sub
                    cmdMoveDownCF.Enabled = True
                    Dim intnewFocused As Integer = gvCustomFields.FocusedRowHandle - 1
                    ' orderNo is the focused row's CFORDER and oldorderNo is that of the row just
                    ' above it; the loop below works only on these two values.
                    Dim orderNo As Integer = gvCustomFields.GetFocusedRowCellValue("CFORDER")
                    Dim oldorderNo As Integer = gvCustomFields.GetRowCellValue(gvCustomFields.FocusedRowHandle - 1, "CFORDER")
                    ' Each pass narrows the gap between the two orders by 2 until they are at most
                    ' 1 apart or already crossed, then writes them out, so RowCount plus the gap
                    ' is more than enough passes. Example: orders 5 and 2 fail the test, become 4
                    ' and 3, then pass, so the focused row is saved as 3 and the upper row as 4.
                    ' Adjacent orders 3 and 2 swap at once to 2 and 3.
                    For intcount As Integer = 1 To gvCustomFields.RowCount + Math.Abs(orderNo - oldorderNo)
                        ' True when orderNo - oldorderNo is less than 2, which includes equal or
                        ' inverted orders; equal orders of 2 and 2 are written as 1 and 3.
                        If orderNo - 1 < oldorderNo + 1 Then
                            Dim blnBegin As Boolean
                            Try
                                ' A transaction is opened only if none is active, and blnBegin
                                ' records that this method owns it, so the commit and rollback
                                ' below never end a caller's transaction.
                                If Not objDB.blnTran Then
                                    objDB.BeginTran()
                                    blnBegin = True
                                Else
                                    blnBegin = False
                                End If

                                ' Both updates belong to one transaction: the focused field gets
                                ' orderNo - 1 and the field above gets oldorderNo + 1.
                                objDB.cmdExecuteNonQuery(String.Format("UPDATE RTNCUSTOMFIELDS SET CFORDER='{0}' WHERE CUSTFIELDID='{1}'", orderNo - 1, gvCustomFields.GetFocusedRowCellValue("CUSTFIELDID")), Nothing, Nothing, Nothing, Nothing)

                                objDB.cmdExecuteNonQuery("UPDATE RTNCUSTOMFIELDS SET CFORDER='" & oldorderNo + 1 & "' WHERE CUSTFIELDID='" & gvCustomFields.GetRowCellValue(gvCustomFields.FocusedRowHandle - 1, "CUSTFIELDID") & "'", Nothing, Nothing, Nothing, Nothing)
                                If blnBegin AndAlso objDB.blnTran Then
                                    objDB.CommitTran()
                                End If
                            Catch ex As Exception
                                ' Only a transaction this method opened is rolled back; the
                                ' rethrow skips the grid updates and reaches the outer handler for
                                ' logging.
                                If blnBegin AndAlso objDB.blnTran Then
                                    objDB.RollbackTran()
                                End If
                                Throw
                            End Try
                            Exit For
                        End If
                        ' Reached only when the gap is 2 or more; both orders step one toward each
                        ' other.
                        orderNo = orderNo - 1
                        oldorderNo = oldorderNo + 1

                    Next
                    ' orderNo and oldorderNo keep their values after Exit For, so the grid
                    ' receives the same orders just written to the database.
                    gvCustomFields.SetRowCellValue(gvCustomFields.FocusedRowHandle, "CFORDER", orderNo - 1)
                    gvCustomFields.SetRowCellValue(gvCustomFields.FocusedRowHandle - 1, "CFORDER", oldorderNo + 1)
                    ' Focus follows the moved field one row up, and the up button is turned off
                    ' once it reaches the top.
                    gvCustomFields.FocusedRowHandle = intnewFocused
                    If gvCustomFields.FocusedRowHandle = 0 Then
                        cmdMoveUpCF.Enabled = False
                    End If
                End If

            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            ' Errors, including rethrown database failures, are always logged and shown only when
            ' show_error is set.
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Date         : 02/21/2011
    ''' Description  : move custom fields down
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdMoveDownCF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveDownCF.Click
        Try
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                If gvCustomFields.RowCount > 1 Then
                    ' At the last row there is nothing below to swap with, so the down button is
                    ' disabled and the click ends.
                    If gvCustomFields.FocusedRowHandle = gvCustomFields.RowCount - 1 Then
                        cmdMoveDownCF.Enabled = False
                        Exit Sub
                    End If
                    cmdMoveUpCF.Enabled = True
                    Dim intnewFocused As Integer = gvCustomFields.FocusedRowHandle + 1
                    Dim orderNo As Integer = gvCustomFields.GetFocusedRowCellValue("CFORDER")
                    ' Here oldorderNo is the CFORDER of the row just below the focused one.
                    Dim oldorderNo As Integer = gvCustomFields.GetRowCellValue(gvCustomFields.FocusedRowHandle + 1, "CFORDER")
                    ' Mirror of the move-up loop: the orders step toward each other until
                    ' oldorderNo - orderNo is less than 2. Example: orders 2 and 3 pass at once
                    ' and are saved as 3 and 2; orders 1 and 5 become 2 and 4, then 3 and 3, and
                    ' are saved as 4 and 2.
                    For intcount As Integer = 1 To gvCustomFields.RowCount + Math.Abs(oldorderNo - orderNo)

                        If orderNo + 1 > oldorderNo - 1 Then
                            Dim blnBegin As Boolean
                            Try
                                If Not objDB.blnTran Then
                                    objDB.BeginTran()
                                    blnBegin = True
                                Else
                                    blnBegin = False
                                End If

                                ' The focused field is written as orderNo + 1 and the field below
                                ' as oldorderNo - 1 in one transaction, with the same ownership
                                ' rule as the move-up handler.
                                objDB.cmdExecuteNonQuery("UPDATE RTNCUSTOMFIELDS SET CFORDER='" & orderNo + 1 & "' WHERE CUSTFIELDID='" & gvCustomFields.GetFocusedRowCellValue("CUSTFIELDID") & "'", Nothing, Nothing, Nothing, Nothing)
                                objDB.cmdExecuteNonQuery(String.Format("UPDATE RTNCUSTOMFIELDS SET CFORDER='{0}' WHERE CUSTFIELDID='{1}'", oldorderNo - 1, gvCustomFields.GetRowCellValue(gvCustomFields.FocusedRowHandle + 1, "CUSTFIELDID")), Nothing, Nothing, Nothing, Nothing)
                                If blnBegin AndAlso objDB.blnTran Then
                                    objDB.CommitTran()
                                End If
                            Catch ex As Exception
                                If blnBegin AndAlso objDB.blnTran Then
                                    objDB.RollbackTran()
                                End If
                                Throw
                            End Try
                            Exit For
                        End If
                        orderNo = orderNo + 1
                        oldorderNo = oldorderNo - 1

                    Next
                    ' Copies the saved orders into the two grid rows, then moves the focus down
                    ' one row with the field.
                    gvCustomFields.SetRowCellValue(gvCustomFields.FocusedRowHandle, "CFORDER", orderNo + 1)
                    gvCustomFields.SetRowCellValue(gvCustomFields.FocusedRowHandle + 1, "CFORDER", oldorderNo - 1)
                    gvCustomFields.FocusedRowHandle = intnewFocused

                    If gvCustomFields.FocusedRowHandle = gvCustomFields.RowCount - 1 Then
                        cmdMoveDownCF.Enabled = False
                    End If
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Date         : 02/22/2011
    ''' Description  : get the row informaton for double click event
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub gvCustomFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvCustomFields.DoubleClick
        Try
            ' The event arguments are converted to mouse arguments to read the button and
            ' position; a right-button double click does nothing.
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(DirectCast(e, MouseEventArgs)).Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            Dim ghi As New GridHitInfo()
            ' The hit test decides whether the click landed on a row or row cell rather than a
            ' header, empty area or other part of the view.
            ghi = gvCustomFields.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(DirectCast(e, MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(DirectCast(e, MouseEventArgs)).Y))
            If ghi.InRow Or ghi.InRowCell Then
                If gvCustomFields.SelectedRowsCount > 0 Then
                    ' A negative handle is not an ordinary data row, so only handles of 0 or more
                    ' open the editor.
                    If gvCustomFields.FocusedRowHandle >= 0 Then
                        EditCustomFields()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Date         : 02/22/2011
    ''' Description  : Enable - Disable moveup , down in custom fields control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub gvCustomFields_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvCustomFields.FocusedRowChanged
        Try
            ' Row 0 cannot move up and the last row cannot move down; with a single row both
            ' buttons end up disabled.
            If gvCustomFields.FocusedRowHandle = 0 Then
                cmdMoveUpCF.Enabled = False
            Else
                cmdMoveUpCF.Enabled = True
            End If
            If gvCustomFields.FocusedRowHandle = gvCustomFields.RowCount - 1 Then
                cmdMoveDownCF.Enabled = False
            Else
                cmdMoveDownCF.Enabled = True
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Date           : 02/22/2011
    ''' Description    : edit custom fields
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditCustomFields()
        Try
            ' Editing needs the same EDITDELETERECORD right as reordering.
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                If gvCustomFields.SelectedRowsCount > 0 Then
                    ' The focused handle is saved so focus can be put back on the edited row after
                    ' the modal dialog closes.
                    Dim intfocussed As Integer = gvCustomFields.FocusedRowHandle
                    ' The dialog receives the constant 1 and the field's CUSTFIELDID; how it uses
                    ' them is decided inside the dialog.
                    frmobjCustomFields = New FrmRTNCustomFieldsValue(1, gvCustomFields.GetFocusedRowCellValue("CUSTFIELDID"))
                    frmobjCustomFields.Text = String.Format("{0} - {1}", strDVTitleRetnetion, My.Resources.Title_EditCustomField)
                    frmobjCustomFields.ShowDialog()
                    ' On OK the grid row is updated from the dialog's controls instead of being
                    ' reloaded: the trimmed name, the required check state and the data type.
                    If frmobjCustomFields.DialogResult = DialogResult.OK Then
                        gvCustomFields.SetRowCellValue(intfocussed, "CFNAME", frmobjCustomFields.txtcustomfield.Text.Trim())
                        gvCustomFields.SetRowCellValue(intfocussed, "CFREQUIRED", frmobjCustomFields.Chkrequired.CheckState)
                        ' Radio index 0 takes the data type from the combo text; any other choice
                        ' marks the field as Static.
                        If frmobjCustomFields.rdgCF.SelectedIndex = 0 Then
                            gvCustomFields.SetRowCellValue(intfocussed, "CFDATATYPE", frmobjCustomFields.cmbData.Text.Trim())
                        Else
                            gvCustomFields.SetRowCellValue(intfocussed, "CFDATATYPE", "Static")

                        End If

                    End If
                    ' The dialog is disposed whether or not it was confirmed, and focus returns to
                    ' the saved row.
                    frmobjCustomFields.Dispose()
                    gvCustomFields.FocusedRowHandle = intfocussed
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Date         : 02/22/2011
    ''' Description  : close the custom fields control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cmdCloseCustomField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCloseCustomField.Click
        Try
            ' Closing the custom-field panel returns to the default screen.
            SelectDefaultScreen()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#Region "FISCAL YEAR DEFINTION"

    Private Sub Fill_FiscalYear()
        Try
            Dim ds As New DataSet
            ' arrParam and arrValue are shared fields; fresh empty lists make sure the procedure
            ' is called with no parameters left over from an earlier call.
            arrParam = New ArrayList
            arrValue = New ArrayList
            objDB.storeProcedureDataset("RTNGETFISCALYEAR", ds, arrParam, arrValue, Nothing, Nothing)
            ' The first result table becomes the grid source; the columns below are looked up by
            ' name, so the procedure must return STARTDATE, ENDDATE, YEARTYPEID and YEARLABEL.
            gdYearDefinition.DataSource = ds.Tables(0)
            ' Start and end dates show only month name and day, so March 1 is shown as "March 01".
            gvYearDefinition.Columns("STARTDATE").DisplayFormat.FormatType = FormatType.DateTime
            gvYearDefinition.Columns("STARTDATE").DisplayFormat.FormatString = "MMMM dd"
            gvYearDefinition.Columns("ENDDATE").DisplayFormat.FormatType = FormatType.DateTime
            gvYearDefinition.Columns("ENDDATE").DisplayFormat.FormatString = "MMMM dd"
            ' YEARTYPEID stays in the data but is hidden; the delete handler reads it from the
            ' focused row.
            gvYearDefinition.Columns("YEARTYPEID").Visible = False
            gvYearDefinition.Columns("YEARLABEL").Caption = My.Resources.FiscalYear_Label
            gvYearDefinition.Columns("STARTDATE").Caption = My.Resources.FiscalYear_StartDate
            gvYearDefinition.Columns("ENDDATE").Caption = My.Resources.FiscalYear_EndDate

            ' Edit and delete are enabled only when at least one definition was loaded.
            If gvYearDefinition.RowCount > 0 Then
                cmdEditFY.Enabled = True
                cmdDeleteFY.Enabled = True
            Else
                cmdEditFY.Enabled = False
                cmdDeleteFY.Enabled = False
            End If

            ds.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Private Sub gvYearDefinition_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvYearDefinition.CustomRowCellEdit
        Try

            If e.Column Is gvYearDefinition.Columns("STARTDATE") = True Then

                ' A start cell is edited with dtstart, using the standard "M" month-day pattern
                ' for its mask, edit format and display format.
                e.RepositoryItem = dtstart
                dtstart.EditMask = ("M")
                dtstart.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                dtstart.EditFormat.FormatString = ("M")
                dtstart.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                dtstart.DisplayFormat.FormatString = ("M")

            ElseIf e.Column Is gvYearDefinition.Columns("ENDDATE") = True Then

                ' An end cell uses dtEnd with the same mask, but displays the full month name and
                ' two-digit day.
                e.RepositoryItem = dtEnd
                dtEnd.EditMask = ("M")
                dtEnd.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                dtEnd.EditFormat.FormatString = ("M")
                dtEnd.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                dtEnd.DisplayFormat.FormatString = ("MMMM dd")

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdAddYear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddFY.Click
        Try
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                Dim FY As New frmRTNYearDefinition
                ' The grid is reloaded only when the add dialog returns OK; the dialog is disposed
                ' in either case.
                If FY.ShowDialog() = DialogResult.OK Then
                    Call Fill_FiscalYear()
                End If
                FY.Dispose()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub

    Private Sub cmdEditFY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditFY.Click
        Try
            ' Exceptions from EditFiscalYear are logged here and shown only when show_error is
            ' set.
            Call EditFiscalYear()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub cmdDeleteFY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteFY.Click

        Try
            ' A handle of -1 means no row is focused, so there is nothing to delete.
            If gvYearDefinition.FocusedRowHandle = -1 Then Exit Sub

            ' Deleting a year definition needs the DISPOSEBATCH right, not EDITDELETERECORD as the
            ' other changes here do.
            If RTNAppRight(RTNRIGHT.DISPOSEBATCH) Then
                arrParam = New ArrayList
                arrValue = New ArrayList
                ' A year type still used as DURATIONTYPE by any row of RTNRECORDSERIES cannot be
                ' deleted; the RT58 error is shown and nothing is removed.
                If objDB.cmdExecuteScalar(String.Format("SELECT COUNT(SERIESID) FROM RTNRECORDSERIES WHERE DURATIONTYPE='{0}'", gvYearDefinition.GetFocusedRowCellValue("YEARTYPEID")), False) > 0 Then
                    XtraMessageBox.Show(Me, Message("RT58"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' The confirmation defaults to No, so pressing Enter does not delete.
                If XtraMessageBox.Show(Me, Message("RT06"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    arrParam.Add("YEARTYPEID")
                    arrValue.Add(gvYearDefinition.GetFocusedRowCellValue("YEARTYPEID"))
                    Dim blnBegin As Boolean
                    Try
                        If Not objDB.blnTran Then
                            objDB.BeginTran()
                            blnBegin = True
                        Else
                            blnBegin = False
                        End If

                        ' RTNDELETEYEARTYPE receives the YEARTYPEID as its single named parameter.
                        objDB.storeProcedureNonQuery("RTNDELETEYEARTYPE", arrParam, arrValue)
                        ' The grid row is removed and the list reloaded only when this method
                        ' opened and committed the transaction; inside a caller's transaction the
                        ' grid is left as it was.
                        If blnBegin AndAlso objDB.blnTran Then
                            objDB.CommitTran()
                            gvYearDefinition.DeleteRow(gvYearDefinition.FocusedRowHandle)
                            gvYearDefinition.Focus()
                            Call Fill_FiscalYear()
                        End If
                    Catch ex As Exception
                        ' Only a transaction this method opened is rolled back; the rethrow sends
                        ' the error to the outer handler for logging.
                        If blnBegin AndAlso objDB.blnTran Then
                            objDB.RollbackTran()
                        End If
                        Throw
                    End Try
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub gvYearDefinition_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvYearDefinition.DoubleClick
        Try
            ' Same double-click handling as the custom-field grid: right clicks are ignored, and
            ' only a hit on a row with a focused handle of 0 or more opens EditFiscalYear.
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(DirectCast(e, MouseEventArgs)).Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            Dim ghi As New GridHitInfo()
            ghi = gvYearDefinition.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(DirectCast(e, MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(DirectCast(e, MouseEventArgs)).Y))
            If ghi.InRow Or ghi.InRowCell Then
                If gvYearDefinition.SelectedRowsCount > 0 Then
                    If gvYearDefinition.FocusedRowHandle >= 0 Then
                        EditFiscalYear()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
