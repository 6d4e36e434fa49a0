' Sets up the record detail form when it loads and switches its editors between read-only and
' editable. The load handler fills the series and hold-type lookups and connects the custom-fields
' control. It then sets buttons and panels from two shared values: intSavemode (1 for a new
' record, 2 for an existing one) and intCallFrom, which says where the form was opened from. For
' an existing record it finds the row index in the matching table and sets locks through
' EnableDisableControl before calling DisplayRecords. If the record's series has a dependency,
' DisplayRecordsWithAutoSeries then replaces the series and base-date editors with details from a
' stored procedure.
#Region " Namespaces "
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports DVCommon

#End Region

Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm


#Region " Component Designer declarations "
#End Region

#Region " Member variables "
#End Region

#Region "Properties"
    ''' <summary>
    ''' Within this code, only DisplayRecordsWithAutoSeries assigns this, using the SERIESID column
    ''' returned by RTN_AUTOSERIESINFO.
    ''' </summary>
    Public Property AutoSeriesRecordID() As String
        Get
            Return _AutoSeriesRecordID
        End Get
        Set(value As String)
            _AutoSeriesRecordID = value
        End Set
    End Property
#End Region

#Region " frmRTNNewRecord_Load "
    Private Sub frmRTNNewRecord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Each step in this Try runs in order, so an exception at any point skips every setup
            ' step after it.
            Me.Icon = My.Resources.Retention_AppIcon
            strMultiple = My.Resources.Mutliple

            Call FillRecordSeries()
            Call FillHoldType()

            ' The custom-fields control is connected here, before new-record mode builds its field
            ' and lookup data from it.
            CustomFieldsCtrl.CF_Connection(strUserId, connectionString)

            txtName.Focus()
            txtName.Select()


            ' Values 0 and 4 always hide the sub-folder option, and 3 (single-record hold query)
            ' hides it too. Values 1 and 2 show it only if the passed records qualify.
            If intCallFrom = 0 OrElse intCallFrom = 4 Then
                'If we are tranfering or new Main files or new Sub files. or Query
                rbnApplySubFileFolders.Visible = False
            ElseIf intCallFrom = 1 Or intCallFrom = 2 Then
                Dim dvrecords = New DataView(dtrecordsCollFromMain)
                ' Shows the option if at least one passed record's FILEID starts with FD. For
                ' example, IDs FD001 and RC002 give Count 1, so the option is visible.
                dvrecords.RowFilter = "FILEID LIKE 'FD%'"
                If dvrecords.Count > 0 Then
                    rbnApplySubFileFolders.Visible = True
                Else
                    rbnApplySubFileFolders.Visible = False
                End If
            ElseIf intCallFrom = 3 Then
                ' This is Hold query - single record selected only
                rbnApplySubFileFolders.Visible = False
            End If


            If intSavemode = 1 Then ' Saving new record
                CustomFieldsCtrl.createDSFl_CF() 'Load Custom Feilds in xml which will used to save new records
                CustomFieldsCtrl.GetLookupData("", False, False) 'Load Look up data in xml which will used to save new records

                ' The button's caption shows the target location, and its Tag carries the folder
                ' value alongside it.
                cmdSaveToRecord.Text = strSavetoLocation
                cmdSaveToRecord.Tag = strSavetoFolder
                Call SetFiledata()
                CustomFieldsCtrl.AllowEdit = True
                cmdNext.Visible = False
                cmdPrevious.Visible = False
                cmdRemove.Visible = False
                cmdSaveToRecord.Properties.ReadOnly = False
                cmdSaveToRecord.Enabled = True
                lblRecordTypeValue.Text = My.Resources.Record_Type_Physical

            ElseIf intSavemode = 2 Then ' edit existing record
                If intCallFrom = 0 Then 'call from Classificationtree TreeView_NodeMouseDoubleClick
                    ' Select returns the rows whose FILEID matches, and (0) takes the first. If no
                    ' row matches, (0) throws, and the Catch below ends the load with the
                    ' remaining setup undone.
                    intCurrRecord = dtrecords.Rows.IndexOf(dtrecords.Select(String.Format("FILEID='{0}'", strRecordId))(0)) 'select selected record from Datatble 
                    cmdSave.Visible = True
                    cmdRemove.Visible = True
                    cmdSave.Text = My.Resources.ButtonCaptionEdit
                    ' Tag 0 goes with the Edit caption and read-only editors
                    ' (EnableDisableControl(True)). Query mode below pairs Tag 1 with a Save
                    ' caption and editable fields.
                    cmdSave.Tag = CInt(0)
                    EnableDisableControl(True)
                ElseIf intCallFrom = 1 Then
                    intCurrRecord = dtrecordsCollFromMain.Rows.IndexOf(dtrecordsCollFromMain.Select(String.Format("FILEID='{0}'", strRecordId))(0))
                    ' The save button is shown only when the user holds the edit/delete right.
                    If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then ' part of update control based on right
                        cmdSave.Visible = True
                        cmdRemove.Visible = True
                    Else
                        cmdSave.Visible = False
                    End If
                    cmdSave.Text = My.Resources.ButtonCaptionEdit
                    cmdSave.Tag = CInt(0)
                    EnableDisableControl(True)
                ElseIf intCallFrom = 2 Then ' call from query....
                    cmdNext.Visible = False
                    cmdPrevious.Visible = False
                    cmdSave.Visible = True
                    ' "M" marks a multi-record selection, which gets the Save All caption. Any
                    ' other value gets the plain Save caption.
                    cmdSave.Text = IIf(isMultipleRecords = "M", My.Resources.ButtonCaptionSaveAll, My.Resources.ButtonCaptionSave)
                    cmdSave.Tag = CInt(1)
                    EnableDisableControl(False)
                    cmdRemove.Visible = False
                ElseIf intCallFrom = 3 Then 'call from Hold query
                    cmdRemove.Visible = False
                    cmdSave.Visible = True
                    cmdSave.Text = My.Resources.ButtonCaptionEdit
                    cmdSave.Tag = CInt(0)
                    EnableDisableControl(True)
                    intCurrRecord = dtrecords.Rows.IndexOf(dtrecords.Select(String.Format("FILEID='{0}'", strRecordId))(0)) 'select selected record from Datatble 

                ElseIf intCallFrom = 4 Then
                    ' Lookup mode: the user types a record ID and searches. Pressing Enter
                    ' triggers the search through AcceptButton, and the check-in/out button takes
                    ' the spot of the hidden save button.
                    cmdSearchRecord.Visible = True
                    txtRecordID.Enabled = True
                    txtRecordID.Properties.ReadOnly = False
                    cmdSave.Visible = False
                    cmdRemove.Visible = False
                    cmdPrevious.Visible = False
                    cmdNext.Visible = False
                    EnableDisableControl(True)
                    Me.AcceptButton = cmdSearchRecord
                    cmdCheckInOut.Location = cmdSave.Location
                    txtRecordID.Select()
                End If

                ' Runs after intCurrRecord and the locks are set for every edit-mode branch.
                Call DisplayRecords()
                If isMultipleRecords = "S" Then
                    Dim PSDependson As String
                    ' Single quotes in the ID are doubled so the ID can sit inside the SQL
                    ' literal. Any result other than "-1" leads to the auto-series overlay.
                    PSDependson = objDB.cmdExecuteScalar("SELECT RS.SERIESDEPENDSON FROM RTNRECORDS R INNER JOIN RTNRECORDSERIES RS ON RS.SERIESID= R.SERIESID WHERE R.FILEID='" & Replace(strRecordId, "'", "''") & "'", False)
                    If PSDependson <> "-1" Then
                        Call DisplayRecordsWithAutoSeries(strRecordId)
                    End If
                End If
                If blnViewOnly Then
                    cmdSave.Visible = False
                End If

                ' When exactly one record is loaded, both navigation buttons are disabled.
                If intTotalrecord = 1 Then
                    cmdNext.Enabled = False
                    cmdPrevious.Enabled = False
                End If
                ' Set only when edit-mode setup reaches this point without an exception.
                blnNotLoad = True
            End If

            If rbnApplySubFileFolders.Visible = False Then
                pnlRadioButton.Visible = False
                ' Removes the hidden row's space from the form. For example, a 20-pixel radio
                ' group shrinks the form by 25 pixels.
                Me.Height = Me.Height - rbnApplySubFileFolders.Height - 5
            End If


        Catch ex As Exception
            ' Errors are always written to the log and shown in a message box only when show_error
            ' is set.
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Changes nothing unless the procedure returns a row with DEPENDON equal to 1. Only the first
    ''' row is read.
    ''' </summary>
    Private Sub DisplayRecordsWithAutoSeries(ByVal strRecordId As String)
        Try
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("FILEID")
            arrValue.Add(strRecordId)
            ' The FILEID parameter name and value are passed as matching positions in the two
            ' lists.
            Dim dt As DataTable = objDB.storeProcedureDataTable("RTN_AUTOSERIESINFO", arrParam, arrValue, Nothing)
            If dt.Rows.Count = 0 Then
                Exit Sub
            End If
            If (dt.Rows(0).Item("DEPENDON") = 1) Then
                ' With no value selected, the lookup displays the series title through NullText
                ' instead of a selected entry.
                lkpRecordSeries.EditValue = DBNull.Value
                lkpRecordSeries.Properties.NullText = dt.Rows(0).Item("TITLE")
                txtSeriesDesc.Text = dt.Rows(0).Item("SERIESDESC")
                AutoSeriesRecordID = dt.Rows(0).Item("SERIESID")
                ' Types 0 and 1 produce the same layout: the base-date editor is hidden and a
                ' label pair at a fixed position shows the property name and base date. Only type
                ' 0 converts BASEDATE with ToString.
                If (dt.Rows(0).Item("DEPENDONTYPE") = 0) Then
                    lblAutoBaseDateValue.Location = New Point(133, 290)
                    lblBasedate.Visible = False
                    dtEditBasedate.Visible = False
                    lblAutoBaseDateLable.Visible = True
                    lblAutoBaseDateValue.Visible = True
                    lblAutoBaseDateLable.Text = dt.Rows(0).Item("PROPERTYNAME")
                    lblAutoBaseDateValue.Text = dt.Rows(0).Item("BASEDATE").ToString
                    lblRTNDurationValue.Text = dt.Rows(0).Item("DURATION").ToString + " " + dt.Rows(0).Item("YEARLABEL").ToString
                ElseIf (dt.Rows(0).Item("DEPENDONTYPE") = 1) Then
                    lblAutoBaseDateValue.Location = New Point(133, 290)
                    lblBasedate.Visible = False
                    dtEditBasedate.Visible = False
                    lblAutoBaseDateLable.Visible = True
                    lblAutoBaseDateValue.Visible = True
                    lblAutoBaseDateLable.Text = dt.Rows(0).Item("PROPERTYNAME")
                    lblAutoBaseDateValue.Text = dt.Rows(0).Item("BASEDATE")
                    lblRTNDurationValue.Text = dt.Rows(0).Item("DURATION").ToString + " " + dt.Rows(0).Item("YEARLABEL").ToString
                End If
                ' The hidden date editor still gets the base date, so the value is kept even
                ' though the label shows it.
                dtEditBasedate.EditValue = dt.Rows(0).Item("BASEDATE")
                ' Duration type and length are converted with CInt. A null or non-numeric value
                ' throws and is caught below, which leaves the labels already set in place.
                DisposedDateCalculationForAutoSeries(CInt(dt.Rows(0).Item("DURATIONTYPE").ToString), CInt(dt.Rows(0).Item("DURATION").ToString))
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' blnReadonly True locks the editors and False unlocks them, with some controls forced to stay
    ''' locked.
    ''' </summary>
    Private Sub EnableDisableControl(ByVal blnReadonly As Boolean)
        Try
            cmdSaveToRecord.Properties.ReadOnly = blnReadonly
            ' In the hold-query screen, unlocking affects only the hold type and reason and leaves
            ' every other control as it was.
            If Not blnReadonly AndAlso intCallFrom = 3 Then
                LkpHoldtype.Properties.ReadOnly = blnReadonly
                ' A hold reason can be edited only once a hold type is chosen. An empty hold type
                ' keeps the reason locked in both modes.
                If LkpHoldtype.EditValue = "" Then
                    txtHoldReason.Properties.ReadOnly = True
                Else
                    txtHoldReason.Properties.ReadOnly = blnReadonly
                End If
                Exit Sub
            End If
            LkpHoldtype.Properties.ReadOnly = blnReadonly
            txtHoldReason.Properties.ReadOnly = blnReadonly
            lkpRecordSeries.Properties.ReadOnly = blnReadonly
            dtEditBasedate.Properties.ReadOnly = blnReadonly
            txtRecDesc.Properties.ReadOnly = blnReadonly
            txtSeriesDesc.Properties.ReadOnly = blnReadonly
            CmdRecordSeriesSelect.Enabled = Not blnReadonly
            ' When the record type Tag is 2, the name stays locked even in edit mode.
            If lblRecordTypeValue.Tag = 2 Then
                txtName.Properties.ReadOnly = True
            Else
                txtName.Properties.ReadOnly = blnReadonly
            End If
            LkpHoldtype.Properties.ReadOnly = blnReadonly
            If LkpHoldtype.EditValue = "" Then
                txtHoldReason.Properties.ReadOnly = True
            Else
                txtHoldReason.Properties.ReadOnly = blnReadonly
            End If
            ' Volume stays locked for record type Tag 2 and in query mode.
            If lblRecordTypeValue.Tag = 2 OrElse intCallFrom = 2 Then
                txtVolume.Properties.ReadOnly = True
            Else
                txtVolume.Properties.ReadOnly = blnReadonly
            End If
            CustomFieldsCtrl.AllowEdit = Not blnReadonly
            ' If the base-date editor has been hidden by the auto-series layout, the series
            ' lookup, description and picker stay locked. The load handler calls this before
            ' DisplayRecordsWithAutoSeries, so that lock depends on later calls.
            If Not dtEditBasedate.Visible Then
                lkpRecordSeries.Properties.ReadOnly = True
                txtSeriesDesc.Properties.ReadOnly = True
                CmdRecordSeriesSelect.Enabled = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
