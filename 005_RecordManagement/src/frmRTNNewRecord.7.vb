' Saves a new record entry for a record series through the NEWFILE stored procedure, and runs the
' entry form around it. SaveNewRecord gathers the form's fields into parallel ArrayLists of names,
' values, direction flags, SQL types and lengths. It runs NEWFILE inside its own transaction when
' none is already open, then clears the form through ClearFiledsValues. FillRecordSeries and
' FillHoldType load the two lookups, and lkpRecordSeries_EditValueChanged and
' DisposedDateCalculation later read the series lookup's hidden columns. Choosing a series or a
' base date recomputes the disposition date text, which SaveNewRecord sends as DISPOSITIONDATE.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports DVCommon
Imports DBOperation
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO
Imports System.Text


Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Builds one entry per parameter in each of strParam, strValue, arrParameters, ArrDatatype and
    ''' ArrLength, so the five lists must stay the same length and in the same order; adding a
    ''' parameter means appending to all five at once. Most entries are fixed defaults (DBNull, zero
    ''' or constant text); only the name, description, series, dates, custom fields, hold and volume
    ''' come from the form.
    ''' </summary>
    Private Sub SaveNewRecord()
        ' The wait dialog is closed on the success path and again in the outer handler, so a
        ' failed save does not leave it open.
        connWait = New WaitDialogForm("", My.Resources.App_PleaseWait, New Size(170, 50), Me)

        Try
            connWait.Show()
            Dim strParam As New ArrayList
            Dim strValue As New ArrayList
            Dim arrParameters As New ArrayList
            Dim ArrValues As New ArrayList
            Dim ArrDatatype As New ArrayList
            Dim ArrLength As New ArrayList
            ' True only when this method opened the transaction itself, which decides whether it
            ' commits here or leaves that to the transaction's owner.
            Dim blnTransaction As Boolean

            'add OPERATION
            strParam.Add("OPERATION")
            strValue.Add("IMPORT")
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarChar)
            ArrLength.Add(10)
            'add FILE_STATUS
            strParam.Add("FILE_STATUS")
            strValue.Add("NEWFILE")
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarChar)
            ArrLength.Add(10)
            'add SRCFLID
            strParam.Add("SRCFLID")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(15)
            'add FID
            strParam.Add("FID")
            ' When opened from record management, the FID held in the save button's Tag is sent;
            ' otherwise FID is null.
            If blnfromRecMgr = True Then
                strValue.Add(cmdSaveToRecord.Tag)
            Else
                strValue.Add(DBNull.Value)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            'add FNAME
            strParam.Add("FNAME")
            strValue.Add(txtName.Text.Trim)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.NVarChar)
            ' The declared length equals the trimmed text length, so a 12-character name is sent
            ' as NVarChar of length 12.
            ArrLength.Add(txtName.Text.Trim.Length)
            'add FDESC
            strParam.Add("FDESC")
            strValue.Add(txtRecDesc.Text.Trim)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.NVarChar)
            ArrLength.Add(txtRecDesc.Text.Trim.Length)
            'add FSIZE
            strParam.Add("FSIZE")
            strValue.Add(0)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Float)
            ArrLength.Add(8)
            'add UID
            strParam.Add("UID")
            strValue.Add(strUserId)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(6)
            'add VERNOTE
            strParam.Add("VERNOTE")
            strValue.Add("")
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.NVarChar)
            ArrLength.Add(255)
            'add THUMBNAIL
            strParam.Add("THUMBNAIL")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarBinary)
            ArrLength.Add(0)
            'add NOTES
            strParam.Add("NOTES")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.NVarChar)
            ArrLength.Add(0)
            'add LINKTO
            strParam.Add("LINKTO")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            'add PAGECOUNT
            strParam.Add("PAGECOUNT")
            strValue.Add(0)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Int)
            ArrLength.Add(4)
            'add OCRFLAG
            strParam.Add("OCRFLAG")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.SmallInt)
            ArrLength.Add(2)
            'add SECTIONID
            strParam.Add("SECTIONID")
            strValue.Add("")
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            'add SEID
            strParam.Add("SEID")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            'add ATID
            strParam.Add("ATID")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            'add USERPROFILEDECISION
            strParam.Add("USERPROFILEDECISION")
            strValue.Add(1)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            'add PROFILEID
            strParam.Add("PROFILEID")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(6)
            'add PROPERTYIDS
            strParam.Add("PROPERTYIDS")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarChar)
            ArrLength.Add(1000)
            'add PROPERTYVALS
            strParam.Add("PROPERTYVALS")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.NVarChar)
            ArrLength.Add(1000)
            'add CREATEDDATE
            strParam.Add("CREATEDDATE")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.DateTime)
            ArrLength.Add(8)
            'add MODIFIEDDATE
            strParam.Add("MODIFIEDDATE")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.DateTime)
            ArrLength.Add(8)
            'add ACCESSEDDATE
            strParam.Add("ACCESSEDDATE")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.DateTime)
            ArrLength.Add(8)
            'add FILEID
            strParam.Add("FILEID")
            strValue.Add(DBNull.Value)
            ' FILEID is the only entry flagged 3 rather than 1; ArrValues is passed in empty and
            ' its first item is read after the commit.
            arrParameters.Add(3)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)
            '------------------------
            'add document 
            Dim byteData As Byte()
            ' The document body is an empty byte array, so a new record is stored with no file
            ' content; the same array feeds the hash below.
            byteData = Encoding.ASCII.GetBytes("")
            strParam.Add("DOCUMENT")
            strValue.Add(byteData)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarBinary)
            ArrLength.Add(0)
            'add DOCUMENTTYPE
            strParam.Add("DOCUMENTTYPE")
            strValue.Add(1)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(1)
            'add BASEDATE
            strParam.Add("BASEDATE")
            ' A null base date and an empty base date are both sent to the procedure as DBNull.
            If dtEditBasedate.EditValue Is Nothing Then
                strValue.Add(DBNull.Value)
            ElseIf dtEditBasedate.EditValue.ToString = "" Then
                strValue.Add(DBNull.Value)
            Else
                strValue.Add(dtEditBasedate.EditValue)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.DateTime)
            ArrLength.Add(8)
            'add DISPOSITIONDATE
            strParam.Add("DISPOSITIONDATE")
            If txtDispdate.Text.Trim Is Nothing Then
                strValue.Add(DBNull.Value)
            ElseIf txtDispdate.Text.Trim = "" Then
                strValue.Add(DBNull.Value)
            Else
                ' The disposition date is sent as the text DisposedDateCalculation wrote, declared
                ' as DateTime, so that text has to parse back as a date.
                strValue.Add(txtDispdate.Text.Trim)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.DateTime)
            ArrLength.Add(8)

            'add SERIESID
            strParam.Add("SERIESID")
            ' SERIESID is read from the selected lookup row rather than from EditValue.
            strValue.Add(lkpRecordSeries.GetColumnValue("SERIESID"))
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)

            '-------------------Add Customfields------------------

            'add CUSTFIELDIDS

            strParam.Add("CUSTFIELDIDS")

            ' Every row of the custom field table is taken in table order; the same sequence is
            ' enumerated twice below, so IDs and values line up by position.
            Dim varDefaultCustFieldIds = From N In CustomFieldsCtrl.dsFl_CF.Tables("CUSTOMFIELDS") Select N

            Dim strDefaultCustFieldIds As String = String.Empty
            For Each dr In varDefaultCustFieldIds
                ' IDs are joined with a trailing comma, so IDs 7 and 9 give "7,9,". With no rows
                ' the parameter is an empty string, not null.
                strDefaultCustFieldIds = String.Format("{0}{1},", strDefaultCustFieldIds, dr("CUSTFIELDID"))
            Next

            strValue.Add(strDefaultCustFieldIds)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarChar)
            ArrLength.Add(1000)
            'add CUSTFIElDVALUES
            strParam.Add("CUSTFIElDVALUES")

            Dim strCustFieldValues As String = String.Empty
            Dim strDefaultFildValues As String = String.Empty
            ' Each trimmed value is followed by the ♠ separator, while strDefaultFildValues holds
            ' only separators, one per field. Values "A", "" and "B" give "A♠♠B♠".
            For Each dr In varDefaultCustFieldIds
                strCustFieldValues = strCustFieldValues & dr("CUSTFIElDVALUE").ToString.Trim + "♠"
                strDefaultFildValues = strDefaultFildValues + "♠"
            Next
            ' When every value is blank the two strings match, so three empty fields give "♠♠♠" on
            ' both sides and CUSTFIElDVALUES is sent as null. No rows gives two empty strings,
            ' which also sends null.
            If strDefaultFildValues = strCustFieldValues Then
                strValue.Add(DBNull.Value)
            Else
                strValue.Add(strCustFieldValues)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.NVarChar)
            ArrLength.Add(1000)
            '------------------------

            'add HOLDTYPE
            strParam.Add("HOLDTYPE")
            ' The blank row added in FillHoldType has an empty HOLDTYPEID, so picking it or
            ' leaving the lookup at its starting value sends a null hold type.
            If LkpHoldtype.EditValue = "" Then
                strValue.Add(DBNull.Value)
            Else
                strValue.Add(LkpHoldtype.EditValue)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarChar)
            ArrLength.Add(10)

            'add HOLDREASON
            strParam.Add("HOLDREASON")
            If txtHoldReason.Text = Nothing Then
                strValue.Add(DBNull.Value)
            ElseIf txtHoldReason.Text.Trim = "" Then
                strValue.Add(DBNull.Value)
            Else
                strValue.Add(txtHoldReason.Text.Trim)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.VarChar)
            ArrLength.Add(txtHoldReason.Text.Trim.Length)

            'add VOLUME
            strParam.Add("VOLUME")
            ' An empty or zero volume becomes null. Text that CDbl cannot convert throws, the
            ' outer handler logs it, and nothing is saved.
            If txtVolume.Text.Trim = "" Then
                strValue.Add(DBNull.Value)
            ElseIf CDbl(txtVolume.Text.Trim) = 0 Then
                strValue.Add(DBNull.Value)
            Else
                strValue.Add(txtVolume.Text.Trim)
            End If
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Float)
            ArrLength.Add(txtVolume.Text.Trim.Length)

            'add FLAGID
            strParam.Add("FLAGID")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Int)
            ArrLength.Add(4)

            'add WFID
            strParam.Add("WFID")
            strValue.Add(DBNull.Value)
            arrParameters.Add(1)
            ArrDatatype.Add(SqlDbType.Char)
            ArrLength.Add(10)


            Dim extn As String
            ' The extension is taken from the upper-cased name, so "mail.msg" and "MAIL.MSG" both
            ' match .MSG.
            extn = Path.GetExtension(txtName.Text.Trim.ToString.ToUpper)
            If extn = ".MSG" Or extn = ".EML" Then
                'HASHCODEB
                strParam.Add("HASHCODEB")
                Dim ds As String
                If ds Is Nothing Or ds = "" Then
                    strValue.Add(DBNull.Value)
                Else
                    strValue.Add(GetHash(ds))
                End If
                arrParameters.Add(1)
                ArrDatatype.Add(SqlDbType.Binary)
                ArrLength.Add(8)
            Else
                'HASHCODEB
                strParam.Add("HASHCODEB")
                ' For other names the hash is computed over the empty document bytes; HASHCODEB is
                ' declared Binary with length 8 in both branches.
                strValue.Add(GetHash(byteData))
                arrParameters.Add(1)
                ArrDatatype.Add(SqlDbType.Binary)
                ArrLength.Add(8)
            End If
            Try
                ' If a transaction is already open on objDB, the call joins it and leaves commit
                ' or rollback to whoever opened it.
                If objDB.blnTran = False Then
                    objDB.BeginTran()
                    blnTransaction = True
                Else
                    blnTransaction = False
                End If

                objDB.storeProcedureNonQuery("NEWFILE", strParam, strValue, arrParameters, ArrValues, ArrDatatype, ArrLength)

                ' Commit happens only for a transaction opened here; in a joined transaction the
                ' insert stays pending until the outer owner finishes.
                If blnTransaction = True Then
                    If objDB.blnTran = True Then
                        'commit transaction
                        objDB.CommitTran()

                        Dim strFID As String
                        strFID = ArrValues(0).ToString

                    End If
                End If

            Catch objError As Exception
                ' Only a transaction opened here is rolled back. The exception is rethrown, so
                ' the outer handler reports it and the form is not cleared.
                If blnTransaction = True Then
                    If objDB.blnTran Then
                        objDB.RollbackTran()
                    End If
                End If
                Throw
            End Try

            ' The fields are reset after a successful save so the form is ready for the next record.
            ClearFiledsValues()
            connWait.Close()
        Catch objError As Exception
            connWait.Close()
            ' Errors raised inside the try, including a rethrown database error, are logged and
            ' shown in a message box only when show_error is set.
            WriteLog(objError.ToString)
            If show_error Then XtraMessageBox.Show(objError.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Resets every input the save reads, so the next record starts blank. The base date is
    ''' disabled until lkpRecordSeries_EditValueChanged enables it again after a series is chosen,
    ''' and the custom field control clears its own values. Any exception is logged rather than
    ''' raised, so SaveNewRecord still reaches its wait dialog close.
    ''' </summary>
    Private Sub ClearFiledsValues()
        Try
            txtName.Text = ""
            txtRecDesc.Text = ""
            lkpRecordSeries.EditValue = ""

            txtSeriesDesc.Text = ""
            dtEditBasedate.EditValue = ""
            dtEditBasedate.Enabled = False

            txtDispdate.Text = ""
            txtVolume.Text = ""
            txtName.Focus()
            txtHoldReason.Text = ""
            LkpHoldtype.EditValue = ""
            CustomFieldsCtrl.ClearCFValues()

        Catch _ex As Exception
            WriteLog(_ex.ToString)
            If show_error Then
                XtraMessageBox.Show(_ex.ToString)
            End If

        End Try

    End Sub


#Region "Close Button"

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Close()


    End Sub
#End Region

    ''' <summary>
    ''' Loads all record series into the series lookup. The hidden columns are still added because
    ''' other handlers read them with GetColumnValue: SERIESDESC, BASEDATELABEL and YEARLABEL when a
    ''' series is chosen, and DURATIONTYPE and DURATION when the disposition date is computed. Only
    ''' SERIESTITLE is shown, and SERIESID is the stored value.
    ''' </summary>
    Private Sub FillRecordSeries()
        Try


            Dim dsSeries As New DataSet
            arrParam = New ArrayList
            arrValue = New ArrayList


            arrParam.Add("SERIESID")
            ' SERIESID is passed as -1 to RTNGETRECORDSERIES. The result is loaded into a table
            ' named RECORDSERIES, which every lookup setting below addresses by name.
            arrValue.Add(-1)


            objDB.storeProcedureDataset("RTNGETRECORDSERIES", dsSeries, arrParam, arrValue, "RECORDSERIES", Nothing)

            lkpRecordSeries.Properties.DataSource = dsSeries.Tables("RECORDSERIES")

            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("SERIESID").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("SERIESPARENTID").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("SERIESTITLE").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("SERIESDESC").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("DURATIONTYPE").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("DURATION").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("BASEDATEREQUIRED").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("BASEDATELABEL").ToString))
            lkpRecordSeries.Properties.Columns.Add(New LookUpColumnInfo(dsSeries.Tables("RECORDSERIES").Columns("YEARLABEL").ToString))

            'VALUES
            lkpRecordSeries.Properties.DisplayMember = dsSeries.Tables("RECORDSERIES").Columns("SERIESTITLE").ToString
            lkpRecordSeries.Properties.ValueMember = dsSeries.Tables("RECORDSERIES").Columns("SERIESID").ToString

            'SETTINGS
            lkpRecordSeries.Properties.Columns("SERIESID").Visible = False
            lkpRecordSeries.Properties.Columns("SERIESPARENTID").Visible = False
            lkpRecordSeries.Properties.Columns("SERIESDESC").Visible = False
            lkpRecordSeries.Properties.Columns("DURATIONTYPE").Visible = False
            lkpRecordSeries.Properties.Columns("DURATION").Visible = False
            lkpRecordSeries.Properties.Columns("BASEDATEREQUIRED").Visible = False
            lkpRecordSeries.Properties.Columns("BASEDATELABEL").Visible = False
            lkpRecordSeries.Properties.Columns("YEARLABEL").Visible = False
            lkpRecordSeries.Properties.ShowHeader = False
            ' HideTextEditor stops free typing, so the value comes from picking a row rather than
            ' from typed text.
            lkpRecordSeries.Properties.TextEditStyle = TextEditStyles.HideTextEditor


            '---------
            arrValue = Nothing
            arrValue = Nothing
            dsSeries.Dispose()

        Catch objError As Exception
            WriteLog(objError.ToString)
            If show_error Then
                XtraMessageBox.Show(objError.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads hold types into the hold lookup and appends one blank row so the user can choose no
    ''' hold. SaveNewRecord turns that row's empty HOLDTYPEID into null.
    ''' </summary>
    Private Sub FillHoldType()
        Try
            Dim dsHoldtype As New DataSet


            arrParam = New ArrayList
            arrValue = New ArrayList

            objDB.storeProcedureDataset("RTNGETHOLDTYPE", dsHoldtype, arrParam, arrValue, "HOLDTYPE", Nothing)

            Dim dr As DataRow

            ' The blank row is appended to the rows already loaded, after the procedure call, so
            ' it is part of the same table the lookup binds to.
            dr = dsHoldtype.Tables(0).NewRow
            dr("HOLDTYPEID") = ""
            dr("HOLDTYPENAME") = ""
            dsHoldtype.Tables(0).Rows.Add(dr)

            LkpHoldtype.Properties.DataSource = dsHoldtype.Tables("HOLDTYPE")

            LkpHoldtype.Properties.Columns.Add(New LookUpColumnInfo(dsHoldtype.Tables("HOLDTYPE").Columns("HOLDTYPEID").ToString))
            LkpHoldtype.Properties.Columns.Add(New LookUpColumnInfo(dsHoldtype.Tables("HOLDTYPE").Columns("HOLDTYPENAME").ToString))

            'VALUES
            LkpHoldtype.Properties.DisplayMember = dsHoldtype.Tables("HOLDTYPE").Columns("HOLDTYPENAME").ToString
            LkpHoldtype.Properties.ValueMember = dsHoldtype.Tables("HOLDTYPE").Columns("HOLDTYPEID").ToString

            'SETTINGS
            LkpHoldtype.Properties.Columns("HOLDTYPEID").Visible = False
            LkpHoldtype.Properties.ShowHeader = False
            LkpHoldtype.Properties.TextEditStyle = TextEditStyles.HideTextEditor


            ' Starting on the blank value means a record is saved without a hold unless the user
            ' picks one.
            LkpHoldtype.EditValue = ""


            arrValue = Nothing
            arrValue = Nothing
            dsHoldtype.Dispose()
        Catch objError As Exception
            WriteLog(objError.ToString)
            If show_error Then
                XtraMessageBox.Show(objError.ToString)
            End If
        End Try
    End Sub

#Region "lkpRecordSeries_EditValueChanged"

    ''' <summary>
    ''' Fills the series description, base date label and duration label from the selected row's
    ''' hidden columns, enables the base date and recomputes the disposition date. A Nothing or
    ''' DBNull selection exits before any lookup column is read.
    ''' </summary>
    Private Sub lkpRecordSeries_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lkpRecordSeries.EditValueChanged
        Try
            If lkpRecordSeries.EditValue Is Nothing Then
                Exit Sub
            ElseIf lkpRecordSeries.EditValue Is System.DBNull.Value Then
                Exit Sub
            End If

            txtSeriesDesc.Text = lkpRecordSeries.GetColumnValue("SERIESDESC")
            ' If the series has no BASEDATELABEL, the label keeps its current text instead of
            ' being blanked.
            lblBasedate.Text = CType(IIf(IsNothing(lkpRecordSeries.GetColumnValue("BASEDATELABEL")), lblBasedate.Text, lkpRecordSeries.GetColumnValue("BASEDATELABEL")), String)
            lblRTNDurationValue.Text = lkpRecordSeries.GetColumnValue("YEARLABEL")
            dtEditBasedate.Enabled = True

            DisposedDateCalculation()

            ' Only while blnNotLoad is True, the character at index 2 of strAuditString is
            ' replaced with "1", so "0000" becomes "0010". The string must be at least three
            ' characters long or Remove throws, and the handler below catches and logs that.
            If blnNotLoad = True Then
                strAuditString = strAuditString.Remove(2, 1)
                strAuditString = strAuditString.Insert(2, 1)
            End If

        Catch objError As Exception
            WriteLog(objError.ToString)
            If show_error Then
                XtraMessageBox.Show(objError.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "dtEditBasedate_EditValueChanged"

    ''' <summary>
    ''' Recomputes the disposition date whenever the base date changes. It marks index 3 of
    ''' strAuditString the same way the series handler marks index 2, so "0000" becomes "0001".
    ''' </summary>
    Private Sub dtEditBasedate_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtEditBasedate.EditValueChanged
        Try
            DisposedDateCalculation()

            If blnNotLoad = True Then
                strAuditString = strAuditString.Remove(3, 1)
                strAuditString = strAuditString.Insert(3, 1)
            End If
        Catch objError As Exception
            WriteLog(objError.ToString)
            If show_error Then
                XtraMessageBox.Show(objError.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "Disposition Date Calculation"

    ''' <summary>
    ''' Writes the disposition date into txtDispdate from the base date plus the selected series'
    ''' DURATION, read according to DURATIONTYPE. Types 1, 2 and 4 add days, months or years; type 3
    ''' jumps to 31 December of the base year plus DURATION; any other type reads a year start month
    ''' and day from RTNYEARTYPE. A missing base date, series or DURATIONTYPE blanks the field.
    ''' </summary>
    Private Sub DisposedDateCalculation()
        Dim dt As Date
        Try
            If Not dtEditBasedate.EditValue = Nothing AndAlso lkpRecordSeries.EditValue.ToString <> "" Then

                Dim _dt As Date = dtEditBasedate.EditValue

                If IsNothing(lkpRecordSeries.GetColumnValue("DURATIONTYPE")) Then
                    txtDispdate.Text = ""
                Else

                    Select Case lkpRecordSeries.GetColumnValue("DURATIONTYPE").ToString
                        Case "1"
                            dt = _dt.AddDays(lkpRecordSeries.GetColumnValue("DURATION"))
                        Case "2"
                            dt = _dt.AddMonths(lkpRecordSeries.GetColumnValue("DURATION"))
                        Case "3"
                            ' Type 3 ignores the base month and day, so a base date in May of year
                            ' Y with DURATION 2 gives 31 December of Y+2.
                            dt = New DateTime(_dt.Year + lkpRecordSeries.GetColumnValue("DURATION"), 12, 31)
                        Case "4"
                            dt = _dt.AddYears(lkpRecordSeries.GetColumnValue("DURATION"))
                        Case Else
                            ' The DURATIONTYPE value doubles as the YEARTYPEID, and the first
                            ' returned row supplies the year's start month and day. If no row
                            ' comes back the code throws, and the handler logs it while leaving
                            ' the earlier text in place.
                            Dim dtRTNYearType As DataTable = objDB.cmdDataTable("SELECT MONTH(STARTDATE) AS MONTH,DAY(STARTDATE) AS DAY FROM RTNYEARTYPE WHERE YEARTYPEID=" & lkpRecordSeries.GetColumnValue("DURATIONTYPE"))
                            Dim intMonth As Integer = dtRTNYearType.Rows(0)("MONTH")
                            Dim intDays As Integer = dtRTNYearType.Rows(0)("DAY")
                            ' Month > intMonth - 1 means the base month is on or after the start
                            ' month. With a start of month 7 day 1 and DURATION 3, a base date in
                            ' month 9 of year Y gives day 1 of month 7 in Y+4, while a base date
                            ' in month 3 or month 6 gives Y+3.
                            If _dt.Month > intMonth - 1 Then
                                dt = New DateTime(_dt.Year + lkpRecordSeries.GetColumnValue("DURATION") + 1, intMonth, intDays)
                            ElseIf _dt.Month < intMonth - 1 Then
                                dt = New DateTime(_dt.Year + lkpRecordSeries.GetColumnValue("DURATION"), intMonth, intDays)
                            ElseIf _dt.Month = intMonth - 1 Then
                                dt = New DateTime(_dt.Year + lkpRecordSeries.GetColumnValue("DURATION"), intMonth, intDays)
                            End If
                    End Select


                    ' The date is stored as text in the current culture's format, and
                    ' SaveNewRecord later sends that text as the DISPOSITIONDATE value.
                    txtDispdate.Text = dt
                End If
            Else

                txtDispdate.Text = ""
            End If

        Catch objError As Exception
            WriteLog(objError.ToString)
            If show_error Then
                XtraMessageBox.Show(objError.ToString)
            End If

        End Try
    End Sub

#End Region


End Class
