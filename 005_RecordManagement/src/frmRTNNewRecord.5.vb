' Validates and saves the record entered on this form, with the Save button acting as a small
' state machine whose state is kept in its Tag. The click handler reads Tag to decide what to do:
' switch a read-only record into edit mode, save an edited or created record, or save a new one.
' Each save path first checks the matching access right, then runs ValidateRecord, which must
' return True before SaveEditRecord or SaveNewRecord is called. Validation relies on the shared
' fields intSavemode, isMultipleRecords, intCallFrom and strRecordId, and on the folder id held in
' cmdSaveToRecord.Tag.
Imports DevExpress.XtraEditors
Imports DVCommon

Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Validate Record
    ''' </summary>
    Private Function ValidateRecord() As Boolean
        ' Each failing check shows its message, moves focus to the offending control and returns
        ' False, so the first failure wins. If an exception is thrown, it is logged and the
        ' function ends without a Return, so the Boolean result is False and the save is skipped.
        Try

            If (txtName.Text.Trim() = "") Then
                XtraMessageBox.Show(Me, ModRecordMgmt.Message("RT43"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtName.Focus()
                Return False
            End If
            ' Duplicate names are found case-insensitively within the folder in
            ' cmdSaveToRecord.Tag, ignoring deleted files. The name is upper-cased and each
            ' apostrophe doubled, so "O'Neil" is searched as 'O''NEIL'. Any scalar result other
            ' than "-1" counts as a clash, and mode 1 compares against every file in the folder.
            If intSavemode = 1 Then
                If objDB.cmdExecuteScalar(String.Format("SELECT FILENAME FROM CONTAINER WHERE UPPER(FILENAME) = '{0}' AND FOLDERID= '{1}' AND FILEDELETEFLAG <> 'Y'", Replace(Trim(txtName.Text.ToString.ToUpper), "'", "''"), cmdSaveToRecord.Tag), False) <> "-1" Then
                    XtraMessageBox.Show(Me, String.Format("{0} '{1}' {2}", Message("RT44"), Trim(txtName.Text), Message("RT38")), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtName.Focus()
                    Return False
                End If
            ElseIf intSavemode = 2 Then
                ' Mode 2 excludes the record's own FILEID (strRecordId), so saving an edited
                ' record under its unchanged name is not reported as a duplicate.
                If objDB.cmdExecuteScalar(String.Format("SELECT FILENAME FROM CONTAINER WHERE UPPER(FILENAME) = '{0}' AND FOLDERID= '{1}' AND FILEDELETEFLAG <> 'Y' AND FILEID<> '{2}'", Replace(Trim(txtName.Text.ToString.ToUpper), "'", "''"), cmdSaveToRecord.Tag, strRecordId), False) <> "-1" Then
                    XtraMessageBox.Show(Me, String.Format("{0} '{1}' {2}", Message("RT44"), Trim(txtName.Text), Message("RT38")), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtName.Focus()
                    Return False
                End If
            End If

            ' Rejects the characters / \ : * ? < > | and the double quote anywhere in the
            ' untrimmed name, and any name beginning with a dot.
            If ModMain.Checkstring(txtName.Text, "/\:*?<>|""") OrElse txtName.Text.StartsWith(".") Then
                XtraMessageBox.Show(String.Format("{0}{1}\/:*?<>| ", Message("RT45"), vbCrLf), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtName.Focus()
                Return False
            End If



            ' Length is measured after trimming: 149 characters pass, while 150 or more are
            ' rejected.
            If txtName.Text.Trim().Length >= 150 Then
                XtraMessageBox.Show(Me, Message("RT46"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtName.Focus()
                Return False
            End If
            ' A record series must be chosen only when isMultipleRecords is "S". An empty text or
            ' an edit value of "DV" is refused in the same way.
            If isMultipleRecords = "S" Then
                If (lkpRecordSeries.Text.ToString = "" OrElse lkpRecordSeries.EditValue.ToString = "DV") Then
                    XtraMessageBox.Show(Me, Message("RT47"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    lkpRecordSeries.Focus()
                    Return False
                End If
            End If

            ' Unless intCallFrom is 3, each custom field whose CFREQUIRED reads "true" in any
            ' letter case must have a non-empty value, and the first empty one stops validation.
            If intCallFrom <> 3 Then
                For Each row As DataRow In CustomFieldsCtrl.dsFl_CF.Tables("CUSTOMFIELDS").Rows

                    If row("CFREQUIRED").ToString().ToUpper() = "TRUE" And row("CUSTFIELDVALUE").ToString() = "" Then
                        XtraMessageBox.Show(Message("RT49"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        CustomFieldsCtrl.Focus()
                        Return False
                    End If
                Next
            End If

            Return True
        Catch ex As Exception
            WriteLog(ex.ToString())
            If ModMain.show_error Then XtraMessageBox.Show(ex.ToString())
        End Try
    End Function

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            ' Before any state change, a non-empty trimmed name containing a forbidden character
            ' ends the click with message RT64. Tag 0 skips this check because no save happens in
            ' that state.
            If cmdSave.Tag <> 0 Then
                If txtName.Text.Trim() <> "" Then
                    Dim strReplaceWith As String = txtName.Text.Trim
                    If ModMain.Checkstring(strReplaceWith, "/\:*?<>|""") Then
                        XtraMessageBox.Show(Me, Message("RT64") + " \/:*?<>|"" ", strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If

            ' Tag 0 means the record is shown read-only. With the edit/delete right, the click
            ' only unlocks the controls, sets Tag to 1, relabels the button (Save All when
            ' isMultipleRecords is "M") and disables record navigation until the save.
            If cmdSave.Tag = 0 Then
                If ModRecordMgmt.RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                    EnableDisableControl(False)
                    cmdSave.Tag = 1
                    cmdSave.Text = IIf(isMultipleRecords = "M", My.Resources.ButtonCaptionSaveAll, My.Resources.ButtonCaptionSave)

                    cmdPrevious.Enabled = False
                    cmdNext.Enabled = False
                    IsRecordEdit = True
                Else
                    XtraMessageBox.Show(Me, ModRecordMgmt.Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            ElseIf cmdSave.Tag = 1 Then
                ' With Tag 1 the record is saved through SaveEditRecord. IsRecordEdit chooses the
                ' required right (edit/delete for an edited record, create otherwise) and is
                ' cleared only after validation and the save have both run.
                If IsRecordEdit = True Then
                    'edit mode
                    If ModRecordMgmt.RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                        If Not ValidateRecord() Then Exit Sub
                        SaveEditRecord()
                        ButtonEnableDisable()
                        IsRecordEdit = False

                    Else
                        XtraMessageBox.Show(Me, ModRecordMgmt.Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else

                    If ModRecordMgmt.RTNAppRight(RTNRIGHT.CREATERECORDS) Then
                        If Not ValidateRecord() Then Exit Sub
                        SaveEditRecord()
                        ButtonEnableDisable()
                        IsRecordEdit = False
                    Else
                        XtraMessageBox.Show(Me, ModRecordMgmt.Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Else
                'new record save 
                If ModRecordMgmt.RTNAppRight(RTNRIGHT.CREATERECORDS) Then
                    ' Any other Tag value means a new record: with the create right, a validated
                    ' record is stored through SaveNewRecord, and no button state is changed here.
                    If Not ValidateRecord() Then Exit Sub
                    SaveNewRecord()

                Else
                    XtraMessageBox.Show(Me, ModRecordMgmt.Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            End If


        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then XtraMessageBox.Show(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Function to enable fields for editing.
    ''' </summary>
    Private Sub EnableFieldsForEdit()
        Try
            ' Unlocks the whole group of record fields at once.
            grpNewRecord.Enabled = True

        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then XtraMessageBox.Show(ex.ToString())
        End Try
    End Sub

End Class
