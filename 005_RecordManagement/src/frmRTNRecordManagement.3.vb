' Drives the record-management form's navigation bar. Each link handler switches the shared tab
' control to the page whose index is stored in the link's Tag, loads that page through a Fill_
' routine, and sets the header label. Several handlers first check RTNAppRight and show the RT26
' warning if it fails. New records go through an Openvault picker and then frmRTNNewRecord.
' Searching and batch creation share one tab and grid, and both load it through Fill_Records using
' query strings taken from a criteria dialog. Every handler catches its exceptions, writes them to
' WriteLog, and shows them only when show_error is True.
Imports DVCommon
Imports OpenVault
Imports System.IO
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraRichEdit
Imports System.Data.SqlClient
Imports DevExpress.XtraRichEdit.API
Imports DevExpress.XtraGrid.Views.Base
Imports CustomFieldsControl
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar

Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Re-centres the group box of the visible tab inside its panel whenever the form resizes. For
    ''' example, a panel 800 wide holding a group 400 wide gives X = (800 - 400) / 2 = 200. The /
    ''' operator yields a Double that is implicitly narrowed for Point, and a group larger than its
    ''' panel gets a negative coordinate.
    ''' </summary>
    Private Sub frmRTNRecordManagement_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Selection is by the page's Tag string, not its index, so tabs tagged with anything
            ' other than these five codes are left where they are. The search tab's Tag can be
            ' overwritten by nbiCreateBatch_LinkClicked.
            Select Case tcRecordMgmt.SelectedTabPage.Tag
                Case "FY"
                    grpFiscalYear.Location = New Point(((pnlFiscalYear.Width - grpFiscalYear.Width) / 2), ((pnlFiscalYear.Height - grpFiscalYear.Height) / 2))
                Case "CF"
                    grpCustomFields.Location = New Point(((pnlCustomFields.Width - grpCustomFields.Width) / 2), ((pnlCustomFields.Height - grpCustomFields.Height) / 2))
                Case "HT"
                    grpHoldType.Location = New Point(((pnlHoldType.Width - grpHoldType.Width) / 2), ((pnlHoldType.Height - grpHoldType.Height) / 2))
                Case "SC"
                    grpSecurity.Location = New Point(((pnlSecurity.Width - grpSecurity.Width) / 2), ((pnlSecurity.Height - grpSecurity.Height) / 2))
                Case "CL"
                    grpCirculation.Location = New Point(((pnlCirculation.Width - grpCirculation.Width) / 2), ((pnlCirculation.Height - grpCirculation.Height) / 2))
            End Select
        Catch Ex As Exception
            ' Errors are always logged, and the text is shown only when show_error is set. Some
            ' handlers here use MessageBox and others XtraMessageBox for that display.
            WriteLog(Ex.ToString)
            If show_error = True Then MessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiNewRecord_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiNewRecord.LinkClicked
        Try
            ' The general create right is checked before any dialog opens. A second, folder-level
            ' right is checked after the user picks a location.
            If RTNAppRight(RTNRIGHT.CREATERECORDS) = True Then
                tcRecordMgmt.SelectedTabPageIndex = nbiNewRecord.Tag
                lblHeaderValue.Text = My.Resources.Header_Cap_New_Record
                cmdFilterPanel.Visible = False
                ' frmOpVault is a form-level field, so the picker instance is still reachable
                ' after ShowDialog returns.
                frmOpVault = New frmOpenvault(strUserId, "SCAN", "", False, "*.msg", "DV", False, intCallRention)
                If frmOpVault.ShowDialog() = DialogResult.OK Then
                    ' Only the first selected entry is used. The folder name is the last
                    ' backslash-separated segment of its ID path, e.g. "\12\34" gives "34". With
                    ' no backslash, LastIndexOf returns -1 and the whole string is kept.
                    Dim strFolderName As String = CStr(frmOpVault.arrIDPath(0))
                    strFolderName = strFolderName.Substring(strFolderName.LastIndexOf("\") + 1)
                    ' A missing folder shows RT68 and a folder without the NEWFILE right shows
                    ' RT26, so the user can tell the two failures apart.
                    If IsFileFolderExist(strFolderName) = True Then
                        If FileFolderRight(strFolderName, ModRecordMgmt.RIGHT.NEWFILE, Nothing) = True Then
                            ' Drops everything up to and including the first backslash of the
                            ' display path, e.g. "Root\Sub\Doc" becomes "Sub\Doc".
                            Dim strfilepath As String = frmOpVault.arrNamePath(0).ToString.Substring(frmOpVault.arrNamePath(0).ToString.IndexOf("\") + 1)
                            Dim strDocId As String = frmOpVault.arrIDPath(0).ToString()
                            ' A leading backslash is stripped before Path.GetFileName takes the
                            ' last segment of the ID path as the document identifier.
                            If strDocId.StartsWith("\") Then
                                strDocId = strDocId.Substring(1, strDocId.Length - 1)
                            End If
                            ' The picker is released before the modal new-record dialog opens.
                            frmOpVault.Dispose()
                            Dim frmRTNNewRecordView As New frmRTNNewRecord(True, Path.GetFileName(strDocId.ToString()), strfilepath)
                            frmRTNNewRecordView.ShowDialog()
                            frmRTNNewRecordView.Dispose()
                        Else
                            XtraMessageBox.Show(Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Else
                        XtraMessageBox.Show(Message("RT68"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
                ' This runs on every outcome of the picker, including cancel and both refusal
                ' messages, so the instance is always disposed by the end of the handler.
                frmOpVault.Dispose()
                ' Clearing the header leaves no "new record" caption once the flow ends.
                lblHeaderValue.Text = ""
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiSearchEdit_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiSearchEdit.LinkClicked
        Try
            ' Both data and columns are cleared so that the result layout from an earlier search
            ' or batch run cannot carry over into this one.
            gdRecordsSearch.DataSource = Nothing
            gvRecordsSearch.Columns.Clear()
            lblHeaderValue.Text = My.Resources.Header_Cap_Search_Records
            tcRecordMgmt.SelectedTabPageIndex = nbiSearchEdit.Tag
            ' The search tab is shared with batch creation. These two lines decide which action
            ' button the tab shows.
            cmdCOCIRecord.Visible = True
            cmdCreateBatch.Visible = False
            Dim frmRTNSearchRecordView As New frmRTNSearchRecords
            frmRTNSearchRecordView.ShowDialog()
            If frmRTNSearchRecordView.DialogResult = Windows.Forms.DialogResult.OK Then
                ' The tab index and both query strings from the dialog are passed on. The dialog
                ' is still alive here because it is only disposed further down.
                Fill_Records(nbiSearchEdit.Tag, frmRTNSearchRecordView.getUqerString, frmRTNSearchRecordView.getUqerStringTemp)
                ' An empty result disables edit and print and hides the filter panel. Otherwise
                ' the controls are enabled and the first column is set to sort by value.
                If gvRecordsSearch.RowCount = 0 Then
                    cmdEditRecord.Enabled = False
                    cmdPrintSearchRecord.Enabled = False
                    cmdFilterPanel.Visible = False
                Else
                    cmdEditRecord.Enabled = True
                    cmdPrintSearchRecord.Enabled = True
                    cmdFilterPanel.Visible = True
                    gvRecordsSearch.Columns(0).SortMode = ColumnSortMode.Value
                End If
                lblHeaderValue.Text = My.Resources.Header_Cap_Search_Records
            Else
                ' On cancel, cmdCOCIRecord is disabled along with the others. The OK path above
                ' makes it visible but never changes its Enabled state.
                cmdCOCIRecord.Enabled = False
                cmdEditRecord.Enabled = False
                cmdPrintSearchRecord.Enabled = False
                lblHeaderValue.Text = ""
            End If
            frmRTNSearchRecordView.Dispose()
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiCreateBatch_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiCreateBatch.LinkClicked
        Try
            If RTNAppRight(RTNRIGHT.CREATEBATCH) = True Then
                gdRecordsSearch.DataSource = Nothing
                gvRecordsSearch.Columns.Clear()
                lblHeaderValue.Text = My.Resources.Header_Cap_Create_Batch
                ' This reuses the search tab's index, then overwrites that page's Tag with the
                ' batch link's Tag. The Resize handler and any other Tag readers see the batch tag
                ' from now on, and nothing in this handler restores it.
                tcRecordMgmt.SelectedTabPageIndex = nbiSearchEdit.Tag
                tcRecordMgmt.SelectedTabPage.Tag = nbiCreateBatch.Tag
                cmdCreateBatch.Visible = True
                ' Puts the batch button in the COCI button's slot and brings it in front so that
                ' it covers that button.
                cmdCreateBatch.Location = cmdCOCIRecord.Location
                cmdCreateBatch.BringToFront()
                Dim frmRTNBatchCriteriaView As New frmRTNBatchCriteria
                frmRTNBatchCriteriaView.ShowDialog()
                If frmRTNBatchCriteriaView.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' The query and the criteria below go into form-level fields, so they outlive
                    ' the dialog disposed at the end of this branch. Only the temporary query is
                    ' kept in a local.
                    strCreateBatchquery = frmRTNBatchCriteriaView.getUqerString
                    Dim strCreateBatchquerytemp As String = frmRTNBatchCriteriaView.getUqerStringTemp
                    dtBatchStartDate = frmRTNBatchCriteriaView.getStartDate
                    dtBatchEndDate = frmRTNBatchCriteriaView.getEndDate
                    strBatchType = frmRTNBatchCriteriaView.getBatchType
                    StrRecordSeries = frmRTNBatchCriteriaView.getRecordSeries
                    strCriteria = frmRTNBatchCriteriaView.getCriteria
                    ' Unlike the search handler, this passes nbiCreateBatch.Tag, so Fill_Records
                    ' receives the batch tag rather than the search tab's tag.
                    Fill_Records(nbiCreateBatch.Tag, strCreateBatchquery, strCreateBatchquerytemp)
                    ' An empty result or a cancelled dialog disables every action button,
                    ' including cmdCreateBatch, so a batch cannot be built from an empty or
                    ' abandoned grid.
                    If gvRecordsSearch.RowCount = 0 Then
                        cmdCreateBatch.Enabled = False
                        cmdCOCIRecord.Enabled = False
                        cmdEditRecord.Enabled = False
                        cmdPrintSearchRecord.Enabled = False
                        cmdFilterPanel.Visible = False
                    Else
                        cmdCreateBatch.Enabled = True
                        cmdEditRecord.Enabled = True
                        cmdPrintSearchRecord.Enabled = True
                        cmdFilterPanel.Visible = True
                    End If
                Else
                    lblHeaderValue.Text = ""
                    cmdCreateBatch.Enabled = False
                    cmdCOCIRecord.Enabled = False
                    cmdEditRecord.Enabled = False
                    cmdPrintSearchRecord.Enabled = False
                End If
                frmRTNBatchCriteriaView.Dispose()
            Else
                ' The CREATEBATCH right gates this flow and the four batch-list views below.
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then MessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiAuditLogRecord_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiAuditLogRecord.LinkClicked
        Try
            gdRecordLog.DataSource = Nothing
            gvRecordLog.Columns.Clear()
            ' The date-range selector is reset to its first option before Fill_RecordLog runs, so
            ' the log always opens with that range and not with the previous choice.
            rdDateRangeRecordLog.SelectedIndex = 0
            tcRecordMgmt.SelectedTabPageIndex = nbiAuditLogRecord.Tag
            Fill_RecordLog()
            lblHeaderValue.Text = My.Resources.Report_Header_RecordLog
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiCustomFields_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiCustomFields.LinkClicked
        Try
            tcRecordMgmt.SelectedTabPageIndex = nbiCustomFields.Tag
            cmdFilterPanel.Visible = False
            ' The group is centred before its data is loaded, because the Resize handler only
            ' re-centres it on a later resize.
            grpCustomFields.Location = New Point(((pnlCustomFields.Width - grpCustomFields.Width) / 2), ((pnlCustomFields.Height - grpCustomFields.Height) / 2))
            FillCustomFields()
            lblHeaderValue.Text = My.Resources.Header_Cap_Custom_Fileds
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try

    End Sub

    Private Sub nbiFicalYear_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiFicalYear.LinkClicked
        Try
            tcRecordMgmt.SelectedTabPageIndex = nbiFicalYear.Tag
            cmdFilterPanel.Visible = False
            grpFiscalYear.Location = New Point(((pnlFiscalYear.Width - grpFiscalYear.Width) / 2), ((pnlFiscalYear.Height - grpFiscalYear.Height) / 2))
            Fill_FiscalYear()
            lblHeaderValue.Text = My.Resources.Header_Cap_Fiscal_Year
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiHoldType_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiHoldType.LinkClicked
        Try
            tcRecordMgmt.SelectedTabPageIndex = nbiHoldType.Tag
            cmdFilterPanel.Visible = False
            grpHoldType.Location = New Point(((pnlHoldType.Width - grpHoldType.Width) / 2), ((pnlHoldType.Height - grpHoldType.Height) / 2))
            Fill_HoldType()
            lblHeaderValue.Text = My.Resources.Header_Cap_Hold_Types
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiSettings_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiSettings.LinkClicked
        Try
            tcRecordMgmt.SelectedTabPageIndex = nbiSettings.Tag
            cmdFilterPanel.Visible = False
            grpCirculation.Location = New Point(((pnlCirculation.Width - grpCirculation.Width) / 2), ((pnlCirculation.Height - grpCirculation.Height) / 2))
            ' The users are loaded first and then displayed, and the display step is called only
            ' after the fill.
            Fill_RTNCOUsers()
            Disply_RTNCOUsers()
            lblHeaderValue.Text = My.Resources.Header_Cap_Circulation_Settings
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiRecordSeriesViewEdit_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiRecordSeriesViewEdit.LinkClicked
        Try
            cmdFilterPanel.Visible = False
            tcRecordMgmt.SelectedTabPageIndex = nbiRecordSeriesViewEdit.Tag
            ' No group is centred here, and the tab has no matching case in the Resize handler.
            Fill_RecordSeries()
            lblHeaderValue.Text = My.Resources.Header_Cap_Retention_Schedules
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiRTNSecurity_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiRTNSecurity.LinkClicked
        Try
            cmdFilterPanel.Visible = False
            tcRecordMgmt.SelectedTabPageIndex = nbiRTNSecurity.Tag
            ' Unlike the batch and record-creation links, the security settings page is opened
            ' without any RTNAppRight check.
            grpSecurity.Location = New Point(((pnlSecurity.Width - grpSecurity.Width) / 2), ((pnlSecurity.Height - grpSecurity.Height) / 2))
            Fill_RTNSecurity()
            lblHeaderValue.Text = My.Resources.Header_Cap_Security_Settings
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiOpenBatch_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiOpenBatch.LinkClicked
        Try
            If RTNAppRight(RTNRIGHT.CREATEBATCH) = True Then
                tcRecordMgmt.SelectedTabPageIndex = nbiOpenBatch.Tag
                ' Each batch view passes its own numeric code to Fill_ViewBatch together with its
                ' own grid view and grid control. The four handlers use the codes 1, 2, 3 and 5.
                Fill_ViewBatch(1, gvOpenBatch, gdOpenBatch)
                lblHeaderValue.Text = My.Resources.Header_Cap_Open_Batches
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiApprovedBatch_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiApprovedBatch.LinkClicked
        Try
            If RTNAppRight(RTNRIGHT.CREATEBATCH) = True Then
                tcRecordMgmt.SelectedTabPageIndex = nbiApprovedBatch.Tag
                ' Same flow as the open-batch view, with code 2 and the approved-batch grid pair.
                Fill_ViewBatch(2, gvApprovedBatch, gdApprovedBatch)
                lblHeaderValue.Text = My.Resources.Header_Cap_Approved_Batches
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiDisposedBatch_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiDisposedBatch.LinkClicked
        Try
            If RTNAppRight(RTNRIGHT.CREATEBATCH) = True Then
                tcRecordMgmt.SelectedTabPageIndex = nbiDisposedBatch.Tag
                ' Same flow, with code 3 and the disposed-batch grid pair.
                Fill_ViewBatch(3, gvDisposedBatch, gdDisposedBatch)
                lblHeaderValue.Text = My.Resources.Header_Cap_Disposed_Batches
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiRejectedBatch_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiRejectedBatch.LinkClicked
        Try
            If RTNAppRight(RTNRIGHT.CREATEBATCH) = True Then
                tcRecordMgmt.SelectedTabPageIndex = nbiRejectedBatch.Tag
                ' Same flow, with code 5 and the rejected-batch grid pair.
                Fill_ViewBatch(5, gvRejectedBatch, gdRejectedBatch)
                lblHeaderValue.Text = My.Resources.Header_Cap_Rejected_Batches
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

    Private Sub nbiCo_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiCo.LinkClicked
        Try
            ' The checked-out list is opened without a rights check and without touching
            ' cmdFilterPanel, so the panel keeps whatever visibility the last handler gave it.
            tcRecordMgmt.SelectedTabPageIndex = nbiCo.Tag
            Fill_CORecords()
            lblHeaderValue.Text = My.Resources.Header_Cap_Checked_Out_Records
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If show_error = True Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub

End Class
