' Saves the edits made on this record form by building parallel parameter lists and passing them
' to the RTNUPDATERECORD stored procedure through objDB. Afterwards it resets the form state. When
' it is called from context 3 and a hold type is chosen, it also puts the current record on hold
' through RTNHOLDRECORD. In single mode ("S") it sends the one record matching the ID box and
' copies the new values into that dtrecords row. In multiple mode ("M") it joins FILEID, FILENAME
' and FILEDESC from every dtrecords row into ♠-terminated strings and applies the shared field
' values to all of them. Each database call opens and commits its own transaction only when objDB
' has none open, and rolls back and rethrows on failure.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DVCommon

Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Saves the edited record(s) and puts the record on hold when required.
    ''' </summary>
    Private Sub SaveEditRecord()
        ' The wait dialog is kept in the shared connWait field and is closed both after a
        ' successful save and in the outer Catch, so it does not stay open when the save throws.
        connWait = New WaitDialogForm("", My.Resources.App_PleaseWait, New Size(170, 50), Me)
        Try
            connWait.Show()

            'Insert/Edit Code
            Dim arrColName As New ArrayList()
            ' These lists run in parallel: every parameter adds one entry to arrColName, arrValue,
            ' arrParaDataLength, arrParaType and arrOutLength, in the same order. A new parameter
            ' must therefore be appended to all of them at matching positions. arrOutPara is
            ' passed to the update call without entries.
            Dim arrValue As New ArrayList
            Dim arrParaDataLength As New ArrayList()
            Dim arrParaType As New ArrayList()
            Dim arrOutPara As New ArrayList()
            Dim arrOutType As New ArrayList()
            Dim arrOutLength As New ArrayList()
            ' When no series ID is set yet, it is taken from the series lookup. An empty lookup
            ' becomes "-1", which later maps to a DBNull SERIESID and resets AutoSeriesRecordID
            ' back to "".
            If AutoSeriesRecordID = "" Then
                If lkpRecordSeries.EditValue = Nothing OrElse lkpRecordSeries.EditValue = "" Then
                    AutoSeriesRecordID = "-1"
                Else
                    AutoSeriesRecordID = lkpRecordSeries.EditValue
                End If
            End If
            If isMultipleRecords = "S" Then
                Dim intRow As Integer
                ' Finds the dtrecords row whose FILEID equals the trimmed ID box text, so the
                ' saved values can be written back into it. dr(0) needs at least one match; an
                ' empty result throws, and the outer handler logs the error.
                Dim dr As DataRow() = dtrecords.Select(String.Format("FILEID='{0}'", txtRecordID.Text.Trim))
                intRow = dtrecords.Rows.IndexOf(dr(0))


                arrColName.Add("DOCUMENTTYPE")
                ' Context 2 always sends document type "2"; in every other context the type stored
                ' in the ID box's Tag is sent.
                If intCallFrom = 2 Then
                    arrValue.Add("2")
                Else
                    arrValue.Add(txtRecordID.Tag)
                End If

                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(1)

                arrColName.Add("FID")
                ' Each text value in single mode is followed by "♠", the same terminator that
                ' multiple mode puts after every row's value, so both modes send strings in one
                ' shape.
                arrValue.Add(txtRecordID.Text.Trim & "♠")
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                arrOutLength.Add(11)

                arrColName.Add("FNAME")
                arrValue.Add(txtName.Text.Trim & "♠")
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                ' The FNAME out length is the trimmed text length plus one for the appended ♠; for
                ' example, the name "Box 7" gives 5 + 1 = 6.
                arrOutLength.Add(txtName.Text.Trim.Length + 1)
                ' Writing back into dtrecords keeps the in-memory table in step with what is
                ' saved, without reading the record again.
                dtrecords.Rows(intRow).Item("FILENAME") = txtName.Text.Trim
                arrColName.Add("FDESC")
                arrValue.Add(txtRecDesc.Text.Trim & "♠")
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                arrOutLength.Add(txtRecDesc.Text.Trim.Length + 1)
                dtrecords.Rows(intRow).Item("FILEDESC") = txtRecDesc.Text.Trim

                arrColName.Add("BASEDATE")
                ' An empty base date edit sends DBNull and also clears BASEDATE in the matching
                ' row.
                If dtEditBasedate.EditValue Is Nothing OrElse dtEditBasedate.EditValue.ToString() = "" Then
                    arrValue.Add(DBNull.Value)
                    dtrecords.Rows(intRow).Item("BASEDATE") = DBNull.Value
                Else
                    arrValue.Add(dtEditBasedate.EditValue)
                    dtrecords.Rows(intRow).Item("BASEDATE") = dtEditBasedate.EditValue
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.DateTime)
                arrOutLength.Add(8)

                arrColName.Add("DISPOSITIONDATE")
                ' The disposition date is taken as trimmed text rather than a date value, and
                ' non-empty text is sent as is under a DateTime parameter type.
                If txtDispdate.Text.Trim() Is Nothing OrElse txtDispdate.Text.Trim = "" Then
                    arrValue.Add(DBNull.Value)
                    dtrecords.Rows(intRow).Item("DISPOSITIONDATE") = DBNull.Value
                Else
                    arrValue.Add(txtDispdate.Text.Trim())
                    dtrecords.Rows(intRow).Item("DISPOSITIONDATE") = txtDispdate.Text.Trim()
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.DateTime)
                arrOutLength.Add(8)

                arrColName.Add("SERIESID")
                ' "-1" means no series. After it is mapped to DBNull, the field is reset to "" so
                ' that the next save reads the lookup again.
                If AutoSeriesRecordID = "-1" Then
                    arrValue.Add(DBNull.Value)
                    dtrecords.Rows(intRow).Item("SERIESID") = DBNull.Value
                    AutoSeriesRecordID = ""
                Else
                    arrValue.Add(AutoSeriesRecordID)
                    dtrecords.Rows(intRow).Item("SERIESID") = AutoSeriesRecordID
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Char)
                arrOutLength.Add(10)

                arrColName.Add("HOLDTYPE")
                ' An empty hold type clears HOLDID. HOLDTYPENAME is written only when dtrecords
                ' has that column, so tables without it do not throw here.
                If LkpHoldtype.EditValue = "" Then
                    arrValue.Add(DBNull.Value)
                    dtrecords.Rows(intRow).Item("HOLDID") = DBNull.Value
                    If dtrecords.Columns.Contains("HOLDTYPENAME") Then
                        dtrecords.Rows(intRow).Item("HOLDTYPENAME") = ""
                    End If
                Else
                    arrValue.Add(LkpHoldtype.EditValue)
                    dtrecords.Rows(intRow).Item("HOLDID") = LkpHoldtype.EditValue
                    If dtrecords.Columns.Contains("HOLDTYPENAME") Then
                        dtrecords.Rows(intRow).Item("HOLDTYPENAME") = LkpHoldtype.Text
                    End If
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(10)

                arrColName.Add("HOLDREASON")
                If txtHoldReason.Text = Nothing OrElse txtHoldReason.Text.Trim() = "" Then
                    arrValue.Add(DBNull.Value)
                    dtrecords.Rows(intRow).Item("HOLDREASON") = DBNull.Value
                Else
                    arrValue.Add(txtHoldReason.Text.Trim())
                    dtrecords.Rows(intRow).Item("HOLDREASON") = txtHoldReason.Text.Trim()
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                ' The HOLDREASON out length is the trimmed reason length, which is 0 when no
                ' reason is given.
                arrOutLength.Add(txtHoldReason.Text.Trim.Length)

                ' Both names are added before their two values and their two type and length
                ' entries, keeping the lists aligned with ids first and values second.
                arrColName.Add("CUSTFIELDIDS")
                arrColName.Add("CUSTFIElDVALUES")
                If CustomFieldsCtrl.dsFl_CF.Tables("CUSTOMFIELDS") IsNot Nothing Then
                    ' Selects the custom-field rows whose RECOID equals the trimmed record ID. The
                    ' query is deferred, so each For Each below runs it over the table again and
                    ' sees the rows in the same order.
                    Dim drCustomfields = From N In CustomFieldsCtrl.dsFl_CF.Tables("CUSTOMFIELDS")
                                         Where N("RECOID") = txtRecordID.Text.Trim()
                    Dim CustomFieldids As String = String.Empty
                    For Each myrow As DataRow In drCustomfields
                        ' IDs are joined with a trailing comma; for example, fields 3 and 8 give
                        ' "3,8,".
                        CustomFieldids = $"{CustomFieldids}{myrow("CUSTFIELDID")},"
                    Next
                    arrValue.Add(CustomFieldids)

                    Dim CustomFielValue As String = String.Empty
                    For Each myrow As DataRow In drCustomfields
                        ' Values are trimmed and each is followed by ♠, in the same row order as
                        ' the IDs, so the n-th piece of each string belongs to the same field; for
                        ' example, the values "A" and blank give "A♠♠".
                        CustomFielValue &= myrow("CUSTFIElDVALUE").ToString().Trim() & "♠"
                    Next
                    arrValue.Add(CustomFielValue)
                Else
                    ' When there is no CUSTOMFIELDS table, both custom-field parameters are sent
                    ' as DBNull, matching the two names added above.
                    arrValue.Add(DBNull.Value)
                    arrValue.Add(DBNull.Value)
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(1000)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                arrOutLength.Add(1000)

                arrColName.Add("USERID")
                arrValue.Add(strUserId)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Char)
                arrOutLength.Add(6)

                arrColName.Add("RECORDLOG")
                ' RECORDLOG receives the current audit string, which is reset to "00000000" only
                ' after the update succeeds.
                arrValue.Add(strAuditString)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Char)
                arrOutLength.Add(strAuditString.ToString().Length)

                arrColName.Add("VOLUME")

                ' A blank or zero volume is sent as DBNull. Non-numeric text makes CType throw,
                ' which ends the save in the outer handler before any database call.
                If txtVolume.Text.Trim = Nothing OrElse txtVolume.Text.Trim = "" OrElse CType(txtVolume.Text.Trim, Double) = 0 Then
                    arrValue.Add(DBNull.Value)
                    dtrecords.Rows(intRow).Item("VOLUME") = DBNull.Value
                Else
                    arrValue.Add(txtVolume.Text.Trim)
                    dtrecords.Rows(intRow).Item("VOLUME") = txtVolume.Text.Trim
                End If

                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Float)
                arrOutLength.Add(txtVolume.Text.Trim.Length)
            ElseIf isMultipleRecords = "M" Then
                'FILEID	FILENAME FILEDESC

                arrColName.Add("DOCUMENTTYPE")
                If intCallFrom = 2 Then
                    arrValue.Add("2")
                Else
                    arrValue.Add(txtRecordID.Tag)
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(1)

                ' In multiple mode the three strings collect FILEID, FILENAME and FILEDESC from
                ' every dtrecords row, each followed by ♠, so piece n of each string comes from
                ' row n; for example, rows R1 and R2 give the FID "R1♠R2♠".
                Dim strFid, strFName, strfdesc As String
                strFid = "" : strFName = "" : strfdesc = ""
                Dim i As Integer
                For i = 0 To dtrecords.Rows.Count - 1
                    If i = 0 Then
                        strFid = dtrecords.Rows(i)("FILEID").ToString() & "♠"
                        strFName = dtrecords.Rows(i)("FILENAME").ToString() & "♠"
                        strfdesc = dtrecords.Rows(i)("FILEDESC").ToString() & "♠"
                    Else
                        strFid = strFid & dtrecords.Rows(i)("FILEID").ToString() & "♠"
                        strFName = strFName & dtrecords.Rows(i)("FILENAME").ToString() & "♠"
                        strfdesc = strfdesc & dtrecords.Rows(i)("FILEDESC").ToString() & "♠"
                    End If
                Next
                arrColName.Add("FID")
                arrValue.Add(strFid)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                ' Each out length equals the length of the joined string, so it grows with the
                ' number of rows.
                arrOutLength.Add(strFid.Length)

                arrColName.Add("FNAME")
                arrValue.Add(strFName)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                arrOutLength.Add(strFName.Length)

                arrColName.Add("FDESC")
                arrValue.Add(strfdesc)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                arrOutLength.Add(strfdesc.Length)

                arrColName.Add("BASEDATE")
                ' In multiple mode the shared values are sent only to the procedure; the dtrecords
                ' rows are not updated here.
                If dtEditBasedate.EditValue Is Nothing OrElse dtEditBasedate.EditValue.ToString() = "" Then
                    arrValue.Add(DBNull.Value)
                Else
                    arrValue.Add(dtEditBasedate.EditValue)
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.DateTime)
                arrOutLength.Add(8)

                arrColName.Add("DISPOSITIONDATE")
                If txtDispdate.Text.Trim() Is Nothing OrElse txtDispdate.Text.Trim = "" Then
                    arrValue.Add(DBNull.Value)
                Else
                    arrValue.Add(txtDispdate.Text.Trim())
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.DateTime)
                arrOutLength.Add(8)

                arrColName.Add("SERIESID")
                ' In multiple mode an empty series lookup text sends an empty string rather than
                ' DBNull and clears AutoSeriesRecordID. Otherwise the same "-1" rule as in single
                ' mode applies.
                If isMultipleRecords = "M" And lkpRecordSeries.Text.ToString = "" Then
                    arrValue.Add("")
                    AutoSeriesRecordID = ""
                Else
                    If AutoSeriesRecordID = "-1" Then
                        arrValue.Add(DBNull.Value)
                        AutoSeriesRecordID = ""
                    Else
                        arrValue.Add(AutoSeriesRecordID)
                    End If
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Char)
                arrOutLength.Add(10)

                arrColName.Add("HOLDTYPE")
                If LkpHoldtype.EditValue = "" Then
                    arrValue.Add(DBNull.Value)
                Else
                    arrValue.Add(LkpHoldtype.EditValue)
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(10)

                arrColName.Add("HOLDREASON")
                If txtHoldReason.Text = Nothing OrElse txtHoldReason.Text.Trim() = "" Then
                    arrValue.Add(DBNull.Value)
                Else
                    arrValue.Add(txtHoldReason.Text.Trim())
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(txtHoldReason.Text.Trim.Length)

                arrColName.Add("CUSTFIELDIDS")
                arrColName.Add("CUSTFIElDVALUES")
                If CustomFieldsCtrl.dsFl_CF.Tables("CUSTOMFIELDS") IsNot Nothing Then
                    Dim drCustomfields = From N In CustomFieldsCtrl.dsFl_CF.Tables("CUSTOMFIELDS")
                                         Where N("RECOID") = txtRecordID.Text.Trim().ToUpper()
                    Dim CustomFieldids As String = String.Empty
                    For Each myrow As DataRow In drCustomfields
                        CustomFieldids = $"{CustomFieldids}{myrow("CUSTFIELDID")},"
                    Next
                    arrValue.Add(CustomFieldids)

                    Dim CustomFielValue, CustomFielValueI As String
                    CustomFielValue = String.Empty : CustomFielValueI = String.Empty
                    For Each myrow As DataRow In drCustomfields
                        CustomFielValue &= myrow("CUSTFIElDVALUE").ToString().Trim() & "♠"
                        CustomFielValueI &= "♠"
                    Next

                    ' CustomFielValueI holds one ♠ per matched row, so equality means every value
                    ' was blank and DBNull is sent instead. For example, two blank rows give "♠♠"
                    ' in both strings, and no matching rows give two empty strings.
                    If CustomFielValueI = CustomFielValue Then
                        arrValue.Add(DBNull.Value)
                    Else
                        arrValue.Add(CustomFielValue)
                    End If
                Else
                    arrValue.Add(DBNull.Value)
                    arrValue.Add(DBNull.Value)
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.VarChar)
                arrOutLength.Add(1000)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.NVarChar)
                arrOutLength.Add(1000)

                arrColName.Add("USERID")
                arrValue.Add(strUserId)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Char)
                arrOutLength.Add(6)

                arrColName.Add("RECORDLOG")
                arrValue.Add(strAuditString)
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Char)
                arrOutLength.Add(strAuditString.ToString().Length)

                arrColName.Add("VOLUME")
                If txtVolume.Text.Trim = Nothing OrElse txtVolume.Text.Trim = "" OrElse CType(txtVolume.Text.Trim, Double) = 0 Then
                    arrValue.Add(DBNull.Value)
                Else
                    arrValue.Add(txtVolume.Text.Trim)
                End If
                arrParaDataLength.Add(1)
                arrParaType.Add(SqlDbType.Float)
                arrOutLength.Add(txtVolume.Text.Trim.Length)
            End If
            ' APPLYTOSUBFILESFOLDERS is appended in both modes, after the mode-specific
            ' parameters, from the radio group's selected index as a Bit.
            arrColName.Add("APPLYTOSUBFILESFOLDERS")
            arrValue.Add(rbnApplySubFileFolders.SelectedIndex)
            arrParaDataLength.Add(1)
            arrParaType.Add(SqlDbType.Bit)
            arrOutLength.Add(1)

            ' ilocTran records whether this method opened the transaction. It commits or rolls
            ' back only in that case and leaves a transaction that was already open to the code
            ' that opened it.
            Dim ilocTran As Boolean
            Try

                If objDB.blnTran = False Then
                    objDB.BeginTran()
                    ilocTran = True
                Else
                    ilocTran = False
                End If

                objDB.storeProcedureNonQuery("RTNUPDATERECORD", arrColName, arrValue, arrParaDataLength, arrOutPara, arrParaType, arrOutLength)

                If ilocTran = True Then
                    If objDB.blnTran = True Then
                        objDB.CommitTran()
                    End If
                End If
            Catch ex As Exception
                If ilocTran = True Then
                    If objDB.blnTran = True Then
                        objDB.RollbackTran()
                    End If
                End If
                ' Rethrowing passes the error to the outer handler, which logs it and skips the
                ' form reset and hold step below.
                Throw
            End Try

            ' After a successful update the audit string is reset, the save button goes back to
            ' the Edit caption with Tag 0, and the controls are enabled again.
            strAuditString = "00000000"
            cmdSave.Text = My.Resources.ButtonCaptionEdit
            cmdSave.Tag = 0
            EnableDisableControl(True)
            ' In context 3 with a hold type chosen, the record at intCurrRecord is put on hold and
            ' then dropped from the records this form steps through.
            If intCallFrom = 3 Then
                If Not LkpHoldtype.EditValue Is Nothing AndAlso Not LkpHoldtype.EditValue = "" Then
                    'Hold Record
                    arrColName = New ArrayList()
                    arrValue = New ArrayList
                    arrColName.Add("STATE")
                    arrValue.Add(1)
                    arrColName.Add("RECID")
                    arrValue.Add(dtrecords.Rows(intCurrRecord).Item("FILEID"))

                    arrColName.Add("HOLDID")
                    arrValue.Add(LkpHoldtype.EditValue)
                    arrColName.Add("HOLDREASON")
                    arrValue.Add(txtHoldReason.Text.Trim())
                    Try
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            ilocTran = True
                        Else
                            ilocTran = False
                        End If

                        ' The hold call passes only names and values, unlike the update call
                        ' above.
                        objDB.storeProcedureNonQuery("RTNHOLDRECORD", arrColName, arrValue)
                        arrRecList.Remove(dtrecords.Rows(intCurrRecord).Item("FILEID"))
                        ' The row is removed by looking it up again by its FILEID. arrRecList and
                        ' intTotalrecord change only after the hold procedure returns, so a failed
                        ' call leaves them as they were.
                        dtrecords.Rows.Remove(dtrecords.Select(String.Format("FILEID= '{0}'", dtrecords.Rows(intCurrRecord).Item("FILEID")))(0))
                        intTotalrecord = intTotalrecord - 1
                        If ilocTran = True Then
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                            End If
                        End If
                    Catch ex As Exception
                        If ilocTran = True Then
                            If objDB.blnTran = True Then
                                objDB.RollbackTran()
                            End If
                        End If
                        Throw
                    End Try
                    arrColName.Clear()
                    arrValue.Clear()
                    ' Closes the form when no records remain. Otherwise it shows the record that
                    ' now sits at intCurrRecord and wraps to the first one when the removed record
                    ' was last. For example, with 3 records and index 2 removed, the total becomes
                    ' 2, 2 < 2 fails, and both counters reset to 0.
                    If intTotalrecord = 0 Then
                        Me.Close()
                    Else
                        If intCurrRecord < intTotalrecord Then
                            DisplayRecords()
                        Else
                            intCurrRecord = 0
                            intViewCurrRecord = 0
                            DisplayRecords()
                        End If
                    End If
                End If
            ElseIf intCallFrom = 2 Then
                ' In context 2 the form closes right after saving, with getRefresh set to True.
                getRefresh = True
                Me.Close()
            End If
            connWait.Close()
        Catch ex As Exception
            connWait.Close()
            ' Every exception that reaches here is logged, and its full text is also shown when
            ' show_error is True.
            WriteLog(ex.ToString())
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
End Class
