' Handles part of the record management form: deleting a record series from the series tree,
' maintaining the hold type list, setting up the record search grid, and creating a batch from the
' search results. Each action that changes data first checks a user right through RTNAppRight. It
' then fills the form-level arrParam/arrValue lists with stored-procedure parameter names and
' values and runs the procedure through objDB. It opens a transaction only when objDB has none
' active, and commits or rolls back only a transaction it opened itself. After such a commit the
' affected list is reloaded (Fill_RecordSeries, Fill_HoldType) or the batch view is opened through
' nbiOpenBatch_LinkClicked. Failures go to WriteLog, and the full exception text is shown only
' when show_error is set.
Imports DevExpress.XtraEditors.Controls

Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports DevExpress.XtraNavBar
Imports DevExpress.Utils

Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declaration of variables"


#End Region

#Region "Designer Component"

#End Region

#Region "Designer Event"
    ''' <summary>
    ''' Deletes the focused record series only when two counts on its key are both zero: its child
    ''' series in RTNRECORDSERIES and its records in RTNRECORDS. Single quotes in the key are
    ''' doubled so the value fits inside the quoted SQL literal.
    ''' </summary>
    Private Sub cmdEditDeleteSeries_Click(sender As System.Object, e As System.EventArgs) Handles cmdEditDeleteSeries.Click
        Dim blnNewTran As Boolean
        ' arrParam and arrValue are shared by the form's handlers, so they are recreated here so
        ' that entries from an earlier call are not sent with this one; the name at each index
        ' pairs with the value at the same index.
        arrParam = New ArrayList
        arrValue = New ArrayList
        Try


            ' Delete record series
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then

                ' validate first
                If objDB.cmdExecuteScalar(String.Format("SELECT COUNT(SERIESID) FROM RTNRECORDSERIES WHERE SERIESPARENTID='{0}'", Convert.ToString(trvRecordSeries.FocusedNode(trvRecordSeries.KeyFieldName)).Replace("'", "''"))) = 0 Then
                    ' check record before delete series
                    If objDB.cmdExecuteScalar(String.Format("SELECT COUNT(FILEID) FROM RTNRECORDS WHERE SERIESID='{0}'", Convert.ToString(trvRecordSeries.FocusedNode(trvRecordSeries.KeyFieldName)).Replace("'", "''"))) = 0 Then
                        ' Asks the user to confirm; any answer other than Yes leaves the series
                        ' untouched and sends nothing to the database.
                        If XtraMessageBox.Show(Me, Message("RT01"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            arrParam.Add("SERIESID")
                            ' The raw key value from the focused tree node is passed as the
                            ' procedure's SERIESID parameter.
                            arrValue.Add(trvRecordSeries.FocusedNode(trvRecordSeries.KeyFieldName))
                            Try
                                ' If objDB already has a transaction open, this handler joins it
                                ' and leaves commit or rollback to whoever opened it; blnNewTran
                                ' records which case applies.
                                If objDB.blnTran = False Then
                                    objDB.BeginTran()
                                    blnNewTran = True
                                Else
                                    blnNewTran = False
                                End If

                                objDB.storeProcedureNonQuery("RTNDELETERECORDSERIES", arrParam, arrValue)
                                ' Commit and tree refresh happen only when this handler opened the
                                ' transaction, so inside an outer transaction the series tree is
                                ' not reloaded here.
                                If blnNewTran = True Then
                                    If objDB.blnTran = True Then
                                        objDB.CommitTran()
                                        ' refresh fill recordseries
                                        Me.Fill_RecordSeries()
                                    End If
                                End If
                            Catch ex As Exception
                                ' Only a transaction this handler opened is rolled back. The user
                                ' sees ex.Message while the log receives the full exception text.
                                If blnNewTran = True Then
                                    If objDB.blnTran = True Then
                                        objDB.RollbackTran()
                                    End If
                                End If
                                DVCommon.ModMain.WriteLog(ex.ToString)
                                XtraMessageBox.Show(Me, ex.Message, DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If

                    Else
                        ' Reached when the series still holds records, that is, when the FILEID
                        ' count is not zero.
                        XtraMessageBox.Show(Me, Message("RT02"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    ' check child exit
                Else
                    ' Reached when the series has at least one child series; a series with
                    ' children is never deleted, even if it has no records.
                    XtraMessageBox.Show(Me, Message("RT03"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Else
                ' The user lacks the EDITDELETERECORD right, so neither count query runs.
                XtraMessageBox.Show(Me, Message("RT26"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ' This outer handler catches failures outside the transaction block, such as the count
            ' queries or reading the focused node; the text is shown only when show_error is set.
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Leaves the record series panel by returning the form to its default screen through
    ''' SelectDefaultScreen.
    ''' </summary>
    Private Sub cmdCloseRecordSeries_Click(sender As System.Object, e As System.EventArgs) Handles cmdCloseRecordSeries.Click
        Try
            SelectDefaultScreen()
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reloads every hold type from RTNGETHOLDTYPE and binds the first result table to the grid,
    ''' with the id column hidden and the name caption taken from resources. Edit and Delete are
    ''' enabled only when the grid has rows; with 0 rows both buttons are disabled.
    ''' </summary>
    Private Sub Fill_HoldType()
        Try
            Dim ds As New DataSet
            ' The lists are reset to empty because RTNGETHOLDTYPE is called without parameters.
            arrParam = New ArrayList
            arrValue = New ArrayList
            objDB.storeProcedureDataset("RTNGETHOLDTYPE", ds, arrParam, arrValue, Nothing, Nothing)
            gdHoldType.DataSource = ds.Tables(0)
            ' The result table must contain HOLDTYPEID and HOLDTYPENAME; a missing column fails
            ' here and is only logged by the Catch.
            gvHoldType.Columns("HOLDTYPEID").Visible = False
            gvHoldType.Columns("HOLDTYPENAME").Caption = My.Resources.Hold_Type_Name

            ' set active of edit and delete button
            If gvHoldType.RowCount > 0 Then
                cmdEditHoldtype.Enabled = True
                cmdDeleteHoldtype.Enabled = True
            Else
                cmdEditHoldtype.Enabled = False
                cmdDeleteHoldtype.Enabled = False
            End If
            ds.Dispose()

        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens FrmRTNHoldType without arguments to add a hold type; the grid is reloaded only when
    ''' the dialog returns OK.
    ''' </summary>
    Private Sub cmdAddHoldtype_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddHoldtype.Click
        Try
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                Dim frmHoldtype As New FrmRTNHoldType
                If frmHoldtype.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Fill_HoldType()
                End If
                ' The dialog is disposed after either result, because ShowDialog leaves the form
                ' undisposed.
                frmHoldtype.Dispose()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shares EditHoldTypes with the grid double-click, so both paths apply the same right check
    ''' and reload.
    ''' </summary>
    Private Sub cmdEditHoldtype_Click(sender As System.Object, e As System.EventArgs) Handles cmdEditHoldtype.Click
        Try
            Me.EditHoldTypes()
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the focused hold type through RTNDELETEHOLDTYPE after a confirmation that defaults
    ''' to No.
    ''' </summary>
    Private Sub cmdDeleteHoldtype_Click(sender As System.Object, e As System.EventArgs) Handles cmdDeleteHoldtype.Click
        Dim blnNewTran As Boolean
        Try

            ' A focused row handle of -1 means no data row is focused, so the handler returns
            ' before the right check or any prompt.
            If gvHoldType.FocusedRowHandle = -1 Then Exit Sub
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then
                arrParam = New ArrayList
                arrValue = New ArrayList
                ' confirmation
                If XtraMessageBox.Show(Me, Message("RT09"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' The procedure parameter is named HOLDID but carries the grid's HOLDTYPEID
                    ' value.
                    arrParam.Add("HOLDID")
                    arrValue.Add(gvHoldType.GetFocusedRowCellValue("HOLDTYPEID"))
                    Try
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnNewTran = True
                        Else
                            blnNewTran = False
                        End If

                        ' This uses the same transaction-ownership pattern as the series delete:
                        ' commit, rollback and the refresh below happen only when this handler
                        ' began the transaction.
                        objDB.storeProcedureNonQuery("RTNDELETEHOLDTYPE", arrParam, arrValue)
                        If blnNewTran = True Then
                            If objDB.blnTran = True Then
                                ' After the commit the row is removed from the view, and
                                ' Fill_HoldType then rebinds from the database, which also
                                ' re-applies the Edit/Delete enabling for the new row count.
                                objDB.CommitTran()
                                ' remove selected
                                gvHoldType.DeleteRow(gvHoldType.FocusedRowHandle)
                                gvHoldType.Focus()
                                ' refresh fill hold type
                                Me.Fill_HoldType()
                            End If
                        End If
                    Catch ex As Exception
                        ' The rollback is limited to this handler's own transaction, and the error
                        ' is shown with the form as owner rather than rethrown.
                        If blnNewTran = True Then
                            If objDB.blnTran = True Then
                                objDB.RollbackTran()
                            End If
                        End If
                        DVCommon.ModMain.WriteLog(ex.ToString)
                        XtraMessageBox.Show(Me, ex.Message, DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If


            Else
                XtraMessageBox.Show(Me, Message("RT26"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the hold type editor on a left double-click over a data row. A right button click, a
    ''' click outside a row or cell, an empty selection or a negative focused row handle (not a data
    ''' row) does nothing.
    ''' </summary>
    Private Sub gvHoldType_DoubleClick(sender As Object, e As System.EventArgs) Handles gvHoldType.DoubleClick
        Try
            ' The event args are cast to MouseEventArgs, and DXMouseEventArgs.GetMouseArgs
            ' supplies the button and the X/Y position used for hit testing.
            If DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Button = MouseButtons.Right Then Exit Sub
            Dim aInfo As GridHitInfo = New GridHitInfo()
            ' CalcHitInfo maps the click position to the grid element under it, so a double-click
            ' on a header or empty area is not treated as a row.
            aInfo = gvHoldType.CalcHitInfo(New System.Drawing.Point(DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).X, DXMouseEventArgs.GetMouseArgs(CType(e, MouseEventArgs)).Y))
            If (aInfo.InRow Or aInfo.InRowCell) AndAlso gvHoldType.SelectedRowsCount > 0 AndAlso gvHoldType.FocusedRowHandle >= 0 Then
                Me.EditHoldTypes()
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' After the right check, opens FrmRTNHoldType with the focused row's id and name converted
    ''' with CStr, and reloads the grid only when the dialog returns OK.
    ''' </summary>
    Private Sub EditHoldTypes()
        Try
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                Dim frmHoldtype As New FrmRTNHoldType(CStr(gvHoldType.GetFocusedRowCellValue("HOLDTYPEID")), CStr(gvHoldType.GetFocusedRowCellValue("HOLDTYPENAME")))
                If frmHoldtype.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Fill_HoldType()
                End If
                frmHoldtype.Dispose()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the hold type panel through SelectDefaultScreen, with the same error handling as the
    ''' series close button.
    ''' </summary>
    Private Sub cmdCloseHold_Click(sender As System.Object, e As System.EventArgs) Handles cmdCloseHold.Click
        Try
            SelectDefaultScreen()
        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the record search grid columns: internal columns are hidden with VisibleIndex -1,
    ''' the ICON column is made first, narrow and fixed, and captions and widths are set. Every
    ''' column name used must exist in the grid; the first absent one stops the remaining settings,
    ''' and the exception is only logged.
    ''' </summary>
    Private Sub GridColumnSettingsBatch()
        Try
            gvRecordsSearch.Columns("SERIESID").VisibleIndex = -1
            gvRecordsSearch.Columns("FOLDERID").VisibleIndex = -1
            gvRecordsSearch.Columns("SERIESDESC").VisibleIndex = -1
            gvRecordsSearch.Columns("CHECKOUTBY").VisibleIndex = -1
            gvRecordsSearch.Columns("DOCUMENTTYPE").VisibleIndex = -1
            gvRecordsSearch.Columns("BASEDATELABEL").VisibleIndex = -1
            gvRecordsSearch.Columns("BASEDATELABEL").VisibleIndex = -1

            gvRecordsSearch.Columns("HOLDID").VisibleIndex = -1
            gvRecordsSearch.Columns("HOLDREASON").VisibleIndex = -1
            gvRecordsSearch.Columns("SERIESPATH").VisibleIndex = -1
            gvRecordsSearch.Columns("CHECKOUTUSER").VisibleIndex = -1
            ' A visible index of 50 places NAMEPATH at the end of the visible column order, after
            ' the columns that keep their default positions.
            gvRecordsSearch.Columns("NAMEPATH").VisibleIndex = 50

            ' add checkout icon
            gdRecordsSearch.RepositoryItems.Add(repImageCombo)
            gvRecordsSearch.Columns("ICON").ColumnEdit = repImageCombo
            gvRecordsSearch.Columns("ICON").VisibleIndex = 0
            gvRecordsSearch.Columns("ICON").Caption = " "
            ' A width of 10 with AllowSize off keeps the icon column narrow and stops users from
            ' resizing it.
            gvRecordsSearch.Columns("ICON").Width = 10
            gvRecordsSearch.Columns("ICON").OptionsColumn.AllowSize = False
            gvRecordsSearch.Columns("FILEID").Caption = My.Resources.Col_RecordID_Cap
            gvRecordsSearch.Columns("FILENAME").Caption = My.Resources.Col_Filename_Cap
            gvRecordsSearch.Columns("FILEDESC").Caption = My.Resources.Col_Desc_Cap
            gvRecordsSearch.Columns("YEARLABEL").Caption = My.Resources.Col_Duration_Cap
            gvRecordsSearch.Columns("NAMEPATH").Caption = My.Resources.Col_NamePath_Cap
            gvRecordsSearch.Columns("SERIESTITLE").Caption = My.Resources.Col_Record_Series
            gvRecordsSearch.Columns("BASEDATE").Caption = My.Resources.Col_BaseDate_Cap
            gvRecordsSearch.Columns("DISPOSITIONDATE").Caption = My.Resources.Col_DisposeDate_Cap
            gvRecordsSearch.Columns("VOLUME").Caption = My.Resources.Col_Volume_Cap

            gvRecordsSearch.Columns("SERIESPATH").Caption = My.Resources.Cap_Retention_Schedule

            ' Fixing ICON and CHECKOUTUSER on the left keeps them in place while the other columns
            ' scroll horizontally.
            gvRecordsSearch.Columns("ICON").Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
            gvRecordsSearch.Columns("CHECKOUTUSER").Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left
            gvRecordsSearch.Columns("FILENAME").Width = 150
            gvRecordsSearch.Columns("FILEDESC").Width = 150
            gvRecordsSearch.Columns("SERIESTITLE").Width = 150
            gvRecordsSearch.Columns("YEARLABEL").Width = 120
            gvRecordsSearch.Columns("NAMEPATH").Width = 200
            gvRecordsSearch.Columns("DISPOSITIONDATE").Width = 90
            gvRecordsSearch.Columns("VOLUME").Width = 60

        Catch ex As Exception
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates a batch from the current search results through RTNCREATEBATCH after the CREATEBATCH
    ''' right check. A warning may come first, and the batch name and description come from
    ''' frmRTNCreateBatch. After this handler's own commit, the batch view is opened.
    ''' </summary>
    Private Sub cmdCreateBatch_Click(sender As System.Object, e As System.EventArgs) Handles cmdCreateBatch.Click
        Dim blnNewTran As Boolean
        Dim dt As New Data.DataTable
        Dim strBatchNo As String
        Try
            ' CHECK APP RIGHT
            If RTNAppRight(RTNRIGHT.CREATEBATCH) = True Then

                ' If any row of the bound table has CHECKOUTUSER equal to 1, the warning dialog is
                ' shown first. Cancel stops the handler, and any other result continues to batch
                ' creation.
                If CType(gdRecordsSearch.DataSource, DataTable).Select("CHECKOUTUSER=1").Count > 0 Then
                    Using checkedout As New frmRTNBatchWarinng
                        checkedout.ShowDialog()
                        If checkedout.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                    End Using
                End If

                Using cb As New frmRTNCreateBatch()
                cb.ShowDialog()
                ' Nothing is built or sent unless the batch dialog returns OK.
                If cb.DialogResult = Windows.Forms.DialogResult.OK Then
                    arrParam = New ArrayList
                    arrValue = New ArrayList

                    ' INTMODE is sent as 1 with a null BATCHID, and the batch number, name and
                    ' other values follow in parameter order.
                    arrParam.Add("INTMODE")
                    arrValue.Add(1)
                    arrParam.Add("BATCHID")
                    arrValue.Add(System.DBNull.Value)

                    ' create running number for batch no
                    arrParam.Add("BATCHNO")
                    ' The SERVERSETTINGS row tagged RTNBATCHCOUNTER must exist, because Rows(0) is
                    ' read directly. TAGPARAM holds a year and TAGVAL a running number. With end
                    ' year Y, TAGPARAM equal to Y and TAGVAL 7, the number is "Y-7". A null or
                    ' different TAGPARAM gives "Y-01".
                    dt = objDB.cmdDataTable("SELECT TAGVAL,TAGPARAM FROM SERVERSETTINGS WHERE TAGNAME='RTNBATCHCOUNTER'")
                    ' Str puts a leading space before a positive number, so Trim is needed before
                    ' comparing the year with TAGPARAM and joining it into the batch number.
                    Dim cstryear As String = Str(dtBatchEndDate.Year).Trim
                    If dt.Rows(0)("TAGPARAM") Is DBNull.Value Then
                        strBatchNo = cstryear + "-" + "01"
                    ElseIf dt.Rows(0)("TAGPARAM") = cstryear Then
                        strBatchNo = String.Format("{0}-{1}", cstryear, dt.Rows(0)("TAGVAL"))
                    Else
                        strBatchNo = cstryear + "-" + "01"
                    End If
                    arrValue.Add(strBatchNo) ' create running number

                    arrParam.Add("BATCHNAME")
                    arrValue.Add(cb.getBatchName)
                    arrParam.Add("BATCHDESC")
                    arrValue.Add(cb.getBatchDesc)
                    arrParam.Add("UID")
                    arrValue.Add(strUserId)
                    arrParam.Add("RECORDSERIES")
                    arrValue.Add(StrRecordSeries)
                    arrParam.Add("STARTDATE")
                    ' Date.MinValue stands for "no start date" and is sent as DBNull, while the
                    ' end date is always sent.
                    If dtBatchStartDate = Date.MinValue Then
                        arrValue.Add(DBNull.Value)
                    Else
                        arrValue.Add(dtBatchStartDate)
                    End If
                    arrParam.Add("ENDDATE")
                    arrValue.Add(dtBatchEndDate)

                    Dim strRecordIDCollection As String = ""

                    ' Walks the rows of the view (RowCount) rather than the bound table, so any
                    ' filtering in the view limits which rows are read. The FILEID of each row
                    ' whose CHECKOUTUSER is 2 is added, and the collection stays an empty string
                    ' when there are none.
                    For i = 0 To CInt(gvRecordsSearch.RowCount - 1)
                        If gvRecordsSearch.GetRowCellValue(i, "CHECKOUTUSER") = 2 Then
                            If strRecordIDCollection = "" Then
                                strRecordIDCollection = gvRecordsSearch.GetRowCellValue(i, "FILEID")
                            Else
                                strRecordIDCollection = strRecordIDCollection & gvRecordsSearch.GetRowCellValue(i, "FILEID")
                            End If
                        End If
                    Next

                    arrParam.Add("RECORDIDCOLLECTION")
                    arrValue.Add(strRecordIDCollection)

                    arrParam.Add("BATCHTYPE")
                    arrValue.Add(strBatchType)

                    arrParam.Add("CRITERIA")
                    ' An empty or Nothing criteria string is sent as DBNull rather than as an
                    ' empty value.
                    If strCriteria Is Nothing OrElse strCriteria = "" Then
                        arrValue.Add(DBNull.Value)
                    Else
                        arrValue.Add(strCriteria)
                    End If

                    Try
                        ' If a transaction is already open, this handler joins it without
                        ' committing, and the batch view is then not opened here.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnNewTran = True
                        Else
                            blnNewTran = False
                        End If

                        ' A failure here is rolled back, then logged and shown by the Catch
                        ' below; it is not rethrown.
                        objDB.storeProcedureNonQuery("RTNCREATEBATCH", arrParam, arrValue)
                        If blnNewTran = True Then
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                                ' The batch view is opened by calling the nav-bar link handler
                                ' directly, passing this button as sender and Nothing for the link
                                ' event args.
                                Me.nbiOpenBatch_LinkClicked(sender, Nothing)
                            End If
                        End If
                    Catch ex As Exception
                        If blnNewTran = True Then
                            If objDB.blnTran = True Then
                                objDB.RollbackTran()
                            End If
                        End If
                        DVCommon.ModMain.WriteLog(ex.ToString)
                        XtraMessageBox.Show(Me, ex.Message, DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
                End Using
            Else
                ' Without the CREATEBATCH right, an error message is shown and no dialog or
                ' database call occurs.
                XtraMessageBox.Show(Message("RTN26"), DVCommon.ModMain.strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            dt.Dispose()
        Catch ex As Exception
            ' This catches failures outside the transaction block, such as reading SERVERSETTINGS
            ' or casting the grid's data source, and shows the text only when show_error is set.
            DVCommon.ModMain.WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
