' Loads retention batches and the batch event log into DevExpress grids through stored procedures,
' then sets each grid's hidden columns, captions and widths. The fill routine passes a batch
' status to RTNGETBATCH and hands the same status to the column-layout routine, which picks which
' approval and disposal columns appear. Double-clicks and view buttons both route through one View
' method per grid. That method opens frmRTNViewBatch modally with the focused row's BATCHID and a
' mode of 1, 2 or 3, and the dialog's ButtonClick value then decides which batch-list link handler
' runs next. The batch log is read either whole or for a date range, depending on rdBatchLog.
' Every routine catches its own exceptions, logs them with WriteLog and shows them only when
' show_error is set.
Imports DevExpress.Utils
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraPrinting
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraEditors
Imports System.Drawing.Printing
Imports DevExpress.XtraEditors.Repository


Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Open, Approved, Disposed Batches"
    ''' <summary>
    ''' Queries RTNGETBATCH for batches with the given status, binds the first result table to
    ''' gdBatch and applies the status-specific layout to gvBatch. The three view buttons and the
    ''' filter panel are toggled together from this one grid's row count, so an empty list disables
    ''' viewing for all three. If the call yields no table, ds.Tables(0) throws before the grid is
    ''' rebound, so the grid keeps its previous data and the error is only logged.
    ''' </summary>
    Private Sub Fill_ViewBatch(ByVal intBatchStatus As Integer, ByVal gvBatch As DevExpress.XtraGrid.Views.Grid.GridView, ByVal gdBatch As DevExpress.XtraGrid.GridControl)
        Dim ds As DataSet
        Try
            ds = New DataSet()
            ' arrParam and arrValue are form-level lists shared by the stored procedure calls.
            ' They are recreated here so entries from an earlier call do not carry over. Each name
            ' is added just before its value, so the two lists stay aligned by position.
            arrParam = New ArrayList()
            arrValue = New ArrayList()

            arrParam.Add("BATCHSTATUS")
            arrValue.Add(intBatchStatus)
            objDB.storeProcedureDataset("RTNGETBATCH", ds, arrParam, arrValue, Nothing, Nothing)

            gdBatch.DataSource = ds.Tables(0)
            ' Runs after the table is bound because it looks up columns by the result's field
            ' names.
            gridColumnSettingsBatchDetails(intBatchStatus, gvBatch)
            If ds.Tables(0).Rows.Count > 0 Then
                cmdViewOpenBatch.Enabled = True
                cmdViewApprovedBatch.Enabled = True
                cmdViewDisposedBatch.Enabled = True
                ' cmdFilterPanel is also switched by Fill_BatchLog, so whichever list was filled
                ' last decides whether it shows.
                cmdFilterPanel.Visible = True
            Else
                cmdViewOpenBatch.Enabled = False
                cmdViewApprovedBatch.Enabled = False
                cmdViewDisposedBatch.Enabled = False
                cmdFilterPanel.Visible = False
            End If
            arrValue = Nothing
            arrValue = Nothing
            ds.Dispose()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Hides the internal columns common to every status, then shows or relabels the approval and
    ''' disposal columns by intBatchStatus. Status 1 hides both groups, 2 and 5 keep approval but
    ''' hide disposal, 3 shows and sizes all of them, and any other value leaves them as bound.
    ''' Every named column must exist in the bound result. If a lookup fails, the exception is
    ''' logged and the remaining caption and width settings are skipped.
    ''' </summary>
    Private Sub gridColumnSettingsBatchDetails(ByRef intBatchStatus As Integer, ByRef gvBatch As DevExpress.XtraGrid.Views.Grid.GridView)

        Try
            ' A VisibleIndex of -1 hides a column but keeps its value in the row, which is how the
            ' view methods can still read BATCHID from the focused row.
            gvBatch.Columns("BATCHID").VisibleIndex = -1
            gvBatch.Columns("STATUS").VisibleIndex = -1
            gvBatch.Columns("INCLUDEALL").VisibleIndex = -1
            gvBatch.Columns("RECORDSERIESCOLLECTION").VisibleIndex = -1
            gvBatch.Columns("CRITERIA").VisibleIndex = -1

            If intBatchStatus = 1 Then
                ' Status 1, the mode used for open batches, shows neither approval nor disposal
                ' details.
                gvBatch.Columns("APPROVEDDATE").VisibleIndex = -1
                gvBatch.Columns("APPROVEDBY").VisibleIndex = -1
                gvBatch.Columns("DISPOSEDDATE").VisibleIndex = -1
                gvBatch.Columns("DISPOSEDBY").VisibleIndex = -1
                gvBatch.Columns("DISPOSITIONNOTES").VisibleIndex = -1

            ElseIf intBatchStatus = 2 Then
                ' Status 2, the mode used for approved batches, shows approval details but not
                ' disposal.
                gvBatch.Columns("DISPOSEDDATE").VisibleIndex = -1
                gvBatch.Columns("DISPOSEDBY").VisibleIndex = -1
                gvBatch.Columns("DISPOSITIONNOTES").VisibleIndex = -1

                gvBatch.Columns("APPROVEDDATE").Caption = My.Resources.Resources.gvBatch_Col_Cap_ApproveDate
                gvBatch.Columns("APPROVEDBY").Caption = My.Resources.Resources.gvBatch_Col_Cap_ApprovedBy
                gvBatch.Columns("APPROVEDDATE").Width = 100
                gvBatch.Columns("APPROVEDBY").Width = 100
            ElseIf intBatchStatus = 3 Then
                ' Status 3, the mode used for disposed batches, shows both approval and disposal
                ' details, with the wider column for the notes.
                gvBatch.Columns("APPROVEDDATE").Caption = My.Resources.Resources.gvBatch_Col_Cap_ApproveDate
                gvBatch.Columns("APPROVEDBY").Caption = My.Resources.Resources.gvBatch_Col_Cap_ApprovedBy
                gvBatch.Columns("DISPOSEDDATE").Caption = My.Resources.Resources.Col_Cap_DisposeDate
                gvBatch.Columns("DISPOSEDBY").Caption = My.Resources.Resources.gvBatch_Col_Cap_DisposeBy
                gvBatch.Columns("DISPOSITIONNOTES").Caption = My.Resources.Resources.gvBatch_Col_Cap_DisposeNotes

                gvBatch.Columns("APPROVEDDATE").Width = 100
                gvBatch.Columns("APPROVEDBY").Width = 100
                gvBatch.Columns("DISPOSEDDATE").Width = 100
                gvBatch.Columns("DISPOSEDBY").Width = 100
                gvBatch.Columns("DISPOSITIONNOTES").Width = 200

            ElseIf intBatchStatus = 5 Then
                ' Status 5 gets the same layout as status 2.
                gvBatch.Columns("DISPOSEDDATE").VisibleIndex = -1
                gvBatch.Columns("DISPOSEDBY").VisibleIndex = -1
                gvBatch.Columns("DISPOSITIONNOTES").VisibleIndex = -1
                gvBatch.Columns("APPROVEDDATE").Caption = My.Resources.Resources.gvBatch_Col_Cap_ApproveDate
                gvBatch.Columns("APPROVEDBY").Caption = My.Resources.Resources.gvBatch_Col_Cap_ApprovedBy

                gvBatch.Columns("APPROVEDDATE").Width = 100
                gvBatch.Columns("APPROVEDBY").Width = 100
            End If
            ' These captions and widths apply to every status, but only if all the status-specific
            ' lookups above succeeded.
            gvBatch.Columns("BATCHNO").Caption = My.Resources.Resources.gvBatch_Col_Cap_BatchNo
            gvBatch.Columns("BATCHNAME").Caption = My.Resources.Resources.gvBatch_Col_Cap_BatchName
            gvBatch.Columns("BATCHDESC").Caption = My.Resources.Resources.gvBatch_Col_Cap_BatchDesc
            gvBatch.Columns("CREATEDDATE").Caption = My.Resources.Resources.gvBatch_Col_Cap_CreatedDate
            gvBatch.Columns("CREATEDBY").Caption = My.Resources.Resources.gvBatch_Col_Cap_CreatedBy
            gvBatch.Columns("STARTDATE").Caption = My.Resources.Resources.gvBatch_Col_Cap_StartDate
            gvBatch.Columns("ENDDATE").Caption = My.Resources.Resources.gvBatch_Col_Cap_EndDate
            gvBatch.Columns("BATCHTYPE").Caption = My.Resources.Resources.gvBatch_Col_Cap_BatchType
            gvBatch.Columns("BATCHNO").Width = 70
            gvBatch.Columns("BATCHNAME").Width = 150
            gvBatch.Columns("BATCHDESC").Width = 250
            gvBatch.Columns("CREATEDDATE").Width = 100
            gvBatch.Columns("CREATEDBY").Width = 100
            gvBatch.Columns("STARTDATE").Width = 100
            gvBatch.Columns("ENDDATE").Width = 100
            gvBatch.Columns("BATCHTYPE").Width = 100
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Opens the focused open batch only when a double-click with any button except the right lands
    ''' on a data row or cell. Clicks on headers or empty space do nothing. DoubleClick supplies a
    ''' plain EventArgs, so GetMouseArgs recovers the button and position for the hit test.
    ''' </summary>
    Private Sub gvOpenBatch_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gvOpenBatch.DoubleClick
        Try
            If DXMouseEventArgs.GetMouseArgs(e).Button = Windows.Forms.MouseButtons.Right Then Exit Sub
            Dim hitInfo As GridHitInfo = New GridHitInfo()
            hitInfo = gvOpenBatch.CalcHitInfo(New System.Drawing.Point(DXMouseEventArgs.GetMouseArgs(e).X, DXMouseEventArgs.GetMouseArgs(e).Y))
            If hitInfo.InRow Or hitInfo.InRowCell Then
                ' Negative row handles, which DevExpress uses for group and special rows, are
                ' rejected so that BATCHID is read from a real data row.
                If gvOpenBatch.SelectedRowsCount > 0 AndAlso gvOpenBatch.FocusedRowHandle >= 0 Then
                    ViewOpenBatch()
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same dialog as a double-click; ViewOpenBatch itself checks that a row is focused.
    ''' </summary>
    Private Sub cmdViewOpenBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewOpenBatch.Click
        Try
            ViewOpenBatch()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shows the focused batch in frmRTNViewBatch in mode 1 and reads ButtonClick after the modal
    ''' dialog closes. A value of 1 runs the approved-batch link handler and 3 runs the
    ''' rejected-batch handler, each called directly with Nothing for sender and args. Any other
    ''' value leaves the form as it is. The Using block disposes the dialog even if a handler
    ''' throws.
    ''' </summary>
    Private Sub ViewOpenBatch()
        Try
            ' Returns quietly when no data row is focused, so the dialog never opens without a
            ' BATCHID.
            If gvOpenBatch.FocusedRowHandle < 0 Then
                Return
            End If

            Using frmViewBatch = New frmRTNViewBatch(gvOpenBatch.GetFocusedRowCellValue("BATCHID"), 1)
                frmViewBatch.ShowDialog()
                If frmViewBatch.ButtonClick = 1 Then
                    nbiApprovedBatch_LinkClicked(Nothing, Nothing)
                ElseIf frmViewBatch.ButtonClick = 3 Then
                    nbiRejectedBatch_LinkClicked(Nothing, Nothing)
                End If
            End Using

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same hit-test rules as the open-batch grid: right clicks, clicks outside rows
    ''' and negative row handles do nothing.
    ''' </summary>
    Private Sub gvApprovedBatch_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gvApprovedBatch.DoubleClick
        Try
            If DXMouseEventArgs.GetMouseArgs(e).Button = Windows.Forms.MouseButtons.Right Then Exit Sub
            Dim hitInfo As GridHitInfo = New GridHitInfo()
            hitInfo = gvApprovedBatch.CalcHitInfo(New System.Drawing.Point(DXMouseEventArgs.GetMouseArgs(e).X, DXMouseEventArgs.GetMouseArgs(e).Y))
            If hitInfo.InRow Or hitInfo.InRowCell Then
                If gvApprovedBatch.SelectedRowsCount > 0 AndAlso gvApprovedBatch.FocusedRowHandle >= 0 Then
                    ViewApprovedBatch()
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Calls ViewApprovedBatch directly, which, unlike ViewOpenBatch, does not check the focused
    ''' row handle first.
    ''' </summary>
    Private Sub cmdViewApprovedBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewApprovedBatch.Click
        Try
            ViewApprovedBatch()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Opens the focused approved batch in mode 2. After the modal dialog closes, a ButtonClick of
    ''' 2 runs the disposed-batch link handler and 3 runs the rejected-batch handler. The dialog is
    ''' disposed explicitly after that follow-up handler returns.
    ''' </summary>
    Private Sub ViewApprovedBatch()
        Dim frmViewBatch As frmRTNViewBatch

        Try
            frmViewBatch = New frmRTNViewBatch(gvApprovedBatch.GetFocusedRowCellValue("BATCHID"), 2)
            frmViewBatch.ShowDialog()
            If frmViewBatch.ButtonClick = 2 Then
                nbiDisposedBatch_LinkClicked(Nothing, Nothing)
            ElseIf frmViewBatch.ButtonClick = 3 Then
                nbiRejectedBatch_LinkClicked(Nothing, Nothing)
            End If
            frmViewBatch.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same hit-test rules as the other batch grids and opens the focused disposed
    ''' batch.
    ''' </summary>
    Private Sub gvDisposedBatch_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gvDisposedBatch.DoubleClick
        Try
            If DXMouseEventArgs.GetMouseArgs(e).Button = Windows.Forms.MouseButtons.Right Then Exit Sub
            Dim hitInfo As GridHitInfo = New GridHitInfo()
            hitInfo = gvDisposedBatch.CalcHitInfo(New System.Drawing.Point(DXMouseEventArgs.GetMouseArgs(e).X, DXMouseEventArgs.GetMouseArgs(e).Y))
            If hitInfo.InRow Or hitInfo.InRowCell Then
                If gvDisposedBatch.SelectedRowsCount > 0 AndAlso gvDisposedBatch.FocusedRowHandle >= 0 Then
                    ViewDisposedBatch()
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Wired to cmdViewDisposedBatch.Click; opens the focused disposed batch without a row check.
    ''' </summary>
    Private Sub cmdDisposedBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewDisposedBatch.Click
        Try

            ViewDisposedBatch()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Shows a disposed batch in mode 3 for viewing only. ButtonClick is not read, so closing this
    ''' dialog never switches lists.
    ''' </summary>
    Private Sub ViewDisposedBatch()
        Try
            Using frmViewBatch = New frmRTNViewBatch(gvDisposedBatch.GetFocusedRowCellValue("BATCHID"), 3)
                frmViewBatch.ShowDialog()
                frmViewBatch.Dispose()
            End Using
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub
#End Region

#Region "Batch Log"
    ''' <summary>
    ''' Loads the batch log through RTNGETBATCHLOG and leaves the filtering to the procedure. On
    ''' rdBatchLog's first option, INIT is 1 and both dates are sent as DBNull. On any other option,
    ''' INIT is 2 and the raw EditValue of the two date editors is sent. The print button and filter
    ''' panel follow the row count, and column settings are applied only after binding.
    ''' </summary>
    Private Sub Fill_BatchLog()
        Dim ds As DataSet
        Try
            ds = New DataSet()
            arrParam = New ArrayList()
            arrValue = New ArrayList()


            If rdBatchLog.SelectedIndex = 0 Then
                arrParam.Add("INIT")
                arrValue.Add(1)
                arrParam.Add("STARTDATE")
                arrValue.Add(System.DBNull.Value)
                arrParam.Add("ENDDATE")
                arrValue.Add(System.DBNull.Value)
            Else
                ' Any index other than 0 takes this branch. No start-before-end check is made;
                ' cmdShowBatchLog_Click only ensures that both values are set.
                arrParam.Add("INIT")
                arrValue.Add(2)
                arrParam.Add("STARTDATE")
                arrValue.Add(dtStartDateBatchLog.EditValue)
                arrParam.Add("ENDDATE")
                arrValue.Add(dtEndDateBatchLog.EditValue)
            End If
            objDB.storeProcedureDataset("RTNGETBATCHLOG", ds, arrParam, arrValue, Nothing, Nothing)

            gdBatchLog.DataSource = ds.Tables(0)
            If ds.Tables(0).Rows.Count > 0 Then
                cmdPrintBatchLog.Enabled = True
                cmdFilterPanel.Visible = True

            Else
                cmdPrintBatchLog.Enabled = False
                cmdFilterPanel.Visible = False

            End If
            ds.Dispose()
            ' Called after binding because the columns are looked up by the result's field names.
            ' It is reached only if the query and binding succeeded.
            GridColumnSettingsBatchLog()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' In date-range mode, both editors must hold a value. A missing start shows message RT56 and a
    ''' missing end shows RT57, and in either case nothing is loaded. In the first mode, the log
    ''' loads without checks.
    ''' </summary>
    Private Sub cmdShowBatchLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowBatchLog.Click
        Try


            If rdBatchLog.SelectedIndex = 1 Then
                If dtStartDateBatchLog.EditValue Is Nothing Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT56"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If dtEndDateBatchLog.EditValue Is Nothing Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT57"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            Fill_BatchLog()


        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Switching to the first option disables the date editors and reloads the log at once.
    ''' Switching to the second only enables the editors and waits for cmdShowBatchLog to load. Any
    ''' other index changes nothing.
    ''' </summary>
    Private Sub rdBatchLog_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdBatchLog.SelectedIndexChanged
        Try

            If rdBatchLog.SelectedIndex = 0 Then
                dtStartDateBatchLog.Enabled = False
                dtEndDateBatchLog.Enabled = False
                Fill_BatchLog()
            ElseIf rdBatchLog.SelectedIndex = 1 Then
                dtStartDateBatchLog.Enabled = True
                dtEndDateBatchLog.Enabled = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Hides BATCHID and EVENTNOTES, shows EVENTTIME as a date and time in the culture's "g"
    ''' pattern (short date plus short time), sorts it newest first and then sets captions and
    ''' widths. A missing column stops the remaining settings, and the error is logged.
    ''' </summary>
    Private Sub GridColumnSettingsBatchLog()
        Try


            gvBatchLog.Columns("BATCHID").VisibleIndex = -1
            gvBatchLog.Columns("EVENTNOTES").VisibleIndex = -1

            gvBatchLog.Columns("EVENTTIME").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            gvBatchLog.Columns("EVENTTIME").DisplayFormat.FormatString = "g"

            ' Reapplied on every reload, so the most recent events stay at the top even if the
            ' user re-sorted the grid.
            gvBatchLog.Columns("EVENTTIME").SortOrder = DevExpress.Data.ColumnSortOrder.Descending

            gvBatchLog.Columns("BATCHNO").Caption = My.Resources.Resources.gvBatch_Col_Cap_BatchNo
            gvBatchLog.Columns("BATCHNAME").Caption = My.Resources.Resources.gvBatch_Col_Cap_BatchName
            gvBatchLog.Columns("EVENTTIME").Caption = My.Resources.Resources.Col_EventTime_Cap
            gvBatchLog.Columns("EVENT").Caption = My.Resources.Resources.Col_Event_Cap
            gvBatchLog.Columns("USERNAME").Caption = My.Resources.Resources.Col_User_Cap
            gvBatchLog.Columns("EVENTNOTES").Caption = My.Resources.Resources.Col_Event_Cap_Event_Notes

            gvBatchLog.Columns("BATCHNO").Width = 150
            gvBatchLog.Columns("BATCHNAME").Width = 150
            gvBatchLog.Columns("EVENTTIME").Width = 150
            gvBatchLog.Columns("EVENT").Width = 120
            gvBatchLog.Columns("USERNAME").Width = 200
            gvBatchLog.Columns("EVENTNOTES").Width = 90

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Prints gdBatchLog through the shared Grid_Print routine with the batch-log report header.
    ''' </summary>
    Private Sub cmdPrintBatchLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintBatchLog.Click
        Try
            Grid_Print(gdBatchLog, My.Resources.Resources.Report_Header_BatchLog, 0)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Exit Sub
        End Try
    End Sub

#End Region

End Class
