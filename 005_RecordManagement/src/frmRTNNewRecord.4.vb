' Loads one or several records into this form's controls, choosing the data source from the shared
' intCallFrom mode and reading records through objDB stored procedures. DisplayRecords fills or
' rebuilds the shared dtrecords table and sets strRecordId. It then copies the row at intRecordCnt
' into the fields, loads the custom-field control for that record (or for the "MULTIPLE" key), and
' finally enables the Next/Previous buttons from intViewCurrRecord and intTotalrecord.
' ButtonEnableDisable applies the same button rule on its own. FIllRecord refills the fields for
' the current strRecordId from a separate query. Every method logs exceptions with WriteLog and
' shows them only when show_error is set.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.Data
Imports DevExpress.Text
Imports DVCommon.ModMain

Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub DisplayRecords()

        ' The name box is locked before any branch runs, so it stays disabled even when a branch
        ' below exits early without loading anything.
        txtName.Enabled = False
        Dim intRecordCnt As Integer
        Dim dtRecord As New DataTable
        Dim drrecord As DataRow
        Try
            ' Modes 0 and 3 read the already loaded dtrecords at intCurrRecord. Modes 1, 2 and 4
            ' replace dtrecords with fresh query results and then show its first row.
            If intCallFrom = 0 Then
                intRecordCnt = intCurrRecord

                strRecordId = dtrecords.Rows(intRecordCnt)!FILEID

            ElseIf intCallFrom = 1 Then
                ' arrParam and arrValue are shared fields, so each query builds new lists rather
                ' than reusing what an earlier call left behind.
                arrParam = New ArrayList
                arrValue = New ArrayList
                strRecordId = dtrecordsCollFromMain.Rows(intCurrRecord)!FILEID
                arrParam.Add("FID")
                arrValue.Add(strRecordId)
                arrParam.Add("UID")
                arrValue.Add(strUserId)
                dtrecords = objDB.storeProcedureDataTable("RTNGETRECORD", arrParam, arrValue, Nothing)
                ' When the record is not found, the sub returns and leaves every field as it was,
                ' apart from the name box locked above.
                If dtrecords.Rows.Count = 0 Then
                    Exit Sub
                End If
                intRecordCnt = 0
            ElseIf intCallFrom = 2 Then
                arrParam = New ArrayList
                arrValue = New ArrayList
                Dim DTCollectRecord As New DataTable
                ' dtrecords is rebuilt from nothing. Each RTNGETRECORD result for a collected
                ' FILEID is merged into it, and strRecordId ends up holding the last collected id.
                dtrecords = New DataTable
                For i = 0 To dtrecordsCollFromMain.Rows.Count - 1
                    arrParam.Clear()
                    arrValue.Clear()
                    strRecordId = dtrecordsCollFromMain.Rows(i)!FILEID
                    arrParam.Add("FID")
                    arrValue.Add(dtrecordsCollFromMain.Rows(i)!FILEID)
                    arrParam.Add("UID")
                    arrValue.Add(strUserId)
                    DTCollectRecord = objDB.storeProcedureDataTable("RTNGETRECORD", arrParam, arrValue, Nothing)
                    dtrecords.Merge(DTCollectRecord)
                Next
                For k = 0 To dtrecordsCollFromMain.Rows.Count - 1
                    ' This looks up the merged row for each collected FILEID, so the row from the
                    ' collection overwrites the queried values. A FILEID with no query result gets
                    ' a new row instead, so dtrecords ends with a row for every collected id.
                    Dim dr() As DataRow = dtrecords.Select("FILEID = '" + dtrecordsCollFromMain.Rows(k)!FILEID + "'")
                    If dr.Length > 0 Then
                        ' Update existing record
                        drrecord = dr(0)
                        drrecord("FILEID") = dtrecordsCollFromMain.Rows(k)!FILEID
                        drrecord("FILENAME") = dtrecordsCollFromMain.Rows(k)!FILENAME
                        drrecord("FOLDERID") = dtrecordsCollFromMain.Rows(k)!FOLDERID
                        ' Both GetPath results are trimmed and split on '>', and the second piece
                        ' is kept. If the folder's piece is the text FALSE, the piece for the file
                        ' id is used. A result with no '>' throws here and ends in the Catch.
                        drrecord("NAMEPATH") = IIf(GetPath(dtrecordsCollFromMain.Rows(k)!FOLDERID, "N").ToString.Trim.Split(">")(1) = "FALSE", GetPath(dtrecordsCollFromMain.Rows(k)!FILEID, "N").ToString.Trim.Split(">")(1), GetPath(dtrecordsCollFromMain.Rows(k)!FOLDERID, "N").ToString.Trim.Split(">")(1))
                        drrecord("HOLDTYPENAME") = ""

                        drrecord("FILEDESC") = dtrecordsCollFromMain.Rows(k)!FILEDESC
                        ' Every row matched or added in this loop gets CHECKOUTUSER 2. Because
                        ' that is not 0, the checkout labels further down stay hidden for it.
                        drrecord("CHECKOUTUSER") = 2
                        ' AcceptChanges marks the edited rows as unchanged in dtrecords.
                        dtrecords.AcceptChanges()
                    Else
                        ' Create a new record if not found
                        drrecord = dtrecords.NewRow()
                        drrecord("FILEID") = dtrecordsCollFromMain.Rows(k)!FILEID
                        drrecord("FILENAME") = dtrecordsCollFromMain.Rows(k)!FILENAME
                        drrecord("FOLDERID") = dtrecordsCollFromMain.Rows(k)!FOLDERID
                        drrecord("NAMEPATH") = IIf(GetPath(dtrecordsCollFromMain.Rows(k)!FOLDERID, "N").ToString.Trim.Split(">")(1) = "FALSE", GetPath(dtrecordsCollFromMain.Rows(k)!FILEID, "N").ToString.Trim.Split(">")(1), GetPath(dtrecordsCollFromMain.Rows(k)!FOLDERID, "N").ToString.Trim.Split(">")(1))
                        drrecord("HOLDTYPENAME") = ""
                        drrecord("FILEDESC") = dtrecordsCollFromMain.Rows(k)!FILEDESC
                        drrecord("CHECKOUTUSER") = 2

                        dtrecords.Rows.Add(drrecord)
                    End If
                Next
                intRecordCnt = 0

                ' If any row has a FILEID beginning with FD or has a non-empty SERIESID,
                ' btnRemoveAll takes cmdRemove's place on screen and cmdRemove is hidden.
                If dtrecords.Select("FILEID LIKE 'FD%'").Count > 0 OrElse dtrecords.Select("SERIESID <> ''").Count <> 0 Then
                    btnRemoveAll.Visible = True
                    btnRemoveAll.Location = cmdRemove.Location
                    cmdRemove.Visible = False
                End If
            ElseIf intCallFrom = 3 Then
                intRecordCnt = intCurrRecord
                strRecordId = dtrecords.Rows(intRecordCnt)!FILEID
            ElseIf intCallFrom = 4 Then
                ' Mode 4 loads a record from the id typed in txtRecordID. Blank input returns
                ' without changing anything.
                If txtRecordID.Text.Trim = "" Then
                    Exit Sub
                Else
                    arrParam = New ArrayList
                    arrValue = New ArrayList
                    ' The length test uses the untrimmed text. A leading FL, in any case, is
                    ' stripped and the rest is zero-padded to 8 characters. For example, "fl123"
                    ' and "123" both become "FL00000123". Input longer than 10 characters clears
                    ' the fields instead.
                    If (txtRecordID.Text.Length <= 10) Then
                        If txtRecordID.Text.Trim.ToUpper.StartsWith("FL") Then
                            strRecordId = "FL" + txtRecordID.Text.Trim.Substring(2, txtRecordID.Text.Trim.Length - 2).PadLeft(8, "0")
                        Else
                            strRecordId = "FL" + txtRecordID.Text.Trim.PadLeft(8, "0")
                        End If
                        arrParam.Add("FID")
                        arrValue.Add(strRecordId)
                        arrParam.Add("UID")
                        arrValue.Add(strUserId)
                        dtrecords = objDB.storeProcedureDataTable("RTNGETRECORD", arrParam, arrValue, Nothing)
                        intRecordCnt = 0
                        ' Check in/out is only allowed when exactly one record comes back. Zero or
                        ' several rows clear the fields and stop.
                        If dtrecords.Rows.Count = 1 Then
                            cmdCheckInOut.Enabled = True
                        Else
                            cmdCheckInOut.Enabled = False
                            ClearFiledsValues()
                            Exit Sub
                        End If
                    Else
                        cmdCheckInOut.Enabled = False
                        ClearFiledsValues()
                        Exit Sub
                    End If
                End If
            End If

            ' For a multi-record selection, the text fields show the strMultiple placeholder. The
            ' folder path comes from the first row, and series, dates, hold and volume are blanked
            ' because no single value applies.
            If intCallFrom = 2 AndAlso isMultipleRecords = "M" Then
                txtRecordID.Text = strMultiple
                txtRecordID.Tag = strMultiple
                lblRecordTypeValue.Text = My.Resources.Record_Type_Digital
                lblVolume.Visible = False
                txtVolume.Visible = False
                cmdRemove.Text = My.Resources.ButtonCaptionRemove
                lblRecordTypeValue.Tag = 2
                txtName.Text = strMultiple
                txtName.Tag = strMultiple
                txtRecDesc.Text = strMultiple
                cmdSaveToRecord.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                cmdSaveToRecord.Text = dtrecords.Rows(intRecordCnt)!NAMEPATH.ToString.Trim
                cmdSaveToRecord.Tag = dtrecords.Rows(intRecordCnt)!FOLDERID.ToString.Trim
                lkpRecordSeries.Tag = ""
                lkpRecordSeries.EditValue = ""
                txtSeriesDesc.Text = ""
                dtEditBasedate.EditValue = ""
                txtDispdate.Text = ""
                lblRTNDurationValue.Text = ""
                LkpHoldtype.EditValue = ""
                txtHoldReason.Text = ""
                txtVolume.Text = ""

                ' The labels show only when CHECKOUTUSER is 0. Rows built in mode 2 hold 2, so the
                ' labels are hidden for them.
                If dtrecords.Rows(intRecordCnt)!CHECKOUTUSER = 0 Then
                    lblCheckOut.Visible = True
                    lblCoUserValue.Visible = True
                    lblDueDate.Visible = True
                    lblDueDateValue.Visible = True
                Else
                    lblCheckOut.Visible = False
                    lblCoUserValue.Visible = False
                    lblDueDate.Visible = False
                    lblDueDateValue.Visible = False
                End If

                If dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE IsNot DBNull.Value AndAlso dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE = 2 AndAlso intCallFrom = 4 Then
                    cmdCheckInOut.Visible = False
                End If
                ' The custom-field control is prepared in this order: data set first, then
                ' lookups, then values. Here it uses the "MULTIPLE" key rather than a record id.
                CustomFieldsCtrl.createDSFl_CF()
                CustomFieldsCtrl.GetLookupData("MULTIPLE", False, False)
                CustomFieldsCtrl.setFiledetailspCFdata("MULTIPLE")
                ' Returning here skips the navigation block below, so the Next/Previous buttons
                ' keep their current state in this path.
                Exit Sub

            Else
                ' The record id box's Tag keeps the raw DOCUMENTTYPE, and lblRecordTypeValue.Tag
                ' keeps the normalized 1 or 2.
                txtRecordID.Text = dtrecords.Rows(intRecordCnt)!FILEID
                txtRecordID.Tag = dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE
                ' A null, empty or 2 DOCUMENTTYPE is shown as digital, with Remove and no volume.
                ' Any other value is shown as physical, with Delete and the volume field visible.
                If dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE Is DBNull.Value OrElse dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE = "" OrElse dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE = 2 Then
                    lblRecordTypeValue.Text = My.Resources.Record_Type_Digital
                    cmdRemove.Text = My.Resources.ButtonCaptionRemove
                    lblRecordTypeValue.Tag = 2
                    lblVolume.Visible = False
                    txtVolume.Visible = False
                Else
                    lblRecordTypeValue.Text = My.Resources.Record_Type_Physical
                    cmdRemove.Text = My.Resources.ButtonCaptionDelete
                    lblRecordTypeValue.Tag = 1
                    lblVolume.Visible = True
                    txtVolume.Visible = True
                End If

                txtName.Text = dtrecords.Rows(intRecordCnt)!FILENAME
                txtName.Tag = dtrecords.Rows(intRecordCnt)!FILENAME
                ' The IIf calls below turn a DBNull column into an empty string before it reaches
                ' a text control. IIf evaluates both branches, so the column is read either way.
                txtRecDesc.Text = IIf((dtrecords.Rows(intRecordCnt)!FILEDESC Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!FILEDESC)

                cmdSaveToRecord.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                cmdSaveToRecord.Text = dtrecords.Rows(intRecordCnt)!NAMEPATH.ToString.Trim
                cmdSaveToRecord.Tag = dtrecords.Rows(intRecordCnt)!FOLDERID.ToString.Trim

                lkpRecordSeries.Tag = IIf((dtrecords.Rows(intRecordCnt)!SERIESID Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!SERIESID)
                lkpRecordSeries.EditValue = IIf((dtrecords.Rows(intRecordCnt)!SERIESID Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!SERIESID)
                txtSeriesDesc.Text = IIf((dtrecords.Rows(intRecordCnt)!SERIESDESC Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!SERIESDESC)

                ' When the row has no base-date label, the label keeps whatever text it already
                ' shows.
                lblBasedate.Text = IIf((dtrecords.Rows(intRecordCnt)!BASEDATELABEL Is DBNull.Value), lblBasedate.Text, dtrecords.Rows(intRecordCnt)!BASEDATELABEL)
                dtEditBasedate.EditValue = IIf((dtrecords.Rows(intRecordCnt)!BASEDATE Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!BASEDATE)

                txtDispdate.Text = IIf((dtrecords.Rows(intRecordCnt)!DISPOSITIONDATE Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!DISPOSITIONDATE)

                lblRTNDurationValue.Text = IIf((dtrecords.Rows(intRecordCnt)!YEARLABEL Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!YEARLABEL)
                LkpHoldtype.EditValue = IIf((dtrecords.Rows(intRecordCnt)!HOLDID Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!HOLDID)
                txtHoldReason.Text = IIf((dtrecords.Rows(intRecordCnt)!HOLDREASON Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!HOLDREASON)
                txtVolume.Text = IIf((dtrecords.Rows(intRecordCnt)!VOLUME Is DBNull.Value), "", dtrecords.Rows(intRecordCnt)!VOLUME)



                ' A CHECKOUTUSER of 0 means the record is checked out. RTNGETCORECORD is then run
                ' in mode 3 for this FILEID, with null start and end dates, and the first returned
                ' row supplies the user and due date. An empty result throws at Rows(0), and the
                ' Catch logs it, leaving the fields after this point unchanged.
                If dtrecords.Rows(intRecordCnt)!CHECKOUTUSER = 0 Then
                    lblCheckOut.Visible = True
                    lblCoUserValue.Visible = True
                    lblDueDate.Visible = True
                    lblDueDateValue.Visible = True
                    Dim dtRTNCORECORDTEMP As New DataTable
                    arrParam = New ArrayList
                    arrValue = New ArrayList
                    arrParam.Add("INTMODE")
                    arrValue.Add(3)
                    arrParam.Add("RID")
                    arrValue.Add(dtrecords.Rows(intRecordCnt)!FILEID)
                    arrParam.Add("STARTDATE")
                    arrValue.Add(DBNull.Value)
                    arrParam.Add("ENDDATE")
                    arrValue.Add(DBNull.Value)
                    objDB.storeProcedureDataTable("RTNGETCORECORD", dtRTNCORECORDTEMP, arrParam, arrValue, Nothing)
                    lblCoUserValue.Text = dtRTNCORECORDTEMP.Rows(0)!USERNAME
                    lblDueDateValue.Text = dtRTNCORECORDTEMP.Rows(0)!RECORDDUEDATE
                    dtRTNCORECORDTEMP.Dispose()
                    ' In mode 4 the button becomes Check In with Tag 1. The Else branch makes it
                    ' Check Out with Tag 0, so the handler can tell the action from the Tag.
                    If intCallFrom = 4 Then
                        cmdCheckInOut.Text = My.Resources.Col_CheckIn_Cap
                        cmdCheckInOut.Tag = 1
                        cmdCheckInOut.Visible = True
                    End If
                Else
                    lblCheckOut.Visible = False
                    lblCoUserValue.Visible = False
                    lblDueDate.Visible = False
                    lblDueDateValue.Visible = False
                    If intCallFrom = 4 Then
                        cmdCheckInOut.Text = My.Resources.Col_CheckOut_Cap
                        cmdCheckInOut.Tag = 0
                        cmdCheckInOut.Visible = True
                    End If
                End If

                ' In mode 4, digital records (DOCUMENTTYPE 2) never show the check in/out button,
                ' whatever the checkout state.
                If dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE IsNot DBNull.Value AndAlso dtrecords.Rows(intRecordCnt)!DOCUMENTTYPE = 2 AndAlso intCallFrom = 4 Then
                    cmdCheckInOut.Visible = False
                End If
                CustomFieldsCtrl.createDSFl_CF()
                ' Custom fields use strRecordId, which each mode above has set to the FILEID of
                ' the record being shown.
                CustomFieldsCtrl.GetLookupData(strRecordId, False, False)
                CustomFieldsCtrl.setFiledetailspCFdata(strRecordId)
            End If
            ' Mode 2 shows a set of records at once, so paging is hidden rather than disabled.
            If intCallFrom = 2 Then
                cmdNext.Visible = False
                cmdPrevious.Visible = False
            Else
                ' intViewCurrRecord is a zero-based position within intTotalrecord. For example,
                ' position 4 of 5 disables Next, and position 0 disables Previous.
                If intViewCurrRecord + 1 = intTotalrecord Then
                    cmdNext.Enabled = False
                Else
                    cmdNext.Enabled = True
                End If

                If intViewCurrRecord = 0 Then
                    cmdPrevious.Enabled = False
                Else
                    cmdPrevious.Enabled = True
                End If

                ' With a single record, both buttons are disabled regardless of position.
                If intTotalrecord = 1 Then
                    cmdNext.Enabled = False
                    cmdPrevious.Enabled = False
                End If
            End If

        Catch ex As Exception
            ' Errors are always logged. The full exception text is shown to the user only when
            ' show_error is True.
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This applies the same paging rule that ends DisplayRecords, so the buttons can be refreshed
    ''' without reloading the fields.
    ''' </summary>
    Private Sub ButtonEnableDisable()
        Try
            If intCallFrom = 2 Then
                cmdNext.Visible = False
                cmdPrevious.Visible = False
            Else
                If intViewCurrRecord + 1 = intTotalrecord Then
                    cmdNext.Enabled = False
                Else
                    cmdNext.Enabled = True
                End If

                If intViewCurrRecord = 0 Then
                    cmdPrevious.Enabled = False
                Else
                    cmdPrevious.Enabled = True
                End If

                ' This check comes last so that it overrides the position checks when only one
                ' record exists.
                If intTotalrecord = 1 Then
                    cmdNext.Enabled = False
                    cmdPrevious.Enabled = False
                End If
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' This refreshes the fields for the current strRecordId through GETALL (INTID 14) and does
    ''' nothing for ids that do not start with FL. It leaves txtRecordID, the record type and the
    ''' checkout labels alone.
    ''' </summary>
    Private Sub FIllRecord()
        Dim dsrecords As New DataSet
        Try
            If strRecordId.StartsWith("FL") Then
                arrParam = New ArrayList
                arrValue = New ArrayList
                arrParam.Add("INTID")
                arrValue.Add(14)
                arrParam.Add("FID")
                arrValue.Add(strRecordId)
                arrParam.Add("UID")
                arrValue.Add(strUserId)

                objDB.storeProcedureDataset("GETALL", dsrecords, arrParam, arrValue, "RECORDS", Nothing)
                ' Only the first row of the RECORDS table is read. An empty result throws here and
                ' goes to the Catch.
                txtName.Text = dsrecords.Tables("RECORDS").Rows(0)!FILENAME
                txtRecDesc.Text = IIf((dsrecords.Tables("RECORDS").Rows(0)!FILEDESC Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!FILEDESC)
                cmdSaveToRecord.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                ' Only the part of NAMEPATH after the first '>' is shown. A path without '>'
                ' throws and goes to the Catch.
                cmdSaveToRecord.Text = dsrecords.Tables("RECORDS").Rows(0)!NAMEPATH.ToString.Split(">")(1)
                lkpRecordSeries.Tag = IIf((dsrecords.Tables("RECORDS").Rows(0)!SERIESID Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!SERIESID)
                lkpRecordSeries.EditValue = IIf((dsrecords.Tables("RECORDS").Rows(0)!SERIESID Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!SERIESID)
                txtSeriesDesc.Text = IIf((dsrecords.Tables("RECORDS").Rows(0)!SERIESDESC Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!SERIESDESC)
                ' As in DisplayRecords, a missing base-date label leaves the current label text in
                ' place.
                lblBasedate.Text = IIf((dsrecords.Tables("RECORDS").Rows(0)!BASEDATELABEL Is DBNull.Value), lblBasedate.Text, dsrecords.Tables("RECORDS").Rows(0)!BASEDATELABEL)

                dtEditBasedate.EditValue = IIf((dsrecords.Tables("RECORDS").Rows(0)!BASEDATE Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!BASEDATE)

                txtDispdate.Text = IIf((dsrecords.Tables("RECORDS").Rows(0)!DISPOSITIONDATE Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!DISPOSITIONDATE)
                ' DBNull.ToString gives an empty string, so a null YEARLABEL shows as blank here
                ' without an IIf.
                lblRTNDurationValue.Text = dsrecords.Tables("RECORDS").Rows(0)!YEARLABEL.ToString.Trim
                ' FILENAME and NAMEPATH are not null-checked here. They are expected to hold
                ' values.
                LkpHoldtype.EditValue = IIf((dsrecords.Tables("RECORDS").Rows(0)!HOLDID Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!HOLDID)
                txtHoldReason.Text = IIf((dsrecords.Tables("RECORDS").Rows(0)!HOLDREASON Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!HOLDREASON)
                txtVolume.Text = IIf((dsrecords.Tables("RECORDS").Rows(0)!VOLUME Is DBNull.Value), "", dsrecords.Tables("RECORDS").Rows(0)!VOLUME)
                ' Editing of custom fields is switched on before the control is rebuilt and loaded
                ' for strRecordId, in the same create, lookup, set order used in DisplayRecords.
                CustomFieldsCtrl.AllowEdit = True
                CustomFieldsCtrl.createDSFl_CF()
                CustomFieldsCtrl.GetLookupData(strRecordId, False, False)
                CustomFieldsCtrl.setFiledetailspCFdata(strRecordId)
            End If
            ' The data set is disposed only when no exception occurs, because the Catch does not
            ' dispose it.
            dsrecords.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub
End Class
