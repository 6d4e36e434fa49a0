' Lists records that are currently checked out and a log of past check-outs in two grids, each
' filled from the stored procedure RTNGETCORECORD with a different INTMODE. The fill methods reset
' the shared parameter lists arrParam and arrValue, bind the first result table, apply column
' captions, order and widths, and then enable or disable the print buttons. Check-in starts either
' from the button or from a double-click on a row; it opens a dialog for the FILEID of each
' selected row and removes those rows from the grid when the dialog returns OK. The radio group
' and the show button choose between the full log and a date-range log. Every handler logs
' exceptions and shows them only when show_error is set.
Imports DevExpress
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.Data
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DVCommon

Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Loads the current check-outs into gdCORecord with INTMODE 1 and null RID and dates. arrParam
    ''' and arrValue are parallel lists, so the name at each position must match the value at the
    ''' same position. Both are rebuilt here so that nothing is left over from an earlier query.
    ''' </summary>
    Private Sub Fill_CORecords()
        Try
            Dim dtCoRecords As New DataSet
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("INTMODE")
            arrValue.Add(1)
            arrParam.Add("RID")
            arrValue.Add(DBNull.Value)
            arrParam.Add("STARTDATE")
            arrValue.Add(DBNull.Value)
            arrParam.Add("ENDDATE")
            arrValue.Add(DBNull.Value)
            objDB.storeProcedureDataset("RTNGETCORECORD", dtCoRecords, arrParam, arrValue, Nothing, Nothing)
            ' Only the first table of the result is bound; any further tables the procedure
            ' returns are ignored.
            gdCORecord.DataSource = dtCoRecords.Tables(0)
            gvCORecord.Columns.Item(("CHECKOUTBY")).Visible = False
            ' The row count is read after binding, so it reflects the rows the view shows.
            ' cmdFilterPanel is also toggled by Fill_CORecordsLog, so whichever grid was filled
            ' last decides whether it is visible.
            If gvCORecord.RowCount > 0 Then
                cmdCheckin.Enabled = True
                cmdPrintCheckoutRecords.Enabled = True
                cmdFilterPanel.Visible = True
            Else
                cmdCheckin.Enabled = False
                cmdPrintCheckoutRecords.Enabled = False
                cmdFilterPanel.Visible = False
            End If
            dtCoRecords.Dispose()
            ' Captions, order and widths are applied after binding, because the columns are
            ' created from the bound table and the field-name lookups need them to exist.
            GridColumnSettingsCheckOut()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the check-out log into gdCOlog. Radio index 0 sends INTMODE 2 with no dates. Any other
    ''' index sends INTMODE 4 with the two date editors' values as STARTDATE and ENDDATE.
    ''' cmdShowCheckoutLog_Click checks that both dates are set before calling this in range mode.
    ''' </summary>
    Private Sub Fill_CORecordsLog()
        Try
            Dim dtCoRecords As New DataSet
            arrParam = New ArrayList
            arrValue = New ArrayList
            If rdCheckoutLog.SelectedIndex = 0 Then
                arrParam.Add("INTMODE")
                arrValue.Add(2)
                arrParam.Add("RID")
                arrValue.Add(DBNull.Value)
                arrParam.Add("STARTDATE")
                arrValue.Add(DBNull.Value)
                arrParam.Add("ENDDATE")
                arrValue.Add(DBNull.Value)
            Else
                arrParam.Add("INTMODE")
                arrValue.Add(4)
                arrParam.Add("RID")
                arrValue.Add(DBNull.Value)
                arrParam.Add("STARTDATE")
                arrValue.Add(dtStartDateCheckOutLog.EditValue)
                arrParam.Add("ENDDATE")
                arrValue.Add(dtEndDateCheckOutLog.EditValue)
            End If
            objDB.storeProcedureDataset("RTNGETCORECORD", dtCoRecords, arrParam, arrValue, Nothing, Nothing)
            gdCOlog.DataSource = dtCoRecords.Tables(0)
            gvCOLog.Columns.Item(("CHECKOUTBY")).Visible = False
            dtCoRecords.Dispose()
            GridColumnSettingsCORecordLog()
            ' The count is read from the result table, not the view. So if the procedure returns
            ' no rows, printing is disabled and the filter panel is hidden.
            If dtCoRecords.Tables(0).Rows.Count > 0 Then
                cmdPrintCOLog.Enabled = True
                cmdFilterPanel.Visible = True
            Else
                cmdPrintCOLog.Enabled = False
                cmdFilterPanel.Visible = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same path as a double-click on a row. CheckinRecord checks the user's right and acts on
    ''' every selected row.
    ''' </summary>
    Private Sub cmdCheckin_Click(sender As Object, e As EventArgs) Handles cmdCheckin.Click
        Try
            CheckinRecord()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Draws text in red for every cell except colEMAILREMINDER in rows whose RECORDDUEDATE is
    ''' earlier than Today (overdue). The text stays on one line, and anything too long ends in an ellipsis.
    ''' Setting e.Handled stops the grid from drawing the same text again over it, and rows that
    ''' fail the test keep the grid's normal drawing.
    ''' </summary>
    Private Sub gvCORecord_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvCORecord.CustomDrawCell
        Dim drawBrush As SolidBrush = New SolidBrush(Color.Red)
        Dim layoutRectangle As New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        Dim drawformat As StringFormat
        drawformat = New StringFormat()
        drawformat.FormatFlags = StringFormatFlags.NoWrap
        drawformat.Trimming = StringTrimming.EllipsisCharacter
        Try
            If e.Column.Name <> "colEMAILREMINDER" Then
                ' Today has no time part, so a record due at any time today is not yet overdue.
                ' GetRowCellValue returns Object, so this comparison is late-bound.
                If gvCORecord.GetRowCellValue(e.RowHandle, "RECORDDUEDATE") < Today Then
                    Using editFont As New Font(e.Appearance.Font, FontStyle.Regular)
                        e.Graphics.DrawString(e.DisplayText, editFont, drawBrush, layoutRectangle, drawformat)
                    End Using
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Runs on every path, including cells that are not overdue or not drawn here, so the
            ' brush and format made at the start of each draw call are always released.
            drawBrush.Dispose()
            drawformat.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts a check-in from a left or middle double-click on a data row. Clicks on headers, empty
    ''' space or anything that is not a row are ignored because of the hit-test.
    ''' </summary>
    Private Sub gvCORecord_DoubleClick(sender As Object, e As EventArgs) Handles gvCORecord.DoubleClick
        Try
            ' GetMouseArgs is needed because the DoubleClick event gives plain EventArgs. A
            ' right-button double-click returns at once.
            If (DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Button = Windows.Forms.MouseButtons.Right) Then Return
            Dim hi As GridHitInfo = New GridHitInfo
            hi = Me.gvCORecord.CalcHitInfo(New Point(DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).X, DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Y))
            If (hi.InRow Or hi.InRowCell) Then
                If (Me.gvCORecord.SelectedRowsCount > 0) Then
                    Dim rowHandle As Integer = Me.gvCORecord.FocusedRowHandle
                    ' Negative handles in the grid belong to group or special rows, so only a real
                    ' data row can start a check-in.
                    If rowHandle >= 0 Then
                        ' The check-in covers all selected rows, not only the focused one the user
                        ' double-clicked.
                        CheckinRecord()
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
    ''' Without the RTNRIGHT.CHECKOUTRECORDS right, nothing is collected and the message RT26 is
    ''' shown. Otherwise the FILEID of each selected row is gathered in selection order and passed
    ''' to frmRTNCheckInRecord.
    ''' </summary>
    Private Sub CheckinRecord()
        Dim list As ArrayList
        Try
            If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) Then
                list = New ArrayList
                Dim selectedRows() As Integer = gvCORecord.GetSelectedRows()
                For i As Integer = 0 To selectedRows.Count - 1
                    list.Add(gvCORecord.GetRowCellValue(selectedRows(i), "FILEID"))
                Next
                ' Using disposes the dialog after it closes, so its DialogResult must be read
                ' inside the block.
                Using frm As New frmRTNCheckInRecord(list)
                    frm.ShowDialog()
                    If frm.DialogResult = DialogResult.OK Then
                        ' On OK the checked-in rows are removed from the bound grid without
                        ' querying the database again. Any other result leaves the grid unchanged.
                        gvCORecord.DeleteSelectedRows()
                    End If

                End Using
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' In date-range mode (index 1) a missing start date shows RT56 and a missing end date shows
    ''' RT57, and the log is not loaded. In mode 0 the log loads with no check.
    ''' </summary>
    Private Sub cmdShowCheckoutLog_Click(sender As Object, e As EventArgs) Handles cmdShowCheckoutLog.Click
        Try
            If rdCheckoutLog.SelectedIndex = 1 Then
                If dtStartDateCheckOutLog.EditValue Is Nothing Then
                    XtraMessageBox.Show(Me, Message("RT56"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If dtEndDateCheckOutLog.EditValue Is Nothing Then
                    XtraMessageBox.Show(Me, Message("RT57"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            Fill_CORecordsLog()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdPrintCOLog_Click(sender As Object, e As EventArgs) Handles cmdPrintCOLog.Click
        Try
            ' The grid control is printed with a resource text as the report header. The same call
            ' with a different grid and header is used for the current check-outs.
            Grid_Print(gdCOlog, My.Resources.Report_Header_CheckOutLog, 0)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Private Sub cmdPrintCheckoutRecords_Click(sender As Object, e As EventArgs) Handles cmdPrintCheckoutRecords.Click
        Try
            Grid_Print(gdCORecord, My.Resources.Report_Header_CheckOut, 0)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs after each fill of gdCORecord. A column looked up by a field name the result does not
    ''' contain returns Nothing, so the catch ends the method and the remaining settings are
    ''' skipped.
    ''' </summary>
    Private Sub GridColumnSettingsCheckOut()
        Try
            gvCORecord.Columns(("CHECKOUTDATE")).DisplayFormat.FormatType = FormatType.DateTime
            ' The "g" format shows the general date with short time, following the current
            ' culture.
            gvCORecord.Columns(("CHECKOUTDATE")).DisplayFormat.FormatString = "g"
            ' The newest due dates come first. This sort is set again on every fill.
            gvCORecord.Columns(("RECORDDUEDATE")).SortOrder = ColumnSortOrder.Descending
            ' A VisibleIndex of -1 hides the column while keeping its data in the view, so
            ' CHECKOUTBY and CHECKOUTTO stay readable by code.
            gvCORecord.Columns(("CHECKOUTBY")).VisibleIndex = -1
            gvCORecord.Columns(("CHECKOUTTO")).VisibleIndex = -1

            gvCORecord.Columns.Item(("FILEID")).Caption = My.Resources.Col_RecordID_Cap
            gvCORecord.Columns.Item(("FILENAME")).Caption = My.Resources.Col_Filename_Cap
            gvCORecord.Columns.Item(("CHECKOUTDATE")).Caption = My.Resources.Col_Cap_CheckoutDate
            gvCORecord.Columns.Item(("CHECKOUTBYUSER")).Caption = My.Resources.Col_Cap_CheckoutBy
            gvCORecord.Columns.Item(("RECORDDUEDATE")).Caption = My.Resources.gvCORecord_Col_Cap_RecordDueDate
            gvCORecord.Columns.Item(("CHECKOUTTOUSER")).Caption = My.Resources.Col_Cap_CheckoutTo
            gvCORecord.Columns.Item(("EMAILREMINDER")).Caption = My.Resources.Col_Cap_EmailReminder
            gvCORecord.Columns.Item(("CHECKOUTREASON")).Caption = My.Resources.Col_Cap_CheckOutReason
            gvCORecord.Columns.Item(("CHECKOUTUSERPHONE")).Caption = My.Resources.Col_Cap_Phone
            gvCORecord.Columns.Item(("CHECKOUTUSEREMAIL")).Caption = My.Resources.Col_Cap_Email

            gvCORecord.Columns(("CHECKOUTDATE")).VisibleIndex = 2
            gvCORecord.Columns(("CHECKOUTBYUSER")).VisibleIndex = 3
            gvCORecord.Columns(("RECORDDUEDATE")).VisibleIndex = 4
            gvCORecord.Columns(("CHECKOUTTOUSER")).VisibleIndex = 5
            gvCORecord.Columns(("CHECKOUTREASON")).VisibleIndex = 6
            gvCORecord.Columns(("CHECKOUTUSERPHONE")).VisibleIndex = 7
            gvCORecord.Columns(("CHECKOUTUSEREMAIL")).VisibleIndex = 8
            gvCORecord.Columns(("EMAILREMINDER")).VisibleIndex = 9
            ' Fixing the column on the right keeps EMAILREMINDER in view while the other columns
            ' scroll sideways.
            gvCORecord.Columns("EMAILREMINDER").Fixed = Columns.FixedStyle.Right

            ' EMAILREMINDER's width is set again further down; the later value of 110 is the one
            ' that stays.
            gvCORecord.Columns(("EMAILREMINDER")).Width = 50
            gvCORecord.Columns(("FILENAME")).Width = 200
            gvCORecord.Columns(("CHECKOUTDATE")).Width = 110
            gvCORecord.Columns(("CHECKOUTBYUSER")).Width = 100
            gvCORecord.Columns(("RECORDDUEDATE")).Width = 120
            gvCORecord.Columns(("CHECKOUTTOUSER")).Width = 100
            gvCORecord.Columns(("EMAILREMINDER")).Width = 110
            gvCORecord.Columns(("CHECKOUTREASON")).Width = 200
            gvCORecord.Columns(("CHECKOUTUSERPHONE")).Width = 100
            gvCORecord.Columns(("CHECKOUTUSEREMAIL")).Width = 150
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same layout as the current check-out grid. It adds the check-in date, the check-in
    ''' user and the CHECCKINNOTES column, and hides CHECKINBY as well. The field names must match
    ''' the columns the procedure returns in both INTMODE 2 and INTMODE 4.
    ''' </summary>
    Private Sub GridColumnSettingsCORecordLog()
        Try
            gvCOLog.Columns(("CHECKOUTDATE")).DisplayFormat.FormatType = FormatType.DateTime
            gvCOLog.Columns(("CHECKOUTDATE")).DisplayFormat.FormatString = "g"
            gvCOLog.Columns(("CHECKINDATE")).DisplayFormat.FormatType = FormatType.DateTime
            gvCOLog.Columns(("CHECKINDATE")).DisplayFormat.FormatString = "g"
            gvCOLog.Columns(("RECORDDUEDATE")).SortOrder = ColumnSortOrder.Descending
            gvCOLog.Columns(("CHECKOUTBY")).VisibleIndex = -1
            gvCOLog.Columns(("CHECKOUTTO")).VisibleIndex = -1
            gvCOLog.Columns(("CHECKINBY")).VisibleIndex = -1

            gvCOLog.Columns.Item(("FILEID")).Caption = My.Resources.Col_RecordID_Cap
            gvCOLog.Columns.Item(("FILENAME")).Caption = My.Resources.Col_Filename_Cap
            gvCOLog.Columns.Item(("CHECKOUTDATE")).Caption = My.Resources.Col_Cap_CheckoutDate
            gvCOLog.Columns.Item(("CHECKOUTBYUSER")).Caption = My.Resources.Col_Cap_CheckoutBy
            gvCOLog.Columns.Item(("RECORDDUEDATE")).Caption = My.Resources.gvCORecord_Col_Cap_RecordDueDate
            gvCOLog.Columns.Item(("CHECKOUTTOUSER")).Caption = My.Resources.Col_Cap_CheckoutTo
            gvCOLog.Columns.Item(("EMAILREMINDER")).Caption = My.Resources.Col_Cap_EmailReminder
            gvCOLog.Columns.Item(("CHECKOUTREASON")).Caption = My.Resources.Col_Cap_CheckOutReason
            gvCOLog.Columns.Item(("CHECKINBYUSER")).Caption = My.Resources.Col_Cap_CheckInUser
            gvCOLog.Columns.Item(("CHECKINDATE")).Caption = My.Resources.Col_Cap_CheckInDate
            gvCOLog.Columns.Item(("CHECCKINNOTES")).Caption = My.Resources.Col_Cap_CheckinNotes

            gvCOLog.Columns(("CHECKOUTDATE")).VisibleIndex = 2
            gvCOLog.Columns(("CHECKOUTBYUSER")).VisibleIndex = 3
            gvCOLog.Columns(("RECORDDUEDATE")).VisibleIndex = 4
            gvCOLog.Columns(("CHECKOUTTOUSER")).VisibleIndex = 5
            gvCOLog.Columns(("CHECKOUTREASON")).VisibleIndex = 6
            gvCOLog.Columns(("CHECKINDATE")).VisibleIndex = 7
            gvCOLog.Columns(("CHECKINBYUSER")).VisibleIndex = 8
            gvCOLog.Columns(("CHECCKINNOTES")).VisibleIndex = 9
            ' EMAILREMINDER moves to index 10 here, after the three check-in columns at indexes 7
            ' to 9.
            gvCOLog.Columns(("EMAILREMINDER")).VisibleIndex = 10
            gvCOLog.Columns("EMAILREMINDER").Fixed = Columns.FixedStyle.Right

            gvCOLog.Columns(("FILENAME")).Width = 200
            gvCOLog.Columns(("EMAILREMINDER")).Width = 50
            gvCOLog.Columns(("CHECKOUTDATE")).Width = 130
            gvCOLog.Columns(("CHECKOUTBYUSER")).Width = 100
            gvCOLog.Columns(("RECORDDUEDATE")).Width = 100
            gvCOLog.Columns(("CHECKOUTTOUSER")).Width = 100
            gvCOLog.Columns(("EMAILREMINDER")).Width = 110
            gvCOLog.Columns(("CHECKOUTREASON")).Width = 200
            gvCOLog.Columns(("CHECKINDATE")).Width = 100
            gvCOLog.Columns(("CHECKINBYUSER")).Width = 110
            gvCOLog.Columns(("CHECCKINNOTES")).Width = 200
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Choosing index 0 disables the date editors and reloads the full log at once. Choosing index
    ''' 1 only enables the editors, so the range log loads when the show button is clicked. Any
    ''' other index changes nothing.
    ''' </summary>
    Private Sub rdCheckoutLog_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdCheckoutLog.SelectedIndexChanged
        Try
            If rdCheckoutLog.SelectedIndex = 0 Then
                dtStartDateCheckOutLog.Enabled = False
                dtEndDateCheckOutLog.Enabled = False
                Fill_CORecordsLog()
            ElseIf rdCheckoutLog.SelectedIndex = 1 Then
                dtStartDateCheckOutLog.Enabled = True
                dtEndDateCheckOutLog.Enabled = True

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
