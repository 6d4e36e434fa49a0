' A dialog that creates or edits one record series row. On load it fills the duration-type lookup;
' when strRSID is set, it reads the row through RTNGETRECORDSERIES into the controls. The
' retention radio group switches between a manual mode, which uses a base date label, and an
' automatic mode, where a token list holds profile/property pairs encoded as
' "profileID♠propertyID" and joined by commas. Save checks a right, runs ValidateRecord, then
' sends the fields to RTNSETRECORDSERIES inside a transaction it opens only when none is active.
' The shared arrParam/arrValue lists are rebuilt for each call, and each name must be added in
' step with its value.
Imports DevExpress.XtraEditors
Imports DVCommon

Public Class frmRTNRecordSeries

    ''' <summary>
    ''' Holds the RTNYEARTYPE rows that fillDurationtype binds as the duration lookup's data source.
    ''' </summary>
    Dim dsDuration As New DataSet
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Edit mode: a non-Nothing strRSID makes Load read the existing row and makes Save send ACTION
    ''' 2 for that ID. This constructor does not set blnChild, so the parent ID is sent on save only
    ''' if blnChild is already True.
    ''' </summary>
    Public Sub New(ByVal strRecSerID As String, ByVal strRecperID As String)
        strRSID = strRecSerID
        strRSParentID = strRecperID

        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Create mode under a parent: strRSID is not set here. A True blnChild makes Save send
    ''' strRSParentID as SERIESPARENTID, and ValidateRecord checks title uniqueness among that
    ''' parent's children.
    ''' </summary>
    Public Sub New(ByVal strRecperID As String, ByVal blnCh As Boolean)
        strRSParentID = strRecperID
        blnChild = blnCh
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order of steps matters. The lookup is filled before loadRecordSeries assigns its
    ''' EditValue. Both selectors are reset to -1, so the later assignment of 0 or a loaded index
    ''' counts as a change and raises their SelectedIndexChanged handlers.
    ''' </summary>
    Private Sub frmRTNRecordSeries_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            fillDurationtype()
            Me.rdgRetDepOn.SelectedIndex = -1
            Me.cmbAutoRetentType.SelectedIndex = -1
            Me.tknProfPropList.ReadOnly = False
            Me.tknProfPropList.EditValue = ""

            ' A Nothing ID means create mode. The form defaults to manual retention with an
            ' editable base date label, and the first automatic type is preselected.
            If Not strRSID Is Nothing Then
                loadRecordSeries()
            Else
                Me.rdgRetDepOn.SelectedIndex = 0
                Me.pnlManual.Enabled = True
                Me.pnlAuto.Enabled = False
                Me.txtBasedate.Enabled = True
                cmbAutoRetentType.SelectedIndex = 0
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the row for strRSID and copies it into the controls. It uses Rows(0) directly, so an
    ''' empty result throws, the exception is logged, and the controls keep their defaults.
    ''' </summary>
    Private Sub loadRecordSeries()
        Try
            Dim dtRecordSeries As New DataTable
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("SERIESID")
            arrValue.Add(strRSID)

            dtRecordSeries = objDB.storeProcedureDataTable("RTNGETRECORDSERIES", arrParam, arrValue, Nothing)
            ' Columns are assigned without a DBNull check. A null value throws inside the Try, and
            ' the fields after it are not loaded.
            txtTitle.Text = dtRecordSeries.Rows(0)("SERIESTITLE")
            txtDesc.Text = dtRecordSeries.Rows(0)("SERIESDESC")
            txtBasedate.Text = dtRecordSeries.Rows(0)("BASEDATELABEL")
            ChkAllowDateEdit.CheckState = IIf(dtRecordSeries.Rows(0)("ALLOWBASEDATECHANGE"), CheckState.Checked, CheckState.Unchecked)
            chkRequired.CheckState = IIf(dtRecordSeries.Rows(0)("BASEDATEREQUIRED"), CheckState.Checked, CheckState.Unchecked)

            spnDuration.Text = dtRecordSeries.Rows(0)("DURATION")
            ' The stored type is converted to Decimal before it is matched against the lookup,
            ' whose ValueMember is the first RTNYEARTYPE column.
            LkpDurationType.EditValue = Convert.ToDecimal(dtRecordSeries.Rows(0)("DURATIONTYPE"))

            ' A stored "0" maps to index 0 and any other value maps to 1. For example,
            ' SERIESDEPENDSON "1" selects automatic mode. Setting cmbAutoRetentType here raises
            ' its handler, which clears the tokens before the stored pairs are re-added below.
            rdgRetDepOn.SelectedIndex = IIf(dtRecordSeries.Rows(0)("SERIESDEPENDSON") = "0", 0, 1)
            cmbAutoRetentType.SelectedIndex = IIf(dtRecordSeries.Rows(0)("SERIESDEPENDSONTYPE") = "0", 0, 1)

            If rdgRetDepOn.SelectedIndex = 0 Then
                Me.tknProfPropList.EditValue = ""
            ElseIf rdgRetDepOn.SelectedIndex = 1 Then
                ' PROFILEID and PROPERTYID are parallel lists, each ending with ♠. For example,
                ' "P1♠P2♠" splits into {"P1","P2",""}, so the loop stops at Length - 2 to skip the
                ' empty last element. Index i pairs profile i with property i.
                Dim strProfIDs As String = dtRecordSeries.Rows(0)("PROFILEID")
                Dim strPropIDs As String = dtRecordSeries.Rows(0)("PROPERTYID")
                Dim arrProfileID() As String = strProfIDs.ToString.Split("♠")
                Dim arrPropID() As String = strPropIDs.ToString.Split("♠")
                tknProfPropList.Properties.Tokens.Clear()
                Dim str As String
                For i As Integer = 0 To arrProfileID.Length - 2
                    ' Each profile name is looked up separately to serve as the token caption. The
                    ' token value keeps the ID pair that cmdSave_Click later splits apart again.
                    str = objDB.cmdExecuteScalar("SELECT PROFILENAME FROM PROFILE WHERE PROFILEID='" & Replace(arrProfileID(i), "'", "''") & "'", False)
                    tknProfPropList.Properties.Tokens.Add(New DevExpress.XtraEditors.TokenEditToken(str, arrProfileID(i) & "♠" & arrPropID(i)))
                    ' EditValue is the comma-joined list of token values. When HasTokens is False
                    ' the pair is assigned alone; otherwise it is appended after a comma, giving
                    ' for example "P1♠A,P2♠B".
                    If tknProfPropList.HasTokens = False Then
                        tknProfPropList.EditValue = arrProfileID(i) & "♠" & arrPropID(i)
                    Else
                        tknProfPropList.EditValue = tknProfPropList.EditValue & "," & arrProfileID(i) & "♠" & arrPropID(i)
                    End If
                Next
            End If

            ' The shared parameter lists are released so that the next call starts from new lists.
            arrParam = Nothing
            arrValue = Nothing
            dtRecordSeries.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim blnBegin As Boolean
            Dim arrProfileID() As String
            Dim arrPropID() As String
            Dim strProfString As String
            Dim strPropString As String

            arrParam = New ArrayList
            arrValue = New ArrayList

            ' Without the EDITDELETERECORD right, message RT26 is shown and nothing is validated
            ' or sent.
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then
                If ValidateRecord() = True Then
                    ' ACTION is 1 in create mode and 2 in edit mode. SERIESID is DBNull in create
                    ' mode.
                    arrParam.Add("ACTION")
                    If strRSID Is Nothing Then
                        arrValue.Add(1)
                    Else
                        arrValue.Add(2)
                    End If

                    arrParam.Add("SERIESID")
                    If strRSID Is Nothing Then
                        arrValue.Add(DBNull.Value)
                    Else
                        arrValue.Add(strRSID)
                    End If

                    ' The parent ID is sent only when blnChild is True; otherwise SERIESPARENTID
                    ' is DBNull.
                    arrParam.Add("SERIESPARENTID")
                    If blnChild = False Then
                        arrValue.Add(DBNull.Value)
                    Else
                        arrValue.Add(strRSParentID)
                    End If

                    arrParam.Add("SERIESTITLE")
                    arrValue.Add(txtTitle.Text.Trim)
                    arrParam.Add("SERIESDESC")
                    arrValue.Add(txtDesc.Text.Trim)
                    arrParam.Add("DURATIONTYPE")
                    arrValue.Add(Me.LkpDurationType.EditValue)
                    arrParam.Add("DURATION")
                    ' Duration is sent as the spin editor's trimmed text. The two check boxes send
                    ' their CheckState values.
                    arrValue.Add(spnDuration.Text.Trim)
                    arrParam.Add("BASEDATEREQUIRED")
                    arrValue.Add(Me.chkRequired.CheckState)
                    arrParam.Add("BASEDATELABEL")
                    arrValue.Add(txtBasedate.Text.Trim)
                    arrParam.Add("ALLOWBASEDATECHANGE")
                    arrValue.Add(ChkAllowDateEdit.CheckState)
                    arrParam.Add("SERIESDEPENDSON")
                    ' The radio index is sent as-is: 0 for manual, 1 for automatic. This matches
                    ' the "0"-or-other mapping that loadRecordSeries uses when reading it back.
                    arrValue.Add(rdgRetDepOn.SelectedIndex)

                    ' Manual mode sends type 0 and DBNull for both ID lists, so no
                    ' profile/property pairs are stored.
                    If rdgRetDepOn.SelectedIndex = 0 Then
                        arrParam.Add("SERIESDEPENDSONTYPE")
                        arrValue.Add(0)
                        arrParam.Add("PROFILEID")
                        arrValue.Add(DBNull.Value)
                        arrParam.Add("PROPERTYID")
                        arrValue.Add(DBNull.Value)
                    ElseIf rdgRetDepOn.SelectedIndex = 1 Then
                        arrParam.Add("SERIESDEPENDSONTYPE")
                        arrValue.Add(cmbAutoRetentType.SelectedIndex)

                        ' Turns the token EditValue back into the two ♠-terminated lists that
                        ' loadRecordSeries reads. For example, "P1♠A,P2♠B" yields PROFILEID
                        ' "P1♠P2♠" and PROPERTYID "A♠B♠". The First part of each pair is the
                        ' profile and the Last part is the property.
                        arrProfileID = Me.tknProfPropList.EditValue.ToString.Split(",")
                        For i As Integer = 0 To arrProfileID.Length - 1
                            If i = 0 Then
                                strProfString = arrProfileID(i).ToString.Split("♠").First.ToString & "♠"
                                strPropString = arrProfileID(i).ToString.Split("♠").Last.ToString & "♠"
                            Else
                                strProfString = strProfString & arrProfileID(i).ToString.Split("♠").First.ToString & "♠"
                                strPropString = strPropString & arrProfileID(i).ToString.Split("♠").Last.ToString & "♠"
                            End If
                        Next
                        arrParam.Add("PROFILEID")
                        arrValue.Add(strProfString)
                        arrParam.Add("PROPERTYID")
                        arrValue.Add(strPropString)

                    End If
                    Try
                        ' blnBegin records whether this call opened the transaction. Commit and
                        ' rollback below run only for a transaction started here, so a transaction
                        ' already open on objDB is left for its owner to finish.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnBegin = True
                        Else
                            blnBegin = False
                        End If

                        objDB.storeProcedureNonQuery("RTNSETRECORDSERIES", arrParam, arrValue)

                        If blnBegin = True AndAlso objDB.blnTran = True Then
                            objDB.CommitTran()
                        End If

                    Catch ex As Exception
                        ' Rollback happens only when this call began the transaction.
                        If blnBegin = True AndAlso objDB.blnTran = True Then
                            objDB.RollbackTran()
                        End If
                        WriteLog(ex.ToString)
                        If show_error = True Then
                            XtraMessageBox.Show(ex.ToString)
                        End If
                        ' After a failed save the form keeps its values and stays open.
                        Exit Sub
                    End Try

                    ' A Tag of 2 makes the button close the form after saving. Otherwise the
                    ' fields are cleared so another series can be entered.
                    If cmdSave.Tag = 2 Then
                        Me.Close()
                    End If
                    ClearFiledsValues()
                End If

            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every check passes. Each failed check shows its message, focuses the
    ''' control concerned and returns False. If an exception occurs, it is logged and the function
    ''' reaches its end, returning the default False.
    ''' </summary>
    Private Function ValidateRecord() As Boolean
        Try
            If txtTitle.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("RT50"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtTitle.Focus()
                Return False
            End If

            ' A base date label is required only in manual mode.
            If rdgRetDepOn.SelectedIndex = 0 And txtBasedate.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("RT52"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtBasedate.Focus()
                Return False
            End If

            ' This catches a lookup with no selection. fillDurationtype normally preselects the
            ' first row.
            If LkpDurationType.EditValue Is Nothing Then
                XtraMessageBox.Show(Me, Message("RT51"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                LkpDurationType.Focus()
                Return False
            End If

            ' Automatic mode needs at least one profile/property pair in the token list.
            If rdgRetDepOn.SelectedIndex = 1 And tknProfPropList.EditValue.ToString = "" Then
                XtraMessageBox.Show(Me, Message("RT70"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                tknProfPropList.Focus()
                Return False
            End If


            ' Create mode checks for a duplicate title among siblings. Titles are compared
            ' upper-cased on both sides, scoped to top-level rows when strRSParentID is empty or
            ' Nothing, otherwise to that parent's children. A scalar result of "-1" counts as no
            ' match; any other result counts as a duplicate.
            If strRSID Is Nothing Then
                If strRSParentID = "" Then
                    If objDB.cmdExecuteScalar(String.Format("SELECT SERIESTITLE FROM RTNRECORDSERIES WHERE UPPER(SERIESTITLE) = N'{0}' AND SERIESPARENTID IS NULL", Replace(Trim(txtTitle.Text.ToString.ToUpper), "'", "''")), False) <> "-1" Then
                        XtraMessageBox.Show(Me, Message("RT04"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtTitle.Focus()
                        Return False
                    End If
                Else
                    If objDB.cmdExecuteScalar(String.Format("SELECT SERIESTITLE FROM RTNRECORDSERIES WHERE UPPER(SERIESTITLE) = N'{0}' AND SERIESPARENTID= '{1}'", Replace(Trim(txtTitle.Text.ToString.ToUpper), "'", "''"), Replace(strRSParentID, "'", "''")), False) <> "-1" Then
                        XtraMessageBox.Show(Me, Message("RT04"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtTitle.Focus()
                        Return False
                    End If
                End If
            End If

            ' Edit mode runs the same checks but excludes the row's own SERIESID, so saving with
            ' an unchanged title passes.
            If Not strRSID Is Nothing Then
                If strRSParentID = "" OrElse strRSParentID Is Nothing Then
                    If objDB.cmdExecuteScalar(String.Format("SELECT SERIESTITLE FROM RTNRECORDSERIES WHERE UPPER(SERIESTITLE) = N'{0}' AND SERIESPARENTID IS NULL AND SERIESID<> '{1}'", Replace(Trim(txtTitle.Text.ToString.ToUpper), "'", "''"), Replace(strRSID, "'", "''")), False) <> "-1" Then
                        XtraMessageBox.Show(Me, Message("RT04"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtTitle.Focus()
                        Return False
                    End If
                Else
                    If objDB.cmdExecuteScalar(String.Format("SELECT SERIESTITLE FROM RTNRECORDSERIES WHERE UPPER(SERIESTITLE) = N'{0}' AND SERIESPARENTID= '{1}' AND SERIESID<> '{2}'", Replace(Trim(txtTitle.Text.ToString.ToUpper), "'", "''"), Replace(strRSParentID, "'", "''"), Replace(strRSID, "'", "''")), False) <> "-1" Then
                        XtraMessageBox.Show(Me, Message("RT04"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtTitle.Focus()
                        Return False
                    End If
                End If
            End If


            Return True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Resets the form after a save. The two selectors are set last; when their index changes,
    ''' their handlers clear the tokens again and restore manual-mode panel enablement.
    ''' </summary>
    Private Sub ClearFiledsValues()
        Try
            txtTitle.Text = ""
            txtDesc.Text = ""
            ' The base date label resets to the resource default text, not to empty, so
            ' manual-mode validation passes unless the user clears it.
            txtBasedate.Text = My.Resources.BaseDateLabel
            ' Duration resets to 1, and the lookup resets to its first row.
            spnDuration.Value = 1L

            ChkAllowDateEdit.CheckState = CheckState.Unchecked
            chkRequired.CheckState = CheckState.Unchecked
            LkpDurationType.ItemIndex = 0
            Me.tknProfPropList.Properties.Tokens.Clear()
            Me.tknProfPropList.EditValue = ""

            Me.cmbAutoRetentType.SelectedIndex = 0
            Me.rdgRetDepOn.SelectedIndex = 0

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Binds RTNYEARTYPE to the lookup. Column 0 is the value, column 1 is the only visible display
    ''' column, and columns 2 and 3 are added but hidden. A table with fewer than four columns
    ''' throws, and the exception is logged.
    ''' </summary>
    Private Sub fillDurationtype()
        Try
            objDB.cmdDataset("SELECT * FROM  RTNYEARTYPE", dsDuration, "DURATION")
            LkpDurationType.Properties.DataSource = dsDuration.Tables("DURATION")
            LkpDurationType.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsDuration.Tables("DURATION").Columns(0).ToString()))
            LkpDurationType.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsDuration.Tables("DURATION").Columns(1).ToString()))
            LkpDurationType.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsDuration.Tables("DURATION").Columns(2).ToString()))
            LkpDurationType.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsDuration.Tables("DURATION").Columns(3).ToString()))
            LkpDurationType.Properties.DisplayMember = dsDuration.Tables("DURATION").Columns(1).ToString
            LkpDurationType.Properties.ValueMember = dsDuration.Tables("DURATION").Columns(0).ToString
            LkpDurationType.Properties.ShowHeader = False
            LkpDurationType.Properties.Columns(0).Visible = False
            LkpDurationType.Properties.Columns(2).Visible = False
            LkpDurationType.Properties.Columns(3).Visible = False
            ' ItemIndex 0 preselects the first duration type, so a new series starts with a type
            ' chosen.
            LkpDurationType.ItemIndex = 0
            dsDuration.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub LkpDurationType_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LkpDurationType.EditValueChanged

    End Sub
    ''' <summary>
    ''' Enables the panel for the chosen mode; the base date label is editable only in manual mode.
    ''' Any other index, such as the -1 set during Load, leaves enablement unchanged.
    ''' </summary>
    Private Sub rdgRetDepOn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdgRetDepOn.SelectedIndexChanged
        Try
            If rdgRetDepOn.SelectedIndex = 0 Then
                Me.pnlManual.Enabled = True
                Me.pnlAuto.Enabled = False
                Me.txtBasedate.Enabled = True
            ElseIf rdgRetDepOn.SelectedIndex = 1 Then
                Me.pnlManual.Enabled = False
                Me.pnlAuto.Enabled = True
                Me.txtBasedate.Enabled = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the picker with the current pair list, the automatic type index and the series ID (""
    ''' in create mode). On OK it adds a token captioned with the chosen profile name and appends
    ''' its ID pair to EditValue.
    ''' </summary>
    Private Sub hlAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hlAdd.Click
        Try
            Dim frmProfProp As New frmRTNProfileIndexes(Me.tknProfPropList.EditValue.ToString, cmbAutoRetentType.SelectedIndex)

            frmProfProp.SeriesID = IIf(String.IsNullOrEmpty(strRSID) = True, "", strRSID)
            If frmProfProp.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The token value uses the same "profileID♠propertyID" form that cmdSave_Click
                ' splits and loadRecordSeries rebuilds.
                Dim T As New DevExpress.XtraEditors.TokenEditToken(frmProfProp.ProfileName, frmProfProp.ProfileID & "♠" & frmProfProp.PropertyID)
                If Not Me.tknProfPropList.Properties.Tokens.Contains(T) Then
                    Try
                        Me.tknProfPropList.Properties.Tokens.Add(T)
                    Catch

                    End Try
                End If

                ' Uses the same first-or-append rule as loadRecordSeries, keeping EditValue a
                ' comma-separated list of pairs.
                If tknProfPropList.HasTokens = False Then
                    tknProfPropList.EditValue = frmProfProp.ProfileID & "♠" & frmProfProp.PropertyID
                Else
                    tknProfPropList.EditValue = tknProfPropList.EditValue & "," & frmProfProp.ProfileID & "♠" & frmProfProp.PropertyID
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
    ''' Pairs are picked for a specific automatic type (hlAdd_Click passes the index), so changing
    ''' the type discards every chosen pair. This also runs during loadRecordSeries, before the
    ''' stored pairs are re-added.
    ''' </summary>
    Private Sub cmbAutoRetentType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAutoRetentType.SelectedIndexChanged
        Try
            Me.tknProfPropList.Properties.Tokens.Clear()
            Me.tknProfPropList.EditValue = ""

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Enter or Space closes the token text editor, validates the control, then reactivates the
    ''' editor so the user can keep typing further entries.
    ''' </summary>
    Private Sub tknProfPropList_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tknProfPropList.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Space Then
            tknProfPropList.CloseTextEditor(True)
            tknProfPropList.DoValidate()
            tknProfPropList.ActivateTextEditor()
        End If
    End Sub


    Private Sub tknTo_Properties_ValidateToken(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs)

    End Sub
End Class
