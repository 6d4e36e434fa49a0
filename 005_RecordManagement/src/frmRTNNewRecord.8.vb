' Event handlers for a retention record form. They compute a disposal date from a base date and a
' duration type, mark which fields the user changed by writing "1" into fixed positions of
' strAuditString while blnNotLoad is set, and move through the records listed in arrRecList.
' Moving maps each FILEID to its row in dtrecords or dtrecordsCollFromMain before calling
' DisplayRecords. Removal runs RTNREMOVERECORD inside a transaction the handler opens only when
' none is active, then drops the record from both the list and the table. Errors are written with
' WriteLog and shown to the user only when show_error is True.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DVCommon


Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Controls "

#End Region

#Region " Vairable "

#End Region

#Region " Function & Methods "

    
#End Region

#Region " Events "
    'on  change value of calc if based date then calculate new date
    Private Sub DisposedDateCalculationForAutoSeries(ByVal durationType As Integer, ByVal duration As Integer)
        Dim dblBaseDate As Date
        Dim dblRet As Date
        Try
            ' If EditValue cannot be converted to a Date, the cast throws, the exception is logged
            ' by the Catch, and txtDispdate keeps its old text.
            dblBaseDate = CType(dtEditBasedate.EditValue, Date)
            ' Type 1 adds days, 2 months and 4 years. AddMonths clamps to the end of the month, so
            ' a January 31 base plus one month gives the last day of February.
            If durationType = 1 Then
                dblRet = dblBaseDate.AddDays(duration)
            ElseIf durationType = 2 Then
                dblRet = dblBaseDate.AddMonths(duration)
            ElseIf durationType = 3 Then
                ' Type 3 ignores the base month and day: a duration of 2 always gives December 31
                ' of the base year plus 2.
                dblRet = New Date(dblBaseDate.Year + duration, 12, 31)
            ElseIf durationType = 4 Then

                dblRet = dblBaseDate.AddYears(duration)
            Else

                ' Any other value is taken as a YEARTYPEID, and the month and day of that year
                ' type's STARTDATE become the target month and day.
                Dim dtYearTypeDate As DataTable
                Dim intMonth As Integer
                Dim intDay As Integer

                dtYearTypeDate = objDB.cmdDataTable("SELECT MONTH(STARTDATE) AS MONTH,DAY(STARTDATE) AS DAY FROM RTNYEARTYPE WHERE YEARTYPEID=" & CStr(durationType) & "")
                ' Rows(0) throws when the year type has no row; the Catch logs it and the
                ' displayed date is left unchanged.
                intMonth = dtYearTypeDate.Rows(0).Item("MONTH")
                intDay = dtYearTypeDate.Rows(0).Item("DAY")

                ' The base month is compared with the month before the year start. With a start of
                ' month 7 and duration 1, base month 8 (or 7) gives base year + 2, while base
                ' months 3 or 6 give base year + 1. When the start month is 1, every base month
                ' takes this first branch. New Date throws, and the Catch logs it, if the day does
                ' not exist in the target month, such as February 29 in a non-leap year.
                If dblBaseDate.Month > intMonth - 1 Then
                    dblRet = New Date(dblBaseDate.Year + duration + 1, intMonth, intDay)
                ElseIf dblBaseDate.Month < intMonth - 1 Then
                    dblRet = New Date(dblBaseDate.Year + duration, intMonth, intDay)
                ElseIf dblBaseDate.Month = intMonth - 1 Then

                    dblRet = New Date(dblBaseDate.Year + duration, intMonth, intDay)

                End If

            End If
            ' Every branch assigns dblRet before this point. The date is written as text in the
            ' current culture's format.
            txtDispdate.Text = CType(dblRet, String)

        Catch ex As Exception
            ' All handlers here use this pattern: the full exception text is logged, and it is
            ' shown to the user only when show_error is True.
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The custom field data is pushed back first. Position 4 of the audit string is set only for
    ''' changes made by the user.
    ''' </summary>
    Private Sub CustomFieldsCtrl_CustomFieldValueChanged(ByVal irow As Integer, ByVal col As DevExpress.XtraGrid.Columns.GridColumn, ByVal value As Object) Handles CustomFieldsCtrl.CustomFieldValueChanged
        Try
            SetFiledata()
            If blnNotLoad Then 'if value changes by user
                ' strAuditString holds one character per tracked field. Insert with the integer 1
                ' writes "1", so "00000000" becomes "00001000". The string must be at least five
                ' characters long, or Remove throws and the Catch logs it.
                strAuditString = strAuditString.Remove(4, 1)
                strAuditString = strAuditString.Insert(4, 1)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub SetFiledata()
        Try
            ' When several records are indexed at once, the custom field control is given
            ' "MULTIPLE" instead of a record id.
            If intCallFrom = 2 AndAlso isMultipleRecords = "M" Then ' indexing  for multiple selected records
                'this function to update the custom fields same for all selected records.
                CustomFieldsCtrl.setFiledetailspCFdata("MULTIPLE")
            Else
                'this function to update custom fields.
                CustomFieldsCtrl.setFiledetailspCFdata(strRecordId)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub frmOpVault_NewCabinetFolder(ByVal blnIsFolder As Boolean, ByVal strpath As String) Handles frmOpVault.NewCabinetFolder
    End Sub
    Private Sub cmdSaveToRecord_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmdSaveToRecord.ButtonClick
        Try
            ' After OK, the first entries of arrIDPath and arrNamePath describe the chosen
            ' location as an id path and a name path.
            frmOpVault = New OpenVault.frmOpenvault(strUserId, "SCAN", "", False, "*.msg", "DV", False, intCallRention)
            If frmOpVault.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim strSelectedpath As String
                Dim FolderName As String = frmOpVault.arrIDPath(0)
                ' The folder id is the last segment after the final backslash, so "\A\B\C" gives
                ' "C". That folder must exist and the user must hold the NEWFILE right on it.
                FolderName = FolderName.Substring(FolderName.LastIndexOf("\") + 1)
                If IsFileFolderExist(FolderName) Then
                    If FileFolderRight(FolderName, ModRecordMgmt.RIGHT.NEWFILE, Nothing) Then
                        Dim strFolderName As String
                        ' The display name drops everything up to and including the first
                        ' backslash, so "Root\Sub\Leaf" shows as "Sub\Leaf".
                        strFolderName = frmOpVault.arrNamePath(0).ToString.Substring(frmOpVault.arrNamePath(0).ToString.IndexOf("\") + 1)
                        strSelectedpath = frmOpVault.arrIDPath(0).ToString
                        If strSelectedpath.StartsWith("\") Then strSelectedpath = strSelectedpath.Substring(1, strSelectedpath.Length - 1)
                        Me.cmdSaveToRecord.Text = strFolderName
                        ' The button shows the readable name while its Tag keeps the last id
                        ' segment, taken the same way as FolderName.
                        Me.cmdSaveToRecord.Tag = IO.Path.GetFileName(strSelectedpath.ToString)
                        frmOpVault.Dispose()
                    Else
                        XtraMessageBox.Show(Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Else
                    XtraMessageBox.Show(Message("RT68"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        Finally
            ' Finally runs on every exit, including the Exit Sub paths and a cancelled dialog, so
            ' the vault form is always disposed here.
            If frmOpVault IsNot Nothing Then frmOpVault.Dispose()
        End Try
    End Sub
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Try
            ' intViewCurrRecord indexes arrRecList in viewing order, while intCurrRecord is the
            ' matching row index in the backing table. For ids {"A","B","C"}, moving from 0 to 1
            ' looks up FILEID 'B', and IndexOf returns that row's table position, which may differ
            ' from 1.
            intViewCurrRecord = intViewCurrRecord + 1
            ' For intCallFrom 2, neither branch runs and intCurrRecord is left unchanged.
            If (intCallFrom = 0 OrElse intCallFrom = 3) Then 'If Call from frm search then look up in dt
                intCurrRecord = dtrecords.Rows.IndexOf(dtrecords.Select(String.Format("FILEID='{0}'", arrRecList.Item(intViewCurrRecord)))(0))
            ElseIf intCallFrom = 1 Then 'If Call from Main form
                intCurrRecord = dtrecordsCollFromMain.Rows.IndexOf(dtrecordsCollFromMain.Select(String.Format("FILEID='{0}'", arrRecList.Item(intViewCurrRecord)))(0))
            End If
            DisplayRecords()
            ' Only records whose series SERIESDEPENDSON value is not "-1" get the auto-series
            ' display. The FILEID is quote-escaped for the query. The display call runs after
            ' DisplayRecords and uses strRecordId, not the list entry.
            If objDB.cmdExecuteScalar("SELECT RS.SERIESDEPENDSON FROM RTNRECORDS R INNER JOIN RTNRECORDSERIES RS ON RS.SERIESID= R.SERIESID WHERE R.FILEID='" & Replace(CStr(arrRecList.Item(intViewCurrRecord)), "'", "''") & "'", False) <> "-1" Then

                DisplayRecordsWithAutoSeries(strRecordId)

            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        Try
            ' Mirrors cmdNext_Click, stepping one place back in arrRecList and using the same
            ' table lookup and auto-series check.
            intViewCurrRecord = intViewCurrRecord - 1
            If (intCallFrom = 0 OrElse intCallFrom = 3) Then 'If Call from frm search then look up in dt
                intCurrRecord = dtrecords.Rows.IndexOf(dtrecords.Select(String.Format("FILEID='{0}'", arrRecList.Item(intViewCurrRecord)))(0))
            ElseIf intCallFrom = 1 Then 'If Call from Main form
                intCurrRecord = dtrecordsCollFromMain.Rows.IndexOf(dtrecordsCollFromMain.Select(String.Format("FILEID='{0}'", arrRecList.Item(intViewCurrRecord)))(0))
            End If
            DisplayRecords()
            If objDB.cmdExecuteScalar("SELECT RS.SERIESDEPENDSON FROM RTNRECORDS R INNER JOIN RTNRECORDSERIES RS ON RS.SERIESID= R.SERIESID WHERE R.FILEID='" & Replace(CStr(arrRecList.Item(intViewCurrRecord)), "'", "''") & "'", False) <> "-1" Then

                DisplayRecordsWithAutoSeries(strRecordId)

            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub txtName_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.EditValueChanged
        Try
            If blnNotLoad Then 'if value changes by user
                ' Position 0 of the audit string tracks the name field.
                strAuditString = strAuditString.Remove(0, 1)
                strAuditString = strAuditString.Insert(0, 1)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub txtRecDesc_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRecDesc.EditValueChanged
        Try
            If blnNotLoad Then 'if value changes by user
                ' Position 1 tracks the description.
                strAuditString = strAuditString.Remove(1, 1)
                strAuditString = strAuditString.Insert(1, 1)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub LkpHoldtype_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LkpHoldtype.EditValueChanged
        Try
            If blnNotLoad Then 'if value changes by user
                ' Position 5 tracks the hold type.
                strAuditString = strAuditString.Remove(5, 1)
                strAuditString = strAuditString.Insert(5, 1)
            End If
            ' An unset or empty lookup value makes the hold reason read-only.
            If Me.LkpHoldtype.EditValue = "" Then
                Me.txtHoldReason.Properties.ReadOnly = True
            Else
                Me.txtHoldReason.Properties.ReadOnly = False
            End If
            ' Clearing the reason raises txtHoldReason's own change event when the text was not
            ' already empty, so a user change of hold type can also set position 6.
            Me.txtHoldReason.Text = ""
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub txtHoldReason_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHoldReason.EditValueChanged
        Try
            If blnNotLoad Then 'if value changes by user
                ' Position 6 tracks the hold reason.
                strAuditString = strAuditString.Remove(6, 1)
                strAuditString = strAuditString.Insert(6, 1)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub CmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRecordSeriesSelect.Click
        Try
            ' The Using block disposes the selection dialog. Only OK copies the chosen series id
            ' into lkpRecordSeries.
            Using frmRTNSeriesSelect As New frmRTNRecordSeriesSelect(frmRTNRecordSeriesSelect.LoadSeriesType.BasedOnProfile)
                frmRTNSeriesSelect.SetCheckMark = False
                If frmRTNSeriesSelect.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.lkpRecordSeries.EditValue = frmRTNSeriesSelect.getSeriesID
                End If
            End Using
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub
    Private Sub txtVolume_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVolume.EditValueChanged
        Try
            If blnNotLoad Then 'if value changes by user
                ' Position 7 tracks the volume.
                strAuditString = strAuditString.Remove(7, 1)
                strAuditString = strAuditString.Insert(7, 1)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub txtVolume_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVolume.Validated
        Try
            ' Text that is not numeric, such as "12a", is cleared, while "3.5" or blank text is
            ' kept. Clearing raises EditValueChanged, which sets position 7 when blnNotLoad is
            ' True.
            If IsNumeric(Me.txtVolume.Text.Trim) = False Then
                If Me.txtVolume.Text.Trim <> "" Then
                    Me.txtVolume.Text = ""
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#Region "Function to chk file/folder under workflow approval"
    ''' <summary>
    ''' Function to chk file/folder under workflow approval
    ''' </summary>
    ''' <param name="strFileID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsFileUnderWorkflowProcess(ByVal strFileID As String) As Boolean
        Try
            ' A 15-character id is treated as a folder and reported as not under workflow without
            ' asking the database.
            If strFileID.Length = 15 Then ' Folder
                Return False
            Else
                Dim strResult As String
                ' Only the result "T" counts as under workflow. Any other value, or an exception,
                ' gives False.
                strResult = objDB.cmdExecuteScalar("SELECT DBO.ISFILEFOLDERUNDERWORKFLOW(0,'" & strFileID.Replace("'", "''") & "')", False)
                If strResult = "T" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            WriteLogError(LogLocation.All, ex)
            Return False
        End Try
    End Function
#End Region


    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim blnReturn As Boolean

        Try
            ' Removal requires the EDITDELETERECORD right. Records under workflow are refused
            ' before any confirmation is shown.
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then

                'Check Under workflow
                If IsFileUnderWorkflowProcess(Me.txtRecordID.Text.Trim) Then
                    XtraMessageBox.Show("Selected document is under workflow process and cannot be deleted.", strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If


                'check the "is file folder based on its tag value" so that related msg will be displayed
                If txtRecordID.Tag.Trim = "1" Then
                    'If check file then look up in file messages
                    If XtraMessageBox.Show(Me, Message("RT18"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' Tag "1" selects the file prompt and "2" the folder prompt, and No is the
                        ' default button. With any other tag, blnReturn stays False, nothing is
                        ' removed, and the redisplay below still runs.
                        blnReturn = True
                    End If

                ElseIf txtRecordID.Tag.trim = "2" Then
                    'If check folder then look up in folder messages
                    If XtraMessageBox.Show(Me, Message("RT19"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        blnReturn = True
                    End If
                End If

                'if retured true then remove selected item 
                If blnReturn Then

                    'Prepare procedure for the LOG activity for the Remove 
                    arrParam = New ArrayList
                    ' The parameter names and values are paired by position.
                    ' APPLYTOSUBFILESANDFOLDERS receives the selected index of the radio group.
                    arrValue = New ArrayList

                    arrParam.Add("DOCUMENTTYPE")
                    arrValue.Add(txtRecordID.Tag.Trim)

                    arrParam.Add("FID")
                    arrValue.Add(txtRecordID.Text.Trim)

                    arrParam.Add("USERID")
                    arrValue.Add(strUserId)

                    arrParam.Add("APPLYTOSUBFILESANDFOLDERS")
                    arrValue.Add(rbnApplySubFileFolders.SelectedIndex)

                    Dim blnOwnLocalTran As Boolean
                    'Procedure call for the LOG activity for the Remove 
                    Try
                        ' An already open transaction is joined instead of nested, and only a
                        ' transaction opened here is committed or rolled back.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnOwnLocalTran = True
                        Else
                            blnOwnLocalTran = False
                        End If

                        objDB.storeProcedureNonQuery("RTNREMOVERECORD", arrParam, arrValue)

                        ' When an outer transaction was joined, the list, the table and
                        ' intTotalrecord are not updated here.
                        If blnOwnLocalTran = True AndAlso objDB.blnTran Then
                            objDB.CommitTran()

                            'remove the selected record from the collection(arrRecList) record list through its id and remove from dt
                            'for the main form Search , if call through indexing then look its id in another dt(dtrecordsCollFromMain). 
                            If intCallFrom = 1 Then
                                ' ArrayList.Remove drops the first entry equal to the FILEID.
                                ' Select then finds the same row, so both collections lose that
                                ' record and intCurrRecord now points at the row that followed it.
                                arrRecList.Remove(dtrecordsCollFromMain.Rows(intCurrRecord).Item("FILEID"))
                                dtrecordsCollFromMain.Rows.Remove(dtrecordsCollFromMain.Select(String.Format("FILEID= '{0}'", dtrecordsCollFromMain.Rows(Me.intCurrRecord).Item("FILEID")))(0))
                            Else
                                arrRecList.Remove(dtrecords.Rows(intCurrRecord).Item("FILEID"))
                                dtrecords.Rows.Remove(dtrecords.Select(String.Format("FILEID= '{0}'", dtrecords.Rows(Me.intCurrRecord).Item("FILEID")))(0))
                            End If

                            intTotalrecord = intTotalrecord - 1
                        End If

                    Catch ex As Exception
                        ' On failure, the handler rolls back its own transaction, shows the
                        ' message, and exits before any redisplay.
                        If blnOwnLocalTran = True AndAlso objDB.blnTran Then
                            objDB.RollbackTran()
                        End If
                        WriteLog(ex.ToString)
                        XtraMessageBox.Show(Me, ex.Message, strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try

                End If

                'if total record is zero then close the windows form
                If intTotalrecord = 0 Then
                    ' With 3 records, removing index 0 leaves 2 and shows the record that moved
                    ' into index 0. Removing index 2 leaves 2, and since 2 < 2 is false, the
                    ' display wraps to the first record.
                    Me.Close()
                ElseIf intCurrRecord < intTotalrecord Then
                    DisplayRecords()
                Else
                    intCurrRecord = 0
                    intViewCurrRecord = 0
                    DisplayRecords()

                End If

            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub cmdSearchRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchRecord.Click
        Try
            ' The current record is only redisplayed; no index changes.
            DisplayRecords()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdCheckInOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCheckInOut.Click
        Try
            If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) = True Then
                Dim alist As New ArrayList
                ' Only 10-character ids can be checked in or out, so other ids do nothing here.
                If strRecordId.Length = 10 Then
                    alist.Add(strRecordId)
                    ' A Tag of 0 opens check-out and 1 opens check-in. An OK result from either
                    ' dialog closes this form.
                    If CShort(cmdCheckInOut.Tag) = 0 Then ' chk box is unchecked then check-out
                        Using frmCheckout As New frmRTNCheckoutRecord(alist)
                            If frmCheckout.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                Me.Close()
                            End If
                        End Using
                    ElseIf CShort(cmdCheckInOut.Tag) = 1 Then 'chk box is checked then check_in
                        Using frmCheckin As New frmRTNCheckInRecord(alist)
                            If frmCheckin.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                Me.Close()
                            End If
                        End Using
                    End If
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    'This close windows form
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Setting DialogResult closes the form when it was shown modally and returns Cancel to the
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

End Class
