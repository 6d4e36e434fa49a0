' Shows one retention batch from the database: its records in a grid grouped by schedule path, its
' header details in labels and its saved selection criteria in a second grid. From there the user
' can advance the batch, reject it, print it or report on it. The status passed to the constructor
' drives everything: Load calls EnableDisable to set the buttons, then Fill_ViewBatch loads the
' data and finishes with gridColumnSettings to shape the columns. Status changes call
' RTNUPDATEBATCH inside a transaction, set ButtonClick and close with DialogResult OK. Opening a
' record shows it in a modal dialog and then reloads the whole batch. Stored-procedure parameters
' travel in the shared arrParam/arrValue lists, which are rebuilt before each call.
Option Explicit On
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DVCommon

Public Class frmRTNViewBatch
    ''' <summary>
    ''' Key sent to RTNVIEWBATCH to load the batch. The update and report calls use the BATCHID kept
    ''' in lblBatchIDValue.Tag instead, which comes from the batch header row returned by that
    ''' procedure.
    ''' </summary>
    Dim batchID As String
    ''' <summary>
    ''' Set to True once a custom-field result set is found, and it gates the value-merging loops in
    ''' Fill_ViewBatch. Nothing in this form sets it back to False, so it stays True for later
    ''' reloads of the same form.
    ''' </summary>
    Private blnCF As Boolean
    Private bStatus As BatchStatus
    ''' <summary>
    ''' The numeric values matter: cmdBatchStatus_Click sends bStatus + 1 as the new status, so Open
    ''' (1) becomes 2 and Approved (2) becomes 3. Status 5, which cmdReject_Click sends, is matched
    ''' as a bare literal in the Select Case blocks below.
    ''' </summary>
    Enum BatchStatus As Integer
        OpenBatch = 1
        ApprovedBatch = 2
        DisposedBatch = 3
        RejectBatch = 4
    End Enum
    ''' <summary>
    ''' Tells the opener which action completed: 1 after approving, 2 after disposing, 3 after
    ''' rejecting. It stays 0 when the form is closed any other way.
    ''' </summary>
    Private _ButtonClick As Integer
    Property ButtonClick() As Integer
        Get
            Return _ButtonClick
        End Get
        Set(ByVal value As Integer)
            _ButtonClick = value
        End Set
    End Property

    ''' <summary>
    ''' intBStatus is converted implicitly to BatchStatus. A value outside the enum, such as 5, is
    ''' still stored and reaches the Case 5 branches.
    ''' </summary>
    Sub New(ByVal bid As String, ByVal intBStatus As Integer)
        InitializeComponent()
        batchID = bid
        bStatus = intBStatus
    End Sub

    'Set all the captions appropriately according to the status of the batch
    ''' <summary>
    ''' When the form loads sets all the captions and griviews  appropriately according to the status of the batch
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmRTNViewBatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            ' EnableDisable runs before Fill_ViewBatch, so the Enabled values that Fill_ViewBatch
            ' sets from the row count are the ones that take effect.
            EnableDisable()
            cmdBatchStatus.Tag = bStatus
            Fill_ViewBatch()
            ' Grouping is set only after Fill_ViewBatch has bound the table, because the
            ' SERIESPATH column exists only then. ExpandAllGroups opens every group so the records
            ' show without extra clicks.
            gvBatch.Columns("SERIESPATH").GroupIndex = 0
            gvBatch.ExpandAllGroups()
        Catch ex As Exception
            ' Errors are always logged but shown only when show_error is set. Otherwise the form
            ' opens with whatever was loaded before the failure.
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Enable/Disable buttons and ALabels on the basis of Batch Status
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableDisable()
        Try
            ' An open batch hides the approval labels and the report button. An approved batch
            ' turns the status button into Dispose and shows the report button. A disposed batch
            ' hides every action button. Status 5 hides only the status and report buttons, which
            ' leaves Reject and View Records available.
            Select Case Me.bStatus
                Case BatchStatus.OpenBatch
                    lblApprovedBy.Visible = False
                    lblApprovedByValue.Visible = False
                    lblApprovedDate.Visible = False
                    lblApprovedDateValue.Visible = False
                    cmdReport.Visible = False

                Case BatchStatus.ApprovedBatch
                    cmdBatchStatus.Text = My.Resources.ButtonCapDispose
                    ' For an approved batch this Disabled state does not last on load, because
                    ' Fill_ViewBatch runs afterwards and enables View Records whenever the grid
                    ' has rows.
                    cmdViewRecords.Enabled = False
                    cmdReport.Visible = True
                    cmdReport.Text = My.Resources.cmdReport_text

                Case BatchStatus.DisposedBatch
                    cmdBatchStatus.Visible = False
                    cmdReject.Visible = False
                    cmdViewRecords.Visible = False
                    cmdReport.Visible = False

                Case 5
                    cmdBatchStatus.Visible = False
                    cmdReport.Visible = False

            End Select
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'Set the grid view appropriately
    ''' <summary>
    ''' Sets the column captions ,column Index Visibilty and column widths of the groupgridview for all the Batch Statuses 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub gridColumnSettings()
        Try

            ' Columns are addressed by the field names RTNVIEWBATCH returns. Any setting that
            ' throws skips every setting after it, and the catch only logs the error.
            gvBatch.Columns("FILEID").Caption = My.Resources.Col_RecordID_Cap
            gvBatch.Columns("NAMEPATH").Caption = My.Resources.Col_NamePath_Cap
            gvBatch.Columns("SERIESTITLE").Caption = My.Resources.Col_RecSerTitle_Cap
            gvBatch.Columns("FILENAME").Caption = My.Resources.Col_Filename_Cap
            gvBatch.Columns("DISPOSITIONDATE").Caption = My.Resources.Col_DisposeDate_Cap
            gvBatch.Columns("SERIESPATH").Caption = My.Resources.Cap_Retention_Schedule
            gvBatch.Columns("BASEDATE").Caption = My.Resources.Col_BaseDate_Cap
            gvBatch.Columns("VOLUME").Caption = My.Resources.Col_Volume_Cap
            gvBatch.Columns("YEARLABEL").Caption = My.Resources.Col_Duration_Cap

            ' These positions are shared by all statuses. NAMEPATH gets an index far beyond the
            ' column count, which places it last among the visible columns.
            gvBatch.Columns("FILENAME").VisibleIndex = 1
            gvBatch.Columns("SERIESTITLE").VisibleIndex = 3
            gvBatch.Columns("BASEDATE").VisibleIndex = 4
            gvBatch.Columns("DISPOSITIONDATE").VisibleIndex = 5
            gvBatch.Columns("YEARLABEL").VisibleIndex = 6
            gvBatch.Columns("VOLUME").VisibleIndex = 7

            gvBatch.Columns("FILEID").Width = 90
            gvBatch.Columns("FILENAME").Width = 150
            gvBatch.Columns("DISPOSITIONDATE").Width = 100
            gvBatch.Columns("BASEDATE").Width = 90
            gvBatch.Columns("SERIESTITLE").Width = 150
            gvBatch.Columns("VOLUME").Width = 60
            gvBatch.Columns("YEARLABEL").Width = 120
            gvBatch.Columns("NAMEPATH").Width = 200
            gvBatch.Columns("NAMEPATH").VisibleIndex = 50

            ' Open and approved batches hide the same internal columns (VisibleIndex -1 takes them
            ' out of the view but keeps their data) and put FILEDESC in third place. The two cases
            ' differ only in which panels show. A disposed batch shows both panels and leaves its
            ' columns as set above, and status 5 only hides the disposal panel.
            Select Case Me.bStatus
                Case BatchStatus.OpenBatch
                    pnlBatchApproved.Visible = False
                    pnlBatchDisposed.Visible = False
                    gvBatch.Columns("SERIESID").VisibleIndex = -1
                    gvBatch.Columns("SERIESPARENTID").VisibleIndex = -1
                    gvBatch.Columns("DOCUMENTTYPE").VisibleIndex = -1
                    gvBatch.Columns("SERIESDESC").VisibleIndex = -1
                    gvBatch.Columns("BASEDATELABEL").VisibleIndex = -1
                    gvBatch.Columns("HOLDID").VisibleIndex = -1
                    gvBatch.Columns("HOLDREASON").VisibleIndex = -1
                    gvBatch.Columns("CHECKOUTBY").VisibleIndex = -1
                    gvBatch.Columns("CHECKOUTUSER").VisibleIndex = -1
                    gvBatch.Columns("FOLDERID").VisibleIndex = -1
                    gvBatch.Columns("SERIESPATH").VisibleIndex = -1
                    gvBatch.Columns("SERIESTITLE").VisibleIndex = -1
                    gvBatch.Columns("NAMEPATH").VisibleIndex = 50
                    gvBatch.Columns("FILEDESC").VisibleIndex = 2
                    gvBatch.Columns("FILEDESC").Caption = My.Resources.Col_Desc_Cap
                    gvBatch.Columns("FILEDESC").Width = 100

                Case BatchStatus.ApprovedBatch
                    pnlBatchApproved.Visible = True
                    pnlBatchDisposed.Visible = False
                    gvBatch.Columns("SERIESID").VisibleIndex = -1
                    gvBatch.Columns("SERIESPARENTID").VisibleIndex = -1
                    gvBatch.Columns("DOCUMENTTYPE").VisibleIndex = -1
                    gvBatch.Columns("SERIESDESC").VisibleIndex = -1
                    gvBatch.Columns("BASEDATELABEL").VisibleIndex = -1
                    gvBatch.Columns("HOLDID").VisibleIndex = -1
                    gvBatch.Columns("HOLDREASON").VisibleIndex = -1
                    gvBatch.Columns("CHECKOUTBY").VisibleIndex = -1
                    gvBatch.Columns("CHECKOUTUSER").VisibleIndex = -1
                    gvBatch.Columns("FOLDERID").VisibleIndex = -1
                    gvBatch.Columns("SERIESPATH").VisibleIndex = -1
                    gvBatch.Columns("SERIESTITLE").VisibleIndex = -1
                    gvBatch.Columns("FILEDESC").VisibleIndex = 2
                    gvBatch.Columns("FILEDESC").Caption = My.Resources.Col_Desc_Cap
                    gvBatch.Columns("NAMEPATH").VisibleIndex = 50
                    gvBatch.Columns("FILEDESC").Width = 100

                Case BatchStatus.DisposedBatch
                    If (lblBatchTypeValue.Tag = 0) Then

                    End If
                    pnlBatchApproved.Visible = True
                    pnlBatchDisposed.Visible = True

                Case 5
                    pnlBatchDisposed.Visible = False

            End Select
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' To fill and make visibility for all the datacontrols and gridview used to show/operate the Batch and Records
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Fill_ViewBatch()
        Try
            Dim dsElement As New DataSet
            ' Parameter names and values are paired by position, so each Add to arrParam must be
            ' matched by an Add to arrValue in the same order.
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("BATCHID")
            arrValue.Add(batchID)
            ' STATE 2 asks for the disposed form of the result sets and 1 for every other status.
            ' The two shapes are handled by the branches below.
            If bStatus = BatchStatus.DisposedBatch Then
                arrParam.Add("STATE")
                arrValue.Add(2)
            Else
                arrParam.Add("STATE")
                arrValue.Add(1)
            End If
            objDB.storeProcedureDataset("RTNVIEWBATCH", dsElement, arrParam, arrValue, Nothing, Nothing)

            'if Table 2 present in the data set, meaning records to be displayed , changed name of table 2 to custom field and added the custom fields in gridview in retrieved order
            If bStatus = BatchStatus.DisposedBatch Then
                If dsElement.Tables.Contains("TABLE2") Then
                    dsElement.Tables(2).TableName = "CUSTOMFIELD"
                    For Each rw As DataRow In dsElement.Tables("CUSTOMFIELD").Rows
                        Try
                            If Not dsElement.Tables(0).Columns.Contains(rw("CFNAME")) Then
                                dsElement.Tables(0).Columns.Add(rw("CFNAME"), System.Type.GetType("System.String"))
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    blnCF = True
                End If
                ' For each record, every matching row by FILEID is checked, and a cell is filled
                ' only while it is still DBNull, so the first value per record and field wins.
                ' Blank or whitespace values are stored as DBNull.
                For idx As Integer = 0 To dsElement.Tables(0).Rows.Count - 1
                    If blnCF Then
                        Dim rw1 As DataRow = dsElement.Tables(0).Rows(idx)
                        ' The FILEID comparison is late-bound on Object values, so both sides only
                        ' need to compare equal after conversion, not share a type.
                        Dim linqCustomFields = From row As DataRow In dsElement.Tables("CUSTOMFIELD") Where row.Item("FILEID") = dsElement.Tables(0).Rows(idx).Item("FILEID") Select row
                        For Each CFrow In linqCustomFields
                            If rw1.Item(CFrow.Item("CFNAME")) Is DBNull.Value Then
                                rw1.Item(CFrow.Item("CFNAME")) = IIf(CFrow.Item("CUSTFIELDVALUE").ToString.Trim = "", DBNull.Value, CFrow.Item("CUSTFIELDVALUE"))
                            End If
                        Next
                    End If
                Next
            Else
                ' For other statuses the third result set defines the fields: CUSTFIELDID names
                ' the new column, CFDATATYPE picks its type and CFNAME becomes its caption, so
                ' grid headers show the readable name. Any data type other than the four listed
                ' adds no column, and a failed Add, such as a repeated ID, is ignored by the empty
                ' catch.
                If dsElement.Tables.Contains("TABLE2") Then
                    dsElement.Tables(2).TableName = "CUSTOMFIELD"
                    For Each rw As DataRow In dsElement.Tables("CUSTOMFIELD").Rows
                        Try
                            ' The type name is uppercased with the culture passed in, so the match
                            ' does not depend on the user's current culture.
                            Select Case rw.Item("CFDATATYPE").ToString.ToUpper(Cl_En)
                                Case "NUMERIC"
                                    dsElement.Tables(0).Columns.Add(rw.Item("CUSTFIELDID"), System.Type.GetType("System.Double"))
                                    dsElement.Tables(0).Columns.Item(rw.Item("CUSTFIELDID")).Caption = rw.Item("CFNAME")
                                Case "TEXT"
                                    dsElement.Tables(0).Columns.Add(rw.Item("CUSTFIELDID"), System.Type.GetType("System.String"))
                                    dsElement.Tables(0).Columns.Item(rw.Item("CUSTFIELDID")).Caption = rw.Item("CFNAME")
                                Case "STATIC"
                                    dsElement.Tables(0).Columns.Add(rw.Item("CUSTFIELDID"), System.Type.GetType("System.String"))
                                    dsElement.Tables(0).Columns.Item(rw.Item("CUSTFIELDID")).Caption = rw.Item("CFNAME")
                                Case "DATE"
                                    dsElement.Tables(0).Columns.Add(rw.Item("CUSTFIELDID"), System.Type.GetType("System.DateTime"))
                                    dsElement.Tables(0).Columns.Item(rw.Item("CUSTFIELDID")).Caption = rw.Item("CFNAME")
                            End Select
                        Catch ex As Exception
                        End Try
                    Next
                End If

                ' The values live in a fourth result set keyed by FILEID and CUSTFIELDID. Values
                ' are merged only when that set is present.
                If dsElement.Tables.Contains("TABLE3") Then
                    dsElement.Tables(3).TableName = "CFDATA"
                    blnCF = True
                End If

                ' for all the rows in the the dataset's first table which is actually the first table will give datatable0 when it comes to gdControl
                For idx As Integer = 0 To dsElement.Tables(0).Rows.Count - 1
                    If blnCF Then
                        Dim rw1 As DataRow = dsElement.Tables(0).Rows(idx)
                        Dim linqCustomFields = From row As DataRow In dsElement.Tables("CFDATA") Where row.Item("FILEID") = dsElement.Tables(0).Rows(idx).Item("FILEID") Select row
                        For Each CFRow In linqCustomFields
                            If rw1.Item(CFRow.Item("CUSTFIELDID")) Is DBNull.Value Then
                                ' Date values are expected as month/day/year text. The parts are
                                ' split on "/" and passed as parts 2, 0 and 1, which give year,
                                ' month and day. A value with fewer than three parts throws, and
                                ' the outer catch then ends the whole load.
                                If dsElement.Tables(0).Columns.Item(CFRow("CUSTFIELDID")).DataType.ToString = "System.DateTime" Then
                                    If CFRow.Item("CUSTFIELDVALUE").ToString().Trim() = "" Then
                                        rw1.Item(CFRow.Item("CUSTFIELDID")) = DBNull.Value
                                    Else
                                        Dim arr As String() = CFRow.Item("CUSTFIELDVALUE").ToString().Split("/")
                                        Dim d As Date = New Date(arr(2), arr(0), arr(1))
                                        rw1.Item(CFRow.Item("CUSTFIELDID")) = d
                                    End If
                                Else
                                    ' Non-date values are stored as received, and the DataRow
                                    ' converts them to the column's type, such as Double for
                                    ' numeric fields. Blank values become DBNull.
                                    rw1.Item(CFRow.Item("CUSTFIELDID")) = IIf(CFRow.Item("CUSTFIELDVALUE").ToString().Trim() = "", DBNull.Value, CFRow.Item("CUSTFIELDVALUE"))
                                End If
                            End If
                        Next
                    End If
                Next
            End If 'If bStatus = BatchStatus.DisposedBatch
            ' Binding table 0 creates the grid columns that gridColumnSettings and Load rely on.
            ' The labels read the first row of table 1, so that row must exist.
            gdbatch.DataSource = dsElement.Tables(0)
            lblBatchIDValue.Tag = dsElement.Tables(1).Rows(0).Item("BATCHID")
            lblBatchIDValue.Text = dsElement.Tables(1).Rows(0).Item("BATCHNO")
            lblBatchNameValue.Text = dsElement.Tables(1).Rows(0).Item("BATCHNAME")
            lblBatchNotesValue.Text = dsElement.Tables(1).Rows(0).Item("BATCHDESC")
            ' A BATCHTYPE of 0 shows the physical caption and any other value shows the digital
            ' caption. The raw value is also kept in the Tag.
            lblBatchTypeValue.Text = IIf(dsElement.Tables(1).Rows(0).Item("BATCHTYPE") = 0, My.Resources.Record_Type_Physical, My.Resources.Record_Type_Digital)
            lblBatchTypeValue.Tag = dsElement.Tables(1).Rows(0).Item("BATCHTYPE")
            lblBatchCreatedDateValue.Text = dsElement.Tables(1).Rows(0).Item("CREATEDDATE")
            lblBatchCreatedByValue.Text = dsElement.Tables(1).Rows(0).Item("CREATEDBY")
            ' STARTDATE is the only header field checked for DBNull. Every other field is assigned
            ' directly.
            lblBStartDateValue.Text = IIf(dsElement.Tables(1).Rows(0).Item("STARTDATE") Is DBNull.Value, "", dsElement.Tables(1).Rows(0).Item("STARTDATE"))
            lblBEndDateValue.Text = dsElement.Tables(1).Rows(0).Item("ENDDATE")
            lblSeriesnameValue.Text = dsElement.Tables(1).Rows(0).Item("RECORDSERIESCOLLECTION")
            lblSeriesnameValue.ToolTip = dsElement.Tables(1).Rows(0).Item("RECORDSERIESCOLLECTION")

            ' Approval details are filled for approved and disposed batches, and disposal details
            ' only for disposed ones, matching the panels that gridColumnSettings shows.
            If bStatus = BatchStatus.ApprovedBatch Then
                lblApprovedByValue.Text = dsElement.Tables(1).Rows(0).Item("APPROVEDBY")
                lblApprovedDateValue.Text = dsElement.Tables(1).Rows(0).Item("APPROVEDDATE")
            ElseIf bStatus = BatchStatus.DisposedBatch Then
                lblApprovedByValue.Text = dsElement.Tables(1).Rows(0).Item("APPROVEDBY")
                lblApprovedDateValue.Text = dsElement.Tables(1).Rows(0).Item("APPROVEDDATE")
                lblDisposedByValue.Text = dsElement.Tables(1).Rows(0).Item("DISPOSEDBY")
                lblDisposedDateVaule.Text = dsElement.Tables(1).Rows(0).Item("DISPOSEDDATE")
            End If

            ' An empty batch disables viewing and status changes. Any row enables both, even for
            ' an approved batch that EnableDisable had disabled.
            If gvBatch.RowCount > 0 Then
                cmdViewRecords.Enabled = True
                cmdBatchStatus.Enabled = True
            Else
                cmdViewRecords.Enabled = False
                cmdBatchStatus.Enabled = False
            End If
            ' CRITERIA is read as groups of four fields separated by "♠": condition, custom field,
            ' criteria and value. For example, "A♠B♠C♠D♠E♠F♠G♠H♠" splits into nine elements, the
            ' last one empty, so the loop runs with i from 0 to 7. At i = 0 it reads elements 0–3,
            ' then i = i + 3 plus Next moves i to 4, it reads elements 4–7, and at 8 the loop
            ' ends. An empty CRITERIA splits into one element, so no rows are added.
            Dim result As String() = dsElement.Tables(1).Rows(0).Item("CRITERIA").ToString.Split("♠")
            Dim dtCustomFields As New DataTable("CUSTOMFIELDS")
            Dim dcCus(4) As DataColumn
            dcCus(0) = New DataColumn(My.Resources.Resources.Column_Header_Condition, System.Type.GetType("System.String"))
            dcCus(1) = New DataColumn(My.Resources.Resources.Column_Header_CustomField, System.Type.GetType("System.String"))
            dcCus(2) = New DataColumn(My.Resources.Resources.Column_Header_Criteria, System.Type.GetType("System.String"))
            dcCus(3) = New DataColumn(My.Resources.Resources.Column_Header_Val, System.Type.GetType("System.String"))
            dtCustomFields.Columns.AddRange(dcCus)
            Dim drCustomFields As DataRow
            For i As Integer = 0 To result.Count - 2
                drCustomFields = dtCustomFields.NewRow()
                drCustomFields(My.Resources.Resources.Column_Header_Condition) = result(i)
                drCustomFields(My.Resources.Resources.Column_Header_CustomField) = result(i + 1)
                drCustomFields(My.Resources.Resources.Column_Header_Criteria) = result(i + 2)
                drCustomFields(My.Resources.Resources.Column_Header_Val) = result(i + 3)
                dtCustomFields.Rows.Add(drCustomFields)
                i = i + 3
            Next
            gdCustomFields.DataSource = dtCustomFields
            ' The condition column gets a blank header and a narrow width because it holds only a
            ' short connector.
            gvCustomFields.Columns(My.Resources.Resources.Column_Header_Condition).Caption = " "
            gvCustomFields.Columns(My.Resources.Resources.Column_Header_Condition).Width = 20
            gvCustomFields.Columns(My.Resources.Resources.Column_Header_Criteria).Width = 40
            dsElement.Dispose()
            ' Column settings come last because the columns exist only after the table is bound
            ' above.
            gridColumnSettings()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes the Form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Calls the view records Sub
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdViewRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewRecords.Click
        Try
            ViewRecords()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the focused record of the batch and reloads the batch afterwards
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ViewRecords()
        Dim dt As DataTable
        Dim dr As ArrayList = New ArrayList
        Try

            ' An empty grid has nothing to open. If no row is focused, the first row is used.
            If gvBatch.RowCount = 0 Then Exit Sub

            If gvBatch.FocusedRowHandle < 0 Then
                gvBatch.FocusedRowHandle = 0
            End If


            arrParam = New ArrayList
            arrValue = New ArrayList

            ' The focused record's FILEID is sent as FID, together with the current user, to
            ' RTNGETRECORD. If no row comes back, nothing opens.
            Dim rid As String = gvBatch.GetRowCellValue(gvBatch.FocusedRowHandle, "FILEID")
            arrParam.Add("FID")
            arrValue.Add(rid)
            arrParam.Add("UID")
            arrValue.Add(strUserId)
            dt = objDB.storeProcedureDataTable("RTNGETRECORD", arrParam, arrValue, Nothing)
            If dt.Rows.Count = 0 Then Exit Sub
            ' Data rows have handles 0 to DataRowCount - 1, and group rows have negative handles,
            ' so only record IDs are collected. The list is passed with the focused handle to
            ' frmRTNNewRecord.
            For i As Integer = 0 To gvBatch.DataRowCount - 1
                dr.Add(gvBatch.GetRowCellValue(i, "FILEID"))
            Next
            Dim RT_NewRecord As New frmRTNNewRecord("S", 3, True, gvBatch.GetFocusedRowCellValue("FILEID"), 2, dt, gvBatch.FocusedRowHandle, dr, False)
            RT_NewRecord.ShowDialog()
            RT_NewRecord.Dispose()
            ' The batch is reloaded after the dialog closes, so any changes made to the record
            ' show up in the grid.
            Fill_ViewBatch()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Moves the batch to its next status: approves an open batch or disposes an approved batch
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdBatchStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBatchStatus.Click
        Dim blnTransOpen As Boolean
        Dim disposeNote As String = ""
        Try
            ' Each status has its own check. An open batch needs the approve right and a Yes to
            ' RT63. An approved batch needs the dispose right and a Yes from
            ' FrmMessageDisposeBatch, whose note is then captured. Other statuses go through with
            ' no check, and EnableDisable hides this button for them.
            Select Case Me.bStatus
                Case BatchStatus.OpenBatch
                    If RTNAppRight(RTNRIGHT.APPROVEDBATCH) = False Then
                        XtraMessageBox.Show(Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Exit Sub
                    Else
                        If XtraMessageBox.Show(Message("RT63"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                    End If

                Case BatchStatus.ApprovedBatch
                    If RTNAppRight(RTNRIGHT.DISPOSEBATCH) = False Then
                        XtraMessageBox.Show(Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                        Exit Sub
                    Else
                        Using dsp As New FrmMessageDisposeBatch
                        If dsp.ShowDialog() <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                        disposeNote = dsp.getDisposeNotes()
                        End Using
                    End If

            End Select
            ' Nothing is sent for an empty batch, and the form stays open.
            If gvBatch.RowCount > 0 Then
                arrParam = New ArrayList
                arrValue = New ArrayList

                arrParam.Add("BATCHID")
                arrValue.Add(lblBatchIDValue.Tag)
                arrParam.Add("UID")
                arrValue.Add(strUserId)

                arrParam.Add("BATCHSTATUS")
                ' The new status is the current one plus one, so 1 becomes 2 and 2 becomes 3.
                ' DISPOSENOTE stays empty unless the dispose dialog supplied a note.
                arrValue.Add(bStatus + 1)
                arrParam.Add("DISPOSENOTE") ' disposeNote passed here as the disposenote is set only if the batchstatus is disposed
                arrValue.Add(disposeNote)
                Try
                    ' This method opens, commits and rolls back a transaction only when none is
                    ' active on objDB. If one is already active, the update joins it, and the
                    ' commit, ButtonClick and closing of the form are all skipped.
                    If Not objDB.blnTran Then
                        objDB.BeginTran()
                        blnTransOpen = True
                    Else
                        blnTransOpen = False
                    End If
                    objDB.storeProcedureNonQuery("RTNUPDATEBATCH", arrParam, arrValue)
                    If blnTransOpen Then
                        If objDB.blnTran Then
                            objDB.CommitTran()
                            ' ButtonClick is chosen from the status before the change, so 1 means
                            ' approved and 2 means disposed.
                            If bStatus = BatchStatus.OpenBatch Then
                                ButtonClick = 1
                            ElseIf bStatus = BatchStatus.ApprovedBatch Then
                                ButtonClick = 2
                            End If
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                        End If
                    End If
                Catch ex As Exception
                    ' Rollback happens only for a transaction this method opened. The error is
                    ' shown whatever the show_error setting.
                    If blnTransOpen Then
                        If objDB.blnTran Then
                            objDB.RollbackTran()
                        End If
                    End If
                    WriteLog(ex.ToString)
                    XtraMessageBox.Show(ex.Message, strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                arrParam.Clear()
                arrValue.Clear()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' prints the main data grid when 'print' button is clicked, prints according to the bacthstatus according to the appropriate caption for the report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdBatchPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBatchPrint.Click
        Try
            ' The report header is the status-specific caption plus the batch number. For any
            ' other status nothing is printed.
            If bStatus = BatchStatus.OpenBatch Then
                Grid_Print(gdbatch, My.Resources.Report_Header_OpenBatch + "-" + lblBatchIDValue.Text)
            ElseIf bStatus = BatchStatus.ApprovedBatch Then
                Grid_Print(gdbatch, My.Resources.Report_Header_ApprovedBatch + "-" + lblBatchIDValue.Text)
            ElseIf bStatus = BatchStatus.DisposedBatch Then
                Grid_Print(gdbatch, My.Resources.Report_Header_DisposedBatch + "-" + lblBatchIDValue.Text)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Prints the BatchGridview on pressing the 'Print' Button 
    ''' </summary>
    ''' <param name="gdPrint"></param>
    ''' <remarks></remarks>
    Public Sub Grid_Print(ByVal gdPrint As DevExpress.XtraGrid.GridControl, ByVal strHeaderCaption As String)
        Try
            ' The grid's MainView must be a GridView, otherwise the cast throws and is caught
            ' below.
            Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(gdPrint.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim str As New IO.MemoryStream
            ' The layout is saved before the best-fit and wrap changes, and the stream is rewound
            ' so it can be restored from the start after the preview closes. This puts the
            ' on-screen column widths back.
            view.SaveLayoutToStream(str)
            str.Seek(0, System.IO.SeekOrigin.Begin)
            view.BestFitColumns()
            view.AppearancePrint.HeaderPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
            view.Appearance.HeaderPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap

            Dim printingSystem1 As DevExpress.XtraPrinting.PrintingSystem = New DevExpress.XtraPrinting.PrintingSystem()
            Dim link1 As DevExpress.XtraPrinting.PrintableComponentLink = New DevExpress.XtraPrinting.PrintableComponentLink()

            Dim phf As DevExpress.XtraPrinting.PageHeaderFooter = link1.PageHeaderFooter
            phf.Header.Font = New System.Drawing.Font("Tahoma", 15, FontStyle.Regular, GraphicsUnit.Point, 0)
            phf.Header.Content.Clear()
            phf.Header.LineAlignment = DevExpress.XtraPrinting.BrickAlignment.Center
            ' The three entries fill the left, center and right header areas, so the caption
            ' appears on the left.
            phf.Header.Content.AddRange(New String() {strHeaderCaption, "", ""})
            printingSystem1.PreviewFormEx.Text = strDVTitleRetnetion & " - " & strHeaderCaption

            phf.Footer.Content.Add(My.Resources.Report_Footer)
            phf.Footer.Content.Add("")
            ' This DevExpress placeholder is replaced by page numbering and fills the right footer
            ' area.
            phf.Footer.Content.Add("[Page # of Pages #]")

            link1.Component = gdPrint
            printingSystem1.PreviewFormEx.WindowState = FormWindowState.Normal
            printingSystem1.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
            printingSystem1.PreviewFormEx.PrintingSystem.SetCommandVisibility(CType(7, DevExpress.XtraPrinting.PrintingSystemCommand), DevExpress.XtraPrinting.CommandVisibility.None)
            printingSystem1.PreviewFormEx.AutoScroll = False
            printingSystem1.ShowPrintStatusDialog = False
            printingSystem1.ShowMarginsWarning = False
            printingSystem1.PreviewFormEx.PrintControl.ShowPageMargins = False

            printingSystem1.ExportOptions.PrintPreview.ActionAfterExport = DevExpress.XtraPrinting.ActionAfterExport.AskUser
            printingSystem1.ExportOptions.PrintPreview.ShowOptionsBeforeExport = False
            ' Landscape pages with narrow side margins leave the most width for the grid's
            ' columns.
            link1.Landscape = True
            link1.Margins.Top = 75
            link1.Margins.Left = 5
            link1.Margins.Right = 5
            link1.Margins.Bottom = 75
            link1.PrintingSystem = printingSystem1
            ' The document is built only after the component and printing system are attached.
            ' ShowPreviewDialog blocks until the user closes it, and only then is the layout
            ' restored.
            link1.CreateDocument()
            link1.ShowPreviewDialog()
            view.RestoreLayoutFromStream(str)
            str.Seek(0, System.IO.SeekOrigin.Begin)
            ' Disposes the header font created above.
            phf.Header.Font.Dispose()
            link1.Dispose()
            printingSystem1.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Prints the grouped grid
    ''' </summary>
    ''' <param name="dv">
    ''' Data to print
    ''' </param>
    ''' <returns>
    ''' Returns false if width of paper is too narrow
    ''' </returns>
    ''' <remarks></remarks>
    Public Function PrintGroupingGrid(ByVal dv As DataView) As Boolean


        Dim ps As DevExpress.XtraPrinting.PrintingSystem
        Dim gr As DevExpress.XtraPrinting.BrickGraphics
        Dim pw As Integer                         'printing width
        Dim linecount As Integer
        Dim row As DataRow
        Dim rowHeight As Integer
        Dim defColWidth As Integer
        Dim coverColWidth As Integer
        Dim PreviousSeries As String
        Dim FirstRow As Boolean
        Dim ImageRowHeight As Integer
        Dim imgNoImage As Image
        Dim IsUnionRectangleNotEnd As Boolean

        ' The view is built on dv.Table itself, so any filter or sort on dv is ignored and rows
        ' come in the table's default order.
        Using dv2 As New DataView(dv.Table)

            ps = New DevExpress.XtraPrinting.PrintingSystem
            gr = ps.Graph
            ps.Begin()

            ' Usable page width in printing units, truncated and reduced by one.
            pw = Fix(gr.ClientPageSize.Width) - 1

            gr.StringFormat = New DevExpress.XtraPrinting.BrickStringFormat(StringAlignment.Center, StringAlignment.Center)
            gr.BorderColor = Color.Black
            gr.Font = New Font("Arial", 10, FontStyle.Bold)
            rowHeight = gr.Font.Height + 4
            ' The right-hand image column is given rowHeight × 10 / 3, and the text columns share
            ' the rest. For example, a rowHeight of 20 reserves 66.67. With pw = 700, defColWidth
            ' becomes 633 after rounding to Integer, which leaves the image column 67 wide.
            defColWidth = (pw - ((rowHeight * 10) / 3))
            coverColWidth = defColWidth
            ImageRowHeight = rowHeight * 2

            ' If the page cannot even hold the image column, the document is ended and False is
            ' returned without a preview.
            If pw < (CInt(rowHeight * 10) / 3) Then
                ps.End()
                Return False
            End If

            linecount = 1

            gr.Modifier = CType(1, DevExpress.XtraPrinting.BrickModifier)
            gr.BackColor = SystemColors.Highlight


            PreviousSeries = String.Empty
            gr.BorderColor = Color.Gray

            FirstRow = True
            IsUnionRectangleNotEnd = False

            For i As Integer = 0 To dv2.Count - 1

                row = dv2(i).Row

                ' A series header band is drawn each time RECORDSERIES differs from the previous
                ' row, so rows must be sorted by series to get one header per series. Each series
                ' is wrapped in a union rectangle, and the previous one is closed before the next
                ' begins.
                If PreviousSeries <> CType(row("RECORDSERIES"), String) Then

                    If IsUnionRectangleNotEnd Then

                        gr.EndUnionRect()

                    End If

                    IsUnionRectangleNotEnd = True

                    gr.BeginUnionRect()

                    'Print series
                    gr.StringFormat = gr.StringFormat.ChangeAlignment(StringAlignment.Near)

                    gr.Font = New Font("Tahoma", 10, FontStyle.Bold)
                    gr.BackColor = Color.FromArgb(&HFF, &HF1, &HDB)

                    Dim plusRow As Integer = 0

                    ' Every series header after the first is pushed down one extra row height to
                    ' leave a gap.
                    If FirstRow = False Then
                        plusRow = rowHeight
                    End If

                    FirstRow = False

                    Dim tx As DevExpress.XtraPrinting.TextBrick

                    tx = gr.DrawString(My.Resources.Resources.Col_Record_Series & ":" & row("RECORDSERIES"), Color.FromArgb(27, 91, 182), New RectangleF(0, linecount + plusRow, pw, rowHeight), DevExpress.XtraPrinting.BorderSide.Top)

                    tx.SeparableHorz = True
                    tx.Padding = New DevExpress.XtraPrinting.PaddingInfo(8, 8, 0, 0, 96)
                    linecount = linecount + rowHeight + plusRow
                End If

                PreviousSeries = CType(row("RECORDSERIES"), String)
                gr.Font = New Font("Tahoma", 10)
                gr.BackColor = Color.White
                gr.StringFormat = gr.StringFormat.ChangeAlignment(StringAlignment.Center)
                ' Each record takes two lines. Fields 0–2 share the first line in thirds, fields
                ' 3–4 share the second line in halves, and the image cell to the right spans both
                ' lines. Fields are taken by position, so the column order of dv.Table decides
                ' what prints where.
                gr.DrawString(row(0).ToString, Color.Black, New RectangleF(0, linecount, coverColWidth / 3, rowHeight), DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom)
                gr.DrawString(row(1).ToString, Color.Black, New RectangleF(coverColWidth / 3, linecount, coverColWidth / 3, rowHeight), DevExpress.XtraPrinting.BorderSide.All)
                gr.DrawString(row(2).ToString, Color.Black, New RectangleF(coverColWidth / 3 * 2, linecount, coverColWidth - (coverColWidth / 3 * 2), rowHeight), DevExpress.XtraPrinting.BorderSide.All)

                gr.DrawString(row(3).ToString, Color.Black, New RectangleF(0, linecount + rowHeight, coverColWidth / 2, rowHeight), DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right Or DevExpress.XtraPrinting.BorderSide.Bottom)
                gr.DrawString(row(4).ToString, Color.Black, New RectangleF(coverColWidth / 2, linecount + rowHeight, coverColWidth - coverColWidth / 2, rowHeight), DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Bottom)

                gr.DrawImage(imgNoImage, New RectangleF(coverColWidth, linecount, pw - coverColWidth, ImageRowHeight), DevExpress.XtraPrinting.BorderSide.All, gr.BackColor)


                ' Moves down past the record's two lines.
                linecount += rowHeight * 2

            Next i

            ' Closes the union rectangle of the last series.
            If IsUnionRectangleNotEnd Then

                gr.EndUnionRect()

            End If


            ' The document is ended before the preview so that all the drawn bricks appear.
            ps.End()
            ps.PreviewFormEx.StartPosition = Windows.Forms.FormStartPosition.Manual
            ps.PreviewFormEx.WindowState = FormWindowState.Normal
            ps.PreviewFormEx.ShowDialog()

        End Using

        ' True means the preview was shown and has been closed.
        Return True

    End Function

    ''' <summary>
    ''' Rejects the batch when the button is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReject.Click
        Dim blnTransOpen As Boolean
        Try
            ' Rejecting requires the approve right. The confirmation defaults to the second
            ' button, No.
            If RTNAppRight(RTNRIGHT.APPROVEDBATCH) = True Then
                If XtraMessageBox.Show(Me, Message("RT53"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    arrParam = New ArrayList
                    arrValue = New ArrayList

                    arrParam.Add("BATCHID")
                    arrValue.Add(lblBatchIDValue.Tag)
                    arrParam.Add("UID")
                    arrValue.Add(strUserId)

                    arrParam.Add("BATCHSTATUS")
                    ' Sends status 5, the value that EnableDisable and gridColumnSettings match
                    ' with Case 5.
                    arrValue.Add(5)
                    arrParam.Add("DISPOSENOTE")
                    arrValue.Add("")

                    Try
                        If Not objDB.blnTran Then
                            objDB.BeginTran()
                            blnTransOpen = True
                        Else
                            blnTransOpen = False
                        End If
                        objDB.storeProcedureNonQuery("RTNUPDATEBATCH", arrParam, arrValue)
                        If blnTransOpen Then
                            If objDB.blnTran Then
                                objDB.CommitTran()
                                ' The same transaction rule applies as when changing status:
                                ' ButtonClick 3 and closing happen only after this method commits
                                ' its own transaction.
                                ButtonClick = 3
                                Me.DialogResult = Windows.Forms.DialogResult.OK
                                Me.Close()
                            End If
                        End If
                    Catch ex As Exception
                        If blnTransOpen Then
                            If objDB.blnTran Then
                                objDB.RollbackTran()
                            End If
                        End If
                        WriteLog(ex.ToString)
                        XtraMessageBox.Show(ex.Message, strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                    arrParam.Clear()
                    arrValue.Clear()
                End If
            Else
                XtraMessageBox.Show(Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Retention Report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReport.Click
        Dim dt As New DataTable
        Try
            ' The report requires the create-batch right.
            If RTNAppRight(RTNRIGHT.CREATEBATCH) Then
                arrParam = New ArrayList
                arrValue = New ArrayList
                arrParam.Add("STATE")
                arrValue.Add(2)
                arrParam.Add("BATCHID")
                arrValue.Add(lblBatchIDValue.Tag)
                ' Sends STATE 2 and the batch ID to RTNBATCHREPORT. The rows returned become the
                ' report's data source and feed the label bindings below.
                dt = objDB.storeProcedureDataTable("RTNBATCHREPORT", arrParam, arrValue, Nothing)
                arrParam.Clear()
                arrValue.Clear()

                ' The form closes with OK before the report is built, so the preview appears after
                ' this form has gone.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Dim rpt As New RepRTNDisposedRecord

                Dim grpHead As New DevExpress.XtraReports.UI.GroupHeaderBand()
                rpt.Bands.Add(grpHead)
                Dim grpField As New DevExpress.XtraReports.UI.GroupField("SERIESPATH")
                ' Fill statement for the label (displaying total sizes, relevant to respective group by row) use with DevExpress.XtraReports.UI.GroupField()

                Dim xrGrpColSummary As New DevExpress.XtraReports.UI.XRSummary()
                ' A Sum summary over VOLUME feeds the volume total label.
                xrGrpColSummary.Func = DevExpress.XtraReports.UI.SummaryFunc.Sum
                xrGrpColSummary.Running = CType(2, DevExpress.XtraReports.UI.SummaryRunning)

                ' The company name comes from the setting row whose SR_NO is '1' and is shown in
                ' the report's address label.
                Dim strAddress As String = objDB.cmdExecuteScalar("Select COMPANYNAME from setting where SR_NO ='1'", False)
                rpt.lblVolumeReportSum.Summary = xrGrpColSummary
                rpt.lblAddress.Text = strAddress

                rpt.lblVolumeReportSum.DataBindings.Add("Text", dt, "VOLUME") 'taken for total sizes
                rpt.lblBatchNoValue.DataBindings.Add("Text", dt, "BATCHNO")
                rpt.lblRetentionValue.DataBindings.Add("Text", dt, "DURATION")
                rpt.lblDateRangeValue.DataBindings.Add("Text", dt, "DATERANGE")
                rpt.lblVolumeValue.DataBindings.Add("Text", dt, "VOLUME")
                rpt.lblFileNameValue.DataBindings.Add("Text", dt, "SERIESPATH")
                ' This reads the first report row, so RTNBATCHREPORT must return at least one. A
                ' nonzero BATCHTYPE replaces the volume captions with size captions.
                If (dt.Rows(0).Item("BATCHTYPE") <> 0) Then
                    rpt.lblVolume.Text = My.Resources.Report_Size_Cap
                    rpt.lblTotalVolume.Text = My.Resources.Report_Total_Size_Cap
                End If

                rpt.DataSource = dt
                rpt.ShowPreview()
                dt.Dispose()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the focused record when a row of the grid is double clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gvBatch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvBatch.DoubleClick
        Try
            ' Right-button double clicks are ignored. The hit test limits opening to clicks on a
            ' row or cell, and the check FocusedRowHandle >= 0 excludes group rows, whose handles
            ' are negative.
            If (DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e).Button = Windows.Forms.MouseButtons.Right) Then Exit Sub
            Dim info As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            info = gvBatch.CalcHitInfo(New System.Drawing.Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e).Y))
            If info.InRow Or info.InRowCell Then
                If gvBatch.SelectedRowsCount > 0 Then
                    If (gvBatch.FocusedRowHandle >= 0) Then
                        ViewRecords()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


End Class
