' Handles the record management form's navigation-bar clicks, its record log grid and its record
' search grid. Navigation handlers switch the tab control to the page index stored in a nav item's
' Tag, reload the matching log and set the header caption. On the search grid, the focused row
' drives a single check-out/check-in button: the row's CHECKOUTUSER value is copied into the
' button's Tag, and the click handler reads that Tag to choose a dialog, then rewrites the
' selected rows and the Tag itself. Every handler catches exceptions and writes them to the log,
' and shows them only when show_error is True.
Imports DBOperation
Imports DVCommon
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraNavBar

Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

#Region " NavBar Action "

    Private Sub nbiAuditlogCircu_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiAuditlogCircu.LinkClicked
        Try
            ' Clearing both the data source and the column collection lets the grid build fresh
            ' columns from whatever table Fill_CORecordsLog binds, instead of keeping columns from
            ' an earlier load. The radio group returns to its first option before the reload.
            gdCOlog.DataSource = Nothing
            gvCOLog.Columns.Clear()
            rdCheckoutLog.SelectedIndex = 0
            ' The page index is kept in the nav item's Tag. A Tag that cannot convert to Int32
            ' throws here, and the log is then not loaded.
            tcRecordMgmt.SelectedTabPageIndex = CType(nbiAuditlogCircu.Tag, Int32)

            Fill_CORecordsLog()

            lblHeaderValue.Text = My.Resources.Header_Cap_Circulation_Audit

        Catch ex As Exception
            ' The error is always written to the log. The full exception text reaches the user
            ' only when show_error is True.
            WriteLog(ex.ToString)
            If show_error = True Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub nbiAuditLogDispo_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiAuditLogDispo.LinkClicked
        Try
            ' Follows the same reset, tab switch and reload sequence as the circulation audit
            ' handler, but for the batch log grid and Fill_BatchLog.
            gdBatchLog.DataSource = Nothing
            gvBatchLog.Columns.Clear()
            rdBatchLog.SelectedIndex = 0
            tcRecordMgmt.SelectedTabPageIndex = CType(nbiAuditLogDispo.Tag, Int32)
            Fill_BatchLog()

            lblHeaderValue.Text = My.Resources.Header_Cap_Disposition_Audit
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub nbiCheckinOut_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiCheckinOut.LinkClicked
        Try
            cmdFilterPanel.Visible = False

            ' The page index comes from nbiNewRecord's Tag, not from this item's own Tag, so this
            ' link opens the same tab as the new-record link.
            tcRecordMgmt.SelectedTabPageIndex = CType(nbiNewRecord.Tag, Int32)
            lblHeaderValue.Text = My.Resources.Header_Cap_Record_Details
            ' Without the check-out right, only the RT26 warning appears and no dialog opens. The
            ' header is still cleared below.
            If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) = False Then
                XtraMessageBox.Show(Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim newrecordform As New frmRTNNewRecord("S", 4, True, "", 2, Nothing, 0, Nothing, False)

                ' The dialog is modal, and it is disposed explicitly because a form shown with
                ' ShowDialog is not disposed when it closes.
                newrecordform.ShowDialog()
                newrecordform.Dispose()
            End If

            ' This runs only after the dialog or warning closes, so the caption set above is
            ' visible only while the dialog is open.
            lblHeaderValue.Text = ""

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Record Log "

    Private Sub Fill_RecordLog()
        Try
            Dim dstemp As New DataSet
            arrParam = New ArrayList
            arrValue = New ArrayList
            ' Names and values travel in two parallel ArrayLists that are matched by position, so
            ' every Add to arrParam needs a matching Add to arrValue in the same order. Option 0
            ' sends INIT 1 with both dates as DBNull, and any other option sends INIT 2 with the
            ' two picker values.
            If rdDateRangeRecordLog.SelectedIndex = 0 Then
                arrParam.Add("INIT")
                arrValue.Add(1)
                arrParam.Add("STARTDATE")
                arrValue.Add(DBNull.Value)
                arrParam.Add("ENDDATE")
                arrValue.Add(DBNull.Value)
            Else
                arrParam.Add("INIT")
                arrValue.Add(2)
                arrParam.Add("STARTDATE")
                ' The start date passes the editor's raw EditValue, which is Nothing when the
                ' editor is empty. The end date passes the DateTime property, which always yields
                ' a DateTime.
                arrValue.Add(dtStartDateRecordLog.EditValue)
                arrParam.Add("ENDDATE")
                arrValue.Add(dtEndDateRecordLog.DateTime)
            End If

            objDB.storeProcedureDataset("RTNGETRECORDLOG", dstemp, arrParam, arrValue, Nothing, Nothing)

            ' The grid binds to the first returned table and creates its columns from that table's
            ' field names. GridColumnSettingsRecordLog then looks those columns up by name.
            gdRecordLog.DataSource = dstemp.Tables(0)

            dstemp.Dispose()

            ' Formating the Record log columns
            GridColumnSettingsRecordLog()

            ' Printing and the filter panel are enabled only when the log has at least one row. An
            ' empty result disables printing and hides the panel.
            If dstemp.Tables(0).Rows.Count > 0 Then
                cmdPrintRecordLog.Enabled = True
                cmdFilterPanel.Visible = True
            Else
                cmdPrintRecordLog.Enabled = False
                cmdFilterPanel.Visible = False
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ' Format the record log grid
    Private Sub GridColumnSettingsRecordLog()
        Try
            ' "g" is the .NET general short date-and-time pattern in the current culture. The
            ' descending sort puts the newest event first.
            gvRecordLog.Columns.Item("EVENTTIME").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            gvRecordLog.Columns.Item("EVENTTIME").DisplayFormat.FormatString = "g"
            gvRecordLog.Columns.Item("EVENTTIME").SortOrder = DevExpress.Data.ColumnSortOrder.Descending

            ' If any named column is missing from the returned table, the lookup fails, the
            ' settings after it are skipped and the error is logged.
            gvRecordLog.Columns.Item("FILENAME").Caption = My.Resources.Col_Filename_Cap
            gvRecordLog.Columns.Item("USERNAME").Caption = My.Resources.Col_User_Cap
            gvRecordLog.Columns.Item("EVENT").Caption = My.Resources.Col_Event_Cap
            gvRecordLog.Columns.Item("EVENTTIME").Caption = My.Resources.Col_EventTime_Cap
            gvRecordLog.Columns.Item("FILEPATH").Caption = My.Resources.Col_NamePath_Cap
            gvRecordLog.Columns.Item("FILEID").Caption = My.Resources.Col_RecordID_Cap

            gvRecordLog.Columns.Item("FILEID").Width = 100
            gvRecordLog.Columns.Item("FILENAME").Width = 200
            gvRecordLog.Columns.Item("USERNAME").Width = 100
            gvRecordLog.Columns.Item("EVENTTIME").Width = 120
            gvRecordLog.Columns.Item("EVENT").Width = 250
            gvRecordLog.Columns.Item("FILEPATH").Width = 300
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Search Record "

    Private Sub cmdCOCIRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCOCIRecord.Click
        Try
            Dim introws() As Integer
            Dim strfileid As New ArrayList
            ' The action comes from the button's Tag, which gvRecordsSearch_FocusedRowChanged
            ' copies from the focused row's CHECKOUTUSER. That action is then applied to every
            ' selected row, whatever each row's own value is. Tag 2 opens check-out, Tag 0 opens
            ' check-in, and any other value does nothing.
            If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) = False Then
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            If cmdCOCIRecord.Tag = 2 Then
                ' The FILEIDs of the selected rows are collected in the order of the selected
                ' handles, and this list is passed to the dialog.
                introws = gvRecordsSearch.GetSelectedRows
                For i As Integer = 0 To introws.Count - 1
                    strfileid.Add(gvRecordsSearch.GetRowCellValue(introws(i), "FILEID"))
                Next

                Using frmcheckout As New frmRTNCheckoutRecord(strfileid)
                    frmcheckout.ShowDialog()
                    ' Only an OK result changes the grid. For example, two selected rows with
                    ' CHECKOUTUSER 2 both become 0 with ICON 0, and the button switches to the
                    ' check-in caption with Tag 0. This matches what the focus handler would set
                    ' for those rows, so the grid is updated in place without a reload.
                    If frmcheckout.DialogResult = DialogResult.OK Then
                        For i As Integer = 0 To introws.Count - 1
                            gvRecordsSearch.SetRowCellValue(introws(i), "CHECKOUTUSER", 0)
                            gvRecordsSearch.SetRowCellValue(introws(i), "ICON", 0)
                        Next
                        cmdCOCIRecord.Text = My.Resources.Cmd_Cap_CaheckIn
                        cmdCOCIRecord.Tag = 0
                    End If
                End Using
            ElseIf cmdCOCIRecord.Tag = 0 Then
                introws = gvRecordsSearch.GetSelectedRows

                For i As Integer = 0 To introws.Count - 1
                    strfileid.Add(gvRecordsSearch.GetRowCellValue(introws(i), "FILEID"))
                Next
                ' Mirrors the check-out branch, but this dialog is not wrapped in Using, so it is
                ' disposed explicitly after its result has been read.
                Dim frmcheckin As New frmRTNCheckInRecord(strfileid)
                frmcheckin.ShowDialog()
                If frmcheckin.DialogResult = DialogResult.OK Then
                    For i As Integer = 0 To introws.Count - 1
                        ' After check-in, the rows get 2, the same value as the button Tag.
                        gvRecordsSearch.SetRowCellValue(introws(i), "CHECKOUTUSER", 2)
                        gvRecordsSearch.SetRowCellValue(introws(i), "ICON", 1)
                    Next
                    cmdCOCIRecord.Text = My.Resources.Cmd_Cap_CheckOut
                    cmdCOCIRecord.Tag = 2
                End If
                frmcheckin.Dispose()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub gvRecordsSearch_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvRecordsSearch.FocusedRowChanged
        Try
            ' Rows with DOCUMENTTYPE 2 disable the button and return before the Tag is updated, so
            ' the Tag keeps the previous row's value while the button is disabled.
            If gvRecordsSearch.GetFocusedRowCellValue("DOCUMENTTYPE") = 2 Then
                cmdCOCIRecord.Enabled = False
                Return
            End If
            cmdCOCIRecord.Tag = gvRecordsSearch.GetFocusedRowCellValue("CHECKOUTUSER")
            cmdCOCIRecord.Enabled = True

            ' A CHECKOUTUSER other than 0 or 2 leaves the caption unchanged, and the click handler
            ' then takes neither branch.
            If cmdCOCIRecord.Tag = 0 Then
                cmdCOCIRecord.Text = My.Resources.Cmd_Cap_CaheckIn
            ElseIf cmdCOCIRecord.Tag = 2 Then
                cmdCOCIRecord.Text = My.Resources.Cmd_Cap_CheckOut
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdEditRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditRecord.Click
        Try
            ViewRecord()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub gvRecordsSearch_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gvRecordsSearch.DoubleClick
        Try
            ' Right-button double clicks are ignored. The hit test converts the click position
            ' into a grid location, so a double click opens a record only when it lands on a row
            ' or a row cell.
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            Dim hit As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            hit = gvRecordsSearch.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Y))

            If hit.InRow Or hit.InRowCell Then
                If gvRecordsSearch.SelectedRowsCount > 0 Then
                    ' In DevExpress grids, negative row handles denote group rows and other
                    ' special rows, so only data rows open the record form.
                    If gvRecordsSearch.FocusedRowHandle >= 0 Then
                        ViewRecord()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmRTNNewRecord on the focused row and also passes the whole result table, the focused
    ''' handle and the FILEID list. A tab Tag of "SR" passes 0 as the second argument, a Tag of 50
    ''' passes 3, and any other Tag opens nothing.
    ''' </summary>
    Private Sub ViewRecord()
        Try
            Dim dttResultrecord As DataTable
            Dim strfileid As New ArrayList
            dttResultrecord = DirectCast(gdRecordsSearch.DataSource, DataTable)
            ' FILEIDs are read by row handle from 0 to the table's row count minus 1, so the list
            ' follows the grid's current row order rather than the DataTable's row order.
            For i As Integer = 0 To dttResultrecord.Rows.Count - 1
                strfileid.Add(gvRecordsSearch.GetRowCellValue(i, "FILEID"))
            Next
            If tpSearchRecords.Tag = "SR" Then
                Dim editrecordform As New frmRTNNewRecord("S", 0, True, gvRecordsSearch.GetFocusedRowCellValue("FILEID"), 2, dttResultrecord, gvRecordsSearch.FocusedRowHandle, strfileid, False)
                editrecordform.ShowDialog()
                editrecordform.Dispose()
            ElseIf tpSearchRecords.Tag = 50 Then
                Dim editrecordform As New frmRTNNewRecord("S", 3, True, gvRecordsSearch.GetFocusedRowCellValue("FILEID"), 2, dttResultrecord, gvRecordsSearch.FocusedRowHandle, strfileid, False)
                editrecordform.ShowDialog()
                editrecordform.Dispose()
            End If

            strfileid.Clear()
            strfileid = Nothing

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub GridColumnSettingsSearch()
        Try
            ' VisibleIndex -1 hides a column but keeps its values readable by code. For example,
            ' DOCUMENTTYPE and CHECKOUTUSER stay hidden yet are read by the focus and click
            ' handlers.
            gvRecordsSearch.Columns.Item("HOLDID").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("SERIESID").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("FOLDERID").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("DOCUMENTTYPE").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("SERIESDESC").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("BASEDATELABEL").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("HOLDREASON").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("DOCUMENTEXTENSION").VisibleIndex = -1


            gvRecordsSearch.Columns.Item("SERIESID").VisibleIndex = -1
            gvRecordsSearch.Columns.Item("CHECKOUTBY").VisibleIndex = -1

            gvRecordsSearch.Columns.Item("CHECKOUTUSER").VisibleIndex = -1


            ' An index of 50 is larger than the number of columns, so NAMEPATH moves to the last
            ' visible position.
            gvRecordsSearch.Columns.Item("NAMEPATH").VisibleIndex = 50

            gvRecordsSearch.Columns.Item("FILEID").Caption = My.Resources.Col_RecordID_Cap
            gvRecordsSearch.Columns.Item("FILENAME").Caption = My.Resources.Col_Filename_Cap
            gvRecordsSearch.Columns.Item("FILEDESC").Caption = My.Resources.Col_Desc_Cap
            gvRecordsSearch.Columns.Item("YEARLABEL").Caption = My.Resources.Col_Duration_Cap
            gvRecordsSearch.Columns.Item("NAMEPATH").Caption = My.Resources.Col_NamePath_Cap
            gvRecordsSearch.Columns.Item("SERIESTITLE").Caption = My.Resources.Col_Record_Series
            gvRecordsSearch.Columns.Item("BASEDATE").Caption = My.Resources.Col_BaseDate_Cap
            gvRecordsSearch.Columns.Item("DISPOSITIONDATE").Caption = My.Resources.Col_DisposeDate_Cap
            gvRecordsSearch.Columns.Item("VOLUME").Caption = My.Resources.Col_Volume_Cap
            gvRecordsSearch.Columns.Item("HOLDTYPENAME").Caption = My.Resources.Col_HoldType

            ' ICON is pinned to the left and shown through repImageCombo, so the ICON values 0 and
            ' 1 written by the check-in/out handler appear as that editor displays them. Its width
            ' is fixed, and filtering on it is turned off.
            gvRecordsSearch.Columns.Item("ICON").Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
            gdRecordsSearch.RepositoryItems.Add(repImageCombo)
            gvRecordsSearch.Columns.Item("ICON").ColumnEdit = repImageCombo
            gvRecordsSearch.Columns.Item("ICON").VisibleIndex = 0
            gvRecordsSearch.Columns.Item("ICON").Caption = " "
            gvRecordsSearch.Columns.Item("ICON").Width = 10
            gvRecordsSearch.Columns.Item("ICON").OptionsColumn.AllowSize = False
            gvRecordsSearch.Columns.Item("ICON").OptionsFilter.AllowFilter = False

            gvRecordsSearch.Columns.Item("FILENAME").Width = 150
            gvRecordsSearch.Columns.Item("FILEDESC").Width = 150
            gvRecordsSearch.Columns.Item("SERIESTITLE").Width = 150
            gvRecordsSearch.Columns.Item("YEARLABEL").Width = 120
            gvRecordsSearch.Columns.Item("NAMEPATH").Width = 200
            gvRecordsSearch.Columns.Item("DISPOSITIONDATE").Width = 90
            gvRecordsSearch.Columns.Item("VOLUME").Width = 60
            gvRecordsSearch.Columns.Item("HOLDTYPENAME").Width = 100

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

End Class
