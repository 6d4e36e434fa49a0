' Edits the definition of one retention custom field and its list of allowed values, in create
' mode or edit mode as chosen by the constructor's first argument. In edit mode, loading reads the
' field row from RTNCUSTOMFIELDS and its values from RTNCUSTFIELDVALUES into the controls and into
' dsCF. The single table in dsCF is bound to either the user-defined list or the static list,
' depending on rdgCF. The add, edit, delete and key handlers change only that in-memory table.
' Saving calls a stored procedure inside a transaction. In edit mode it first compares the loaded
' values (arrold) with the table's current values so it sends only additions and removals, then
' closes with OK and exposes the name through strPropFinal.
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports DVCommon
Public Class FrmRTNCustomFieldsValue
    ''' <summary>
    ''' Only 0 takes the create branches; any other value is treated as edit, though the handlers
    ''' that test for 1 specifically skip their edit-only logic for other values.
    ''' </summary>
    Dim intSaveMode As Int16 ' 0 : save mode 1: 'update
    ''' <summary>
    ''' Trimmed values as read from the database at load time. The save step compares these with
    ''' arrnew to find what was added or removed. Like the three lists below, it is constructed only
    ''' in edit mode.
    ''' </summary>
    Dim arrold As ArrayList
    ''' <summary>
    ''' Values present in dsCF when Save is pressed in edit mode, trimmed, rebuilt on each save
    ''' attempt.
    ''' </summary>
    Dim arrnew As ArrayList
    ''' <summary>
    ''' Values in arrnew but not in arrold; they are sent to the update procedure joined by "♠".
    ''' </summary>
    Dim arradd As ArrayList
    ''' <summary>
    ''' Values in arrold but not in arrnew; they are sent to the update procedure joined by "♠".
    ''' </summary>
    Dim arrrmv As ArrayList
    ''' <summary>
    ''' Key of the field being edited. In create mode Save replaces it with "-1" before calling the
    ''' procedure, and Add writes it into each new value row.
    ''' </summary>
    Dim strCFID As String
    ''' <summary>
    ''' Loop counter shared by several handlers at form level; each loop resets it, so no value
    ''' carries between handlers.
    ''' </summary>
    Dim intLoop As Integer
    ''' <summary>
    ''' Trimmed field name handed back to the caller; it is set only on a successful save just
    ''' before the dialog closes with OK.
    ''' </summary>
    Public strPropFinal As String = ""
    ''' <summary>
    ''' Holds the working set of values. Its first table backs whichever list box is active, and
    ''' column index 2 of that table is read as the value throughout the form.
    ''' </summary>
    Dim dsCF As New DataSet
    ''' <summary>
    ''' strcmbdatatxt records the data type shown when the field was loaded. It stays empty in
    ''' create mode, which turns off the type-change checks in rdgCF_SelectedIndexChanged and
    ''' cmbData_SelectedIndexChanged.
    ''' </summary>
    Dim strcmbdatatxt, strDataType, strCFtxt As String

    Public Sub New(ByVal intSaveModeValue As Int16, Optional ByVal strCUSTFIELDID As String = "CF0000")
        ' This call is required by the Windows Form Designer.
        intSaveMode = intSaveModeValue
        ' Both fields are stored before InitializeComponent, so they are already set when the Load
        ' handler reads them.
        strCFID = strCUSTFIELDID
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Sub FrmRTNCustomFieldsValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            txtcustomfield.Properties.MaxLength = 100
            ' Create mode starts as user-defined with the static panel and all delete and edit
            ' buttons disabled, because nothing has been entered yet.
            If intSaveMode = 0 Then
                Me.Text = String.Format("{0} - {1}", strDVTitleRetnetion, My.Resources.Title_CreateCustomField)
                rdgCF.SelectedIndex = 0
                pnlStatic.Enabled = False
                cmdEdit.Enabled = False
                cmdDelete.Enabled = False
                lbldynFileds.Enabled = False
                lbxDynFileds.Enabled = False
                cmdDynDel.Enabled = False
                cmdDynDelAll.Enabled = False
            Else
                Me.Text = strDVTitleRetnetion & " - " & My.Resources.Title_EditCustomField
                ' The four lists are created before the loaders run because the loaders append to
                ' arrold.
                arrold = New ArrayList
                arrnew = New ArrayList
                arradd = New ArrayList
                arrrmv = New ArrayList
                Loadcustomfield_Data()
                ' The second loader rebinds the same list with CUSTFIELDVALUE as its display
                ' member and reloads dsCF, so its binding is the one in effect after Load.
                LoadcustomfieldValues_Data()
                strCFtxt = Trim(txtcustomfield.Text)
                If strDataType = "Static" Then
                    ' No static item starts selected, so Edit and Delete stay disabled until the
                    ' user clicks the list.
                    lbxValue.SelectedIndex = -1
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#Region "Fill Data"
    ''' <summary>
    ''' Retention:Load Custom Field For RTN Modifcation
    ''' </summary>
    Private Sub Loadcustomfield_Data()
        Dim dsmain As New DataSet
        Try
            ' Single quotes in the key are doubled so that the key stays inside the SQL string
            ' literal. If no row matches, the controls keep their designer defaults and
            ' strDataType stays unset.
            dsmain = objDB.cmdDataset(String.Format("SELECT * FROM RTNCUSTOMFIELDS WHERE CUSTFIELDID='{0}'", Replace(strCFID, "'", "''")))
            If dsmain.Tables(0).Rows.Count > 0 Then
                txtcustomfield.Text = dsmain.Tables(0).Rows(0)("CFNAME")
                ' The CFREQUIRED value is converted to Boolean to pick the check state, so a
                ' nonzero value means checked.
                chkrequired.CheckState = IIf(dsmain.Tables(0).Rows(0)("CFREQUIRED"), CheckState.Checked, CheckState.Unchecked)
                ' A CFFLAG of "1" marks a user-defined field; any other value is treated as a
                ' static list.
                If dsmain.Tables(0).Rows(0)("CFFLAG") = "1" Then
                    rdgCF.SelectedIndex = 0
                    strDataType = "UserDefined"
                    pnlData.Enabled = True : pnlStatic.Enabled = False
                    Select Case dsmain.Tables(0).Rows(0)("CFDATATYPE").ToString.ToUpper(Cl_En)
                        Case "TEXT"
                            cmbData.Text = "Text"
                            lbxDynFileds.Enabled = True
                            cmdDynDelAll.Enabled = True
                            cmdDynDel.Enabled = True
                            ' A Text field cannot change its type here, so the combo is locked.
                            ' The values list and its delete buttons are enabled because only Text
                            ' fields carry user-defined values.
                            cmbData.Enabled = False
                            lbxValue.BackColor = txtValue.BackColor
                        Case "DATE"
                            lbxDynFileds.Enabled = False
                            cmdDynDelAll.Enabled = False
                            cmdDynDel.Enabled = False
                            cmbData.Enabled = True
                            cmbData.Properties.Items.Clear()
                            ' For Date (and Numeric below) the combo offers only Text or the
                            ' loaded type, so the only type change available is to Text, which
                            ' cmbData_SelectedIndexChanged then guards with a prompt.
                            cmbData.Properties.Items.AddRange(New String() {"Text", "Date"})
                            cmbData.Text = "Date"
                        Case Else
                            lbxDynFileds.Enabled = False
                            cmdDynDelAll.Enabled = False
                            cmdDynDel.Enabled = False
                            cmbData.Enabled = True
                            cmbData.Properties.Items.Clear()
                            cmbData.Properties.Items.AddRange(New String() {"Text", "Numeric"})
                            cmbData.Text = "Numeric"
                    End Select
                    ' This remembers the loaded type so later handlers can detect and question a
                    ' change, for example Date to Text.
                    strcmbdatatxt = cmbData.Text
                Else
                    strDataType = "Static"
                    ' A static field always reports Text as its type, so later checks in
                    ' rdgCF_SelectedIndexChanged allow staying static.
                    cmbData.Properties.Items.Clear()
                    cmbData.Properties.Items.Add("Text")
                    cmbData.SelectedIndex = 0
                    strcmbdatatxt = cmbData.Text
                    rdgCF.SelectedIndex = 1
                End If
            End If
            dsmain.Dispose()
            Dim i As Integer = 0
            If rdgCF.SelectedIndex = 0 Then
                ' Values are loaded only when the combo's first item is selected. For Date and
                ' Numeric the loaded type is the second item, so those fields load no values here.
                If cmbData.SelectedIndex = 0 Then
                    dsCF = objDB.cmdDataset(String.Format("SELECT * FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID='{0}'", Replace(strCFID, "'", "''")))
                    lbxDynFileds.DataSource = dsCF.Tables(0)
                    lbxDynFileds.DisplayMember = "CUSTFIELDVALUE"
                    lbxDynFileds.ValueMember = "CFID"
                    lbxDynFileds.SortOrder = SortOrder.Ascending
                    If lbxDynFileds.ItemCount = 0 Then
                        cmdDynDel.Enabled = False
                        cmdDynDelAll.Enabled = False
                    Else
                        ' The loop runs by index over the table rows up to the list's item count.
                        ' The list's ascending sort does not matter, because arrold is sorted
                        ' again before comparing on save.
                        Do While i < lbxDynFileds.ItemCount
                            arrold.Add(Trim(dsCF.Tables(0).Rows(i).Item("CUSTFIELDVALUE").ToString))
                            i = i + 1
                        Loop
                        ' Delete buttons are enabled only when at least one value exists.
                        cmdDynDel.Enabled = True
                        cmdDynDelAll.Enabled = True
                    End If
                End If
            Else
                dsCF = objDB.cmdDataset("SELECT * FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID='" & Replace(strCFID, "'", "''") & "'")
                lbxValue.DataSource = dsCF.Tables(0)
                lbxValue.DisplayMember = "CUSTFIELDID"
                lbxValue.ValueMember = "CFID"
                lbxValue.SortOrder = SortOrder.Ascending
                ' Static values are copied untrimmed here, unlike the user-defined branch above.
                Do While i < lbxValue.ItemCount
                    arrold.Add(dsCF.Tables(0).Rows(i).Item("CUSTFIELDVALUE").ToString)
                    i = i + 1
                Loop
                ' Edit and Delete wait for a click on the list, because no item is selected yet.
                cmdEdit.Enabled = False
                cmdDelete.Enabled = False
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Retention:Load Custom Field value in listbox  For RTN Modiifcation
    ''' </summary>
    Private Sub LoadcustomfieldValues_Data()
        ' Shares the counter style of Loadcustomfield_Data. Because this runs after it in Load,
        ' the lists and dsCF end up bound to the table loaded here.
        Dim i As Integer = 0
        Try
            If rdgCF.SelectedIndex = 0 Then
                If cmbData.SelectedIndex = 0 Then
                    dsCF = objDB.cmdDataset(String.Format("SELECT * FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID='{0}'", Replace(strCFID, "'", "''")))
                    lbxDynFileds.DataSource = dsCF.Tables(0)
                    lbxDynFileds.DisplayMember = "CUSTFIELDVALUE"
                    lbxDynFileds.ValueMember = "CFID"
                    lbxDynFileds.SortOrder = SortOrder.Ascending
                    If lbxDynFileds.ItemCount = 0 Then
                        cmdDynDel.Enabled = False
                        cmdDynDelAll.Enabled = False
                    Else
                        Do While i < lbxDynFileds.ItemCount
                            arrold.Add(Trim(dsCF.Tables(0).Rows(i).Item("CUSTFIELDVALUE").ToString))
                            i = i + 1
                        Loop
                        cmdDynDel.Enabled = True
                        cmdDynDelAll.Enabled = True
                    End If
                End If
            Else
                dsCF = objDB.cmdDataset(String.Format("SELECT * FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID='{0}'", Replace(strCFID, "'", "''")))
                lbxValue.DataSource = dsCF.Tables(0)
                lbxValue.DisplayMember = "CUSTFIELDVALUE"
                lbxValue.ValueMember = "CFID"
                lbxValue.SortOrder = SortOrder.Ascending
                ' Each row's value is appended to arrold, which becomes the baseline for the
                ' add/remove comparison in cmdSave_Click.
                Do While i < lbxValue.ItemCount
                    arrold.Add(dsCF.Tables(0).Rows(i).Item("CUSTFIELDVALUE").ToString)
                    i = i + 1
                Loop
                cmdEdit.Enabled = False
                cmdDelete.Enabled = False
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
#Region "Save Custom Field"
    ''' <summary>
    ''' Retention:Save Custom Fields update Custom Fields For RTN Modification
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Try
            ' A name of spaces only counts as empty because the text is trimmed first.
            If txtcustomfield.Text.Trim = "" Then
                XtraMessageBox.Show(Message("RT35"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtcustomfield.Focus()
                Exit Sub
            End If
            ' A static field needs at least one value; user-defined fields may be saved with none.
            If (rdgCF.SelectedIndex = 1) And (lbxValue.ItemCount = 0) Then
                XtraMessageBox.Show(Message("RT36"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtValue.Focus()
                Exit Sub
            End If

            If intSaveMode = 0 Then
                If ValidateName() = True Then
                    ' New fields are sent with a key of "-1"; the procedure receives it as
                    ' CUSTFIELDID.
                    strCFID = "-1"
                    Dim slQuery As New ArrayList
                    ' slQuery holds the procedure's parameter names and slValues holds their
                    ' values in the same order, so the two lists must be kept parallel.
                    slQuery.Add("CUSTFIELDID") : slQuery.Add("CFNAME")
                    slQuery.Add("CFREQUIRED") : slQuery.Add("CFTYPE")
                    slQuery.Add("CFFLAG") : slQuery.Add("CFVAL")
                    Dim slValues As New ArrayList
                    slValues.Add(strCFID)
                    slValues.Add(Trim(txtcustomfield.Text))
                    ' Required is passed as 1 or 0 rather than as a Boolean.
                    slValues.Add(IIf(chkrequired.CheckState = CheckState.Checked, 1, 0))
                    If rdgCF.SelectedIndex = 1 Then
                        slValues.Add("static")
                        slValues.Add("0")
                        Dim strData As String
                        ' Joins every value in column 2 with "♠"; for example, rows "Red" and
                        ' "Blue" give "Red♠Blue". The item-count check above guarantees at least
                        ' one row, so strData is always assigned.
                        For intLoop = 0 To dsCF.Tables(0).Rows.Count - 1
                            If intLoop = 0 Then
                                strData = dsCF.Tables(0).Rows(intLoop).Item(2)
                            Else
                                strData = strData & "♠" & dsCF.Tables(0).Rows(intLoop).Item(2)
                            End If
                        Next
                        slValues.Add(strData)
                    Else
                        slValues.Add(cmbData.EditValue.ToString)
                        slValues.Add("1")
                        ' User-defined fields send an empty value list on create, even if values
                        ' were typed into the user-defined list.
                        slValues.Add("") ' "" If "Text" Selected
                    End If
                    Dim blnTran As Boolean
                    Try
                        ' A transaction is started only if none is already open. blnTran records
                        ' ownership, so this method commits or rolls back only a transaction it
                        ' started itself.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnTran = True
                        Else
                            blnTran = False
                        End If
                        objDB.storeProcedureNonQuery("RTNSETCUSTOMFIELDS", slQuery, slValues)
                        ' In create mode the dialog closes with OK only after this method commits
                        ' its own transaction. On an exception the error is logged and the
                        ' dialog stays open.
                        If blnTran = True Then
                            ' When an outer transaction already existed, nothing here commits or
                            ' closes, so the dialog stays open after a successful call.
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                                strPropFinal = Trim(txtcustomfield.Text)
                                DialogResult = Windows.Forms.DialogResult.OK
                                Close()
                            End If
                        End If
                    Catch Ex As Exception
                        If objDB.blnTran = True Then
                            ' Rollback happens only when a transaction is open and this method
                            ' started it.
                            If blnTran Then objDB.RollbackTran()
                        End If
                        WriteLog(Ex.ToString)
                        If show_error Then XtraMessageBox.Show(Ex.ToString)
                    End Try
                End If
            Else
                'Update
                If ValidateName(strCFID) = True Then
                    Dim slQuery As New ArrayList
                    Dim slValues As New ArrayList
                    slQuery.Add("CUSTFIELDID") : slQuery.Add("CFNAME")
                    slQuery.Add("CFREQUIRED") : slQuery.Add("CFTYPE")
                    ' The update procedure takes two extra parameters: the values to add and the
                    ' values to remove.
                    slQuery.Add("CFFLAG") : slQuery.Add("CFVALNEW") : slQuery.Add("CFVALREMOVE")

                    slValues.Add(strCFID)
                    slValues.Add(Trim(txtcustomfield.Text))
                    slValues.Add(IIf(chkrequired.CheckState = CheckState.Checked, 1, 0))

                    If rdgCF.SelectedIndex = 1 Then
                        slValues.Add("Static")
                        slValues.Add("0")
                    Else
                        ' Unlike the create branch, the edit value is passed without ToString.
                        slValues.Add(cmbData.EditValue)
                        slValues.Add("1")
                    End If
                    ' new or old value collection
                    If Not (dsCF.Tables.Count = 0) Then
                        If dsCF.Tables(0).Rows.Count > 0 Then
                            ' Trimmed values from column 2 become arrnew, the list state at the
                            ' moment of saving.
                            For intLoop = 0 To dsCF.Tables(0).Rows.Count - 1
                                arrnew.Add(Trim(dsCF.Tables(0).Rows(intLoop).Item(2).ToString)) 'values
                            Next
                        End If
                    End If
                    ' separate old new and remove elemnets
                    arrold.Sort()
                    arrnew.Sort()
                    For intLoop = 0 To arrnew.Count - 1
                        If arrold.BinarySearch(arrnew(intLoop)) < 0 Then
                            arradd.Add(arrnew(intLoop))
                        End If
                    Next
                    For intLoop = 0 To arrold.Count - 1
                        If arrnew.BinarySearch(arrold(intLoop)) < 0 Then
                            arrrmv.Add(arrold(intLoop))
                        End If
                    Next
                    Dim strAdd As String
                    For Each str As String In arradd
                        ' strAdd starts as Nothing, and in VB Nothing = "" is True, so the first
                        ' value is assigned directly and later values are prefixed with "♠".
                        ' Example: {X,Y} gives "X♠Y".
                        If strAdd = "" Then
                            strAdd = str
                        Else
                            strAdd = strAdd & "♠" & str ' contains new value
                        End If
                    Next
                    Dim strRm As String
                    For Each str As String In arrrmv
                        If strRm = "" Then
                            strRm = str
                        Else
                            strRm = strRm & "♠" & str
                        End If
                    Next
                    ' With no additions or removals the strings stay Nothing, so they are
                    ' normalised to "" before being passed to the procedure.
                    If strAdd Is Nothing Then strAdd = ""
                    If strRm Is Nothing Then strRm = ""
                    slValues.Add(strAdd)
                    slValues.Add(strRm)
                    Dim blnTran As Boolean
                    Try
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnTran = True
                        Else
                            blnTran = False
                        End If
                        ' Transaction ownership follows the same rule as the create branch: this
                        ' method commits only if it began the transaction.
                        objDB.storeProcedureNonQuery("RTNUPDATECFVALUES", slQuery, slValues)
                        If blnTran = True Then
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                            End If
                        End If
                    Catch Ex As Exception
                        If objDB.blnTran = True Then
                            If blnTran Then objDB.RollbackTran()
                        End If
                        WriteLog(Ex.ToString)
                        If show_error Then XtraMessageBox.Show(Ex.ToString)
                        ' The work lists are cleared so a retry rebuilds them from dsCF instead of
                        ' appending duplicates. arrold is kept as the load-time baseline.
                        arrnew.Clear() : arradd.Clear() : arrrmv.Clear()
                        Exit Sub
                    End Try
                    ' These lines follow the inner Try block, so the dialog closes with OK only
                    ' after the procedure call completes without an exception.
                    strPropFinal = Trim(txtcustomfield.Text)
                    ' Unlike create mode, this closes even when an outer transaction was already
                    ' open and was left uncommitted.
                    DialogResult = Windows.Forms.DialogResult.OK
                    Close()
                End If
            End If
        Catch Ex As System.Exception
            WriteLog(Ex.ToString)
            If show_error Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Retention:Validate CustomField For RTN Modification
    ''' </summary>
    Private Function ValidateName(Optional ByVal strID As String = "") As Boolean
        Try
            Dim strcfv As String
            ' Names are compared in upper case against UPPER(CFNAME), so "Status" and "STATUS"
            ' clash. The N prefix sends the literal as a Unicode string.
            If intSaveMode = 0 Then ' save mode
                strcfv = objDB.cmdExecuteScalar("SELECT CFNAME FROM RTNCUSTOMFIELDS WHERE UPPER(CFNAME)=N'" & Replace(UCase(Trim(txtcustomfield.Text)), "'", "''") & "'", False)
            Else
                ' In edit mode the field's own row is excluded by key, so saving under its current
                ' name does not count as a duplicate.
                strcfv = objDB.cmdExecuteScalar("SELECT CFNAME FROM RTNCUSTOMFIELDS WHERE UPPER(CFNAME) =N'" & Replace(UCase(Trim(txtcustomfield.Text)), "'", "''") & "' AND CUSTFIELDID <> '" & Replace(strID, "'", "''") & "'", False)
            End If
            ' The code treats the string "-1" returned from the scalar call as meaning no other
            ' field has this name; any other result blocks the save.
            If strcfv <> CStr(-1) Then
                XtraMessageBox.Show(Me, Message("RT12"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtcustomfield.Focus()
                Return False
            End If
            ' If an exception is caught, the function falls through and returns the default False,
            ' which also stops the save.
            Return True
        Catch Ex As System.Exception
            WriteLog(Ex.ToString)
            If show_error Then XtraMessageBox.Show(Ex.ToString)
        End Try
    End Function
#End Region
#Region "Add Values"
    ''' <summary>
    ''' Retention:Add Items in lisatbox when static is selected
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Try
            ' The button caption acts as the mode flag. cmdEdit switches it to the Update caption,
            ' and the update branch below switches it back.
            If cmdAdd.Text = My.Resources.ButtonCaptionAdd Then
                If Trim(txtValue.Text) = "" Then
                    XtraMessageBox.Show(Message("RT37"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtValue.Focus()
                    Exit Sub
                End If
                'check for Duplicate----------- 
                For intLoop = 0 To lbxValue.ItemCount - 1
                    ' The check compares the trimmed, upper-cased input with each item's
                    ' upper-cased text, so "abc " matches an existing "ABC".
                    If Trim(txtValue.Text.ToUpper(Cl_En)) = lbxValue.GetItemText(intLoop).ToUpper(Cl_En) Then
                        XtraMessageBox.Show(String.Format("{0} {1}", My.Resources.Header_Cap_Rejected_Batches, Message("RT38")), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtValue.Text = ""
                        txtValue.Focus()
                        Exit Sub
                    End If
                Next
                ' The new row is written by column position: 0 gets the CFID marker, 1 the field
                ' key and 2 the value. Save reads only column 2, so the marker in column 0 is
                ' never sent.
                Dim dr As DataRow = dsCF.Tables(0).NewRow
                dr(0) = -99999 ' CFID
                dr(1) = strCFID ' custfieldid
                dr(2) = Trim(txtValue.Text) ' custfildvalue
                dsCF.Tables(0).Rows.Add(dr)
                ' AcceptChanges marks the row unchanged; saving reads values from the table rather
                ' than row states, so nothing is lost.
                dsCF.Tables(0).AcceptChanges()
                If dsCF.Tables(0).Rows.Count > 0 Then
                    ' This tries to highlight the new value so Edit and Delete apply to it
                    ' straight away.
                    lbxValue.SelectedItem = txtValue.Text
                    cmdEdit.Enabled = True : cmdDelete.Enabled = True
                Else
                    cmdEdit.Enabled = False
                    cmdDelete.Enabled = False
                End If
                txtValue.Text = ""
                lbxValue.Refresh()
            Else        '  updation
                If txtValue.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("RT37"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtValue.Focus()
                    Exit Sub
                End If
                lbxValue.Enabled = True
                ' The edited text is written back into the row of the list's selected item.
                CType(lbxValue.SelectedItem, DataRowView).Row.Item(2) = Trim(txtValue.Text)
                txtValue.Text = ""
                cmdAdd.Text = My.Resources.ButtonCaptionAdd
                cmdEdit.Text = My.Resources.ButtonCaptionEdit
                cmdSave.Enabled = True
                ' Focus returns whether the list actually received focus, and the Edit and Delete
                ' buttons follow that result.
                If (lbxValue).Focus = False Then
                    cmdEdit.Enabled = False
                    cmdDelete.Enabled = False
                Else
                    cmdEdit.Enabled = True
                    cmdDelete.Enabled = True
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
#Region "Edit/Update Field For Static"
    ''' <summary>
    ''' Retention:edit item in listbox for static
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click
        Try
            ' Nothing happens without a selection. The caption tells the two modes apart: Edit
            ' starts editing, and the Cancel caption ends it.
            If lbxValue.SelectedIndex <> -1 Then
                If cmdEdit.Text = My.Resources.ButtonCaptionEdit Then   'Static
                    ' The selected text is copied into the entry box, and Add becomes Update so
                    ' that cmdAdd_Click overwrites the row instead of adding one.
                    txtValue.Text = lbxValue.Text
                    txtValue.Focus()
                    cmdAdd.Text = My.Resources.ButtonCaptionUpdate
                    cmdEdit.Enabled = False
                    cmdDelete.Enabled = False
                    ' The list is locked so the selection cannot move while editing, because the
                    ' update writes into the selected row.
                    lbxValue.Enabled = False
                    If lbxValue.ItemCount = 0 Then
                        cmdDelete.Enabled = False
                        cmdEdit.Enabled = False
                    Else
                        cmdEdit.Enabled = True
                        cmdDelete.Enabled = False
                        ' Edit stays enabled as the Cancel button, and Save is disabled until
                        ' cmdAdd's update branch turns it back on.
                        cmdEdit.Text = My.Resources.ButtonCaptionCancel
                        cmdSave.Enabled = False
                    End If
                Else
                    ' Cancel restores both captions and the list without changing any row.
                    cmdEdit.Text = My.Resources.ButtonCaptionEdit
                    cmdAdd.Text = My.Resources.ButtonCaptionAdd
                    txtValue.Text = ""
                    cmdDelete.Enabled = True
                    lbxValue.Enabled = True
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
#Region "Delboth Static and left Dynamic"
    ''' <summary>
    ''' Retention:Delete Items from Listbox  when delete is clicked for both static and dynamic
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        Dim lstPropertyItems As New ArrayList
        Try
            If lbxValue.SelectedIndex <> -1 Then
                ' Values are collected first, then removed, because removing rows while
                ' enumerating the bound SelectedItems would change that collection mid-loop.
                For Each dvDv As DataRowView In lbxValue.SelectedItems
                    lstPropertyItems.Add(dvDv(("CUSTFIELDVALUE")))
                Next
                For Each strCurrPropertyValue As String In lstPropertyItems
                    ' Every row whose value equals the selected one is removed, so duplicates of
                    ' the same text all go. Quotes are doubled for the Select filter expression.
                    For Each drProp As DataRow In dsCF.Tables(0).Select("CUSTFIELDVALUE = '" & Replace(strCurrPropertyValue, "'", "''") & "'")
                        dsCF.Tables(0).Rows.Remove(drProp)
                        dsCF.Tables(0).AcceptChanges()
                    Next
                Next
                ' Buttons are re-enabled only while items remain.
                If lbxValue.ItemCount = 0 Then
                    cmdDelete.Enabled = False
                    cmdEdit.Enabled = False
                Else
                    cmdEdit.Enabled = True
                    cmdDelete.Enabled = True
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Retention:Delete Items from Dynamic Listbox  when delete is clicked for both static and dynamic
    ''' </summary>
    Private Sub btnDynDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDynDel.Click
        Dim lstPropertyItems As New ArrayList
        Try
            If lbxDynFileds.SelectedIndex <> -1 Then
                ' This mirrors cmdDelete_Click for the user-defined list, which is bound to the
                ' same dsCF table.
                For Each dvDv As DataRowView In lbxDynFileds.SelectedItems
                    lstPropertyItems.Add(dvDv(("CUSTFIELDVALUE")))
                Next
                For Each strCurrPropertyValue As String In lstPropertyItems
                    For Each drProp As DataRow In dsCF.Tables(0).Select("CUSTFIELDVALUE = '" & Replace(strCurrPropertyValue, "'", "''") & "'")
                        dsCF.Tables(0).Rows.Remove(drProp)
                        dsCF.Tables(0).AcceptChanges()
                    Next
                Next
                ' The buttons are only ever disabled here, once the list is empty; otherwise they
                ' are left as they were.
                If lbxDynFileds.ItemCount = 0 Then
                    cmdDynDel.Enabled = False
                    cmdDynDelAll.Enabled = False
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
#Region "Delall left Dynamic"
    ''' <summary>
    ''' Retention:Delete All Values from Listbox when delete all button is clicked
    ''' </summary>
    Private Sub btnDynDelAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDynDelAll.Click
        Try
            ' Clearing the shared table empties whichever list is bound to it.
            dsCF.Tables(0).Rows.Clear()
            cmdDynDel.Enabled = False
            cmdDynDelAll.Enabled = False
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
#Region "Text Enter"
    ''' <summary>
    ''' Retention:Enter Text in listbox and also update value for static if enter is pressed
    ''' </summary>
    Private Sub txtValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValue.KeyDown
        Try
            ' Enter repeats cmdAdd_Click's two branches, chosen the same way by cmdAdd's caption.
            If e.KeyCode = Keys.Enter Then
                If cmdAdd.Text = My.Resources.ButtonCaptionAdd Then
                    If Trim(txtValue.Text) = "" Then
                        XtraMessageBox.Show(Message("RT37"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtValue.Focus()
                        Exit Sub
                    End If
                    'check for Duplicate-----------
                    For i As Integer = 0 To lbxValue.ItemCount - 1
                        If Trim(txtValue.Text.ToUpper(Cl_En)) = lbxValue.GetItemText(i).ToUpper(Cl_En) Then
                            XtraMessageBox.Show(String.Format("{0} {1}", My.Resources.Header_Cap_Rejected_Batches, Message("RT38")), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtValue.Text = ""
                            txtValue.Focus()
                            Exit Sub
                        End If
                    Next
                    Dim dr As DataRow = dsCF.Tables(0).NewRow
                    ' The row layout matches cmdAdd_Click: marker, field key, trimmed value.
                    dr(0) = -99999 : dr(1) = strCFID : dr(2) = Trim(txtValue.Text)
                    dsCF.Tables(0).Rows.Add(dr)
                    dsCF.Tables(0).AcceptChanges()
                    txtValue.Text = ""
                    lbxValue.Refresh()
                Else
                    lbxValue.Enabled = True
                    If txtValue.Text = "" Then
                        XtraMessageBox.Show(Message("RT37"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtValue.Focus()
                        Exit Sub
                    End If
                    ' This writes into the selected row, the same as the update branch of
                    ' cmdAdd_Click.
                    CType(lbxValue.SelectedItem, DataRowView).Row.Item(2) = Trim(txtValue.Text)
                    txtValue.Text = ""
                    cmdAdd.Text = My.Resources.ButtonCaptionAdd
                    If lbxValue.Focus = False Then
                        cmdEdit.Enabled = False
                    Else
                        cmdEdit.Enabled = True
                    End If
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Retention: Enable/Desable Edit/delete button based on focus/item count
    ''' </summary>
    Private Sub lbxValue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lbxValue.Click
        Try
            ' Clicking enables Edit and Delete whenever the list has items, even if the click
            ' selected nothing; both handlers then check SelectedIndex.
            If lbxValue.ItemCount > 0 Then
                cmdEdit.Enabled = True
                cmdDelete.Enabled = True
            Else
                cmdEdit.Enabled = False
                cmdDelete.Enabled = False
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Retention: Enable/Desable Edit/delete button based on focus/item count
    ''' </summary>
    Private Sub lbxValue_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles lbxValue.GotFocus
        Try
            ' Gaining focus only ever enables the buttons; it never disables them.
            If lbxValue.ItemCount > 0 Then
                cmdEdit.Enabled = True
                cmdDelete.Enabled = True
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub rdgCF_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdgCF.SelectedIndexChanged
        Dim dtcfdata As DataTable
        Dim typecol(3) As DataColumn
        Try
            ' Switching the option moves the same dsCF table between the two lists, so values
            ' entered under one option carry over to the other.
            If rdgCF.SelectedIndex = 0 Then ' dynamic(user define)
                pnlData.Enabled = True
                pnlStatic.Enabled = False
                If intSaveMode = 1 Then 'modify
                    ' In edit mode the table moves to the user-defined list only if the static
                    ' list currently shows items.
                    If lbxValue.ItemCount > 0 Then ' bind dynamic list box with static collection
                        lbxDynFileds.DataSource = dsCF.Tables(0)
                        lbxDynFileds.DisplayMember = "CUSTFIELDVALUE"
                        lbxDynFileds.ValueMember = "CFID"
                        lbxValue.DataSource = Nothing
                    End If
                Else ' save mode
                    ' In create mode only a Text type keeps the values; any other type empties the
                    ' table.
                    If cmbData.Text = "Text" Then
                        lbxDynFileds.DataSource = dsCF.Tables(0)
                        lbxDynFileds.DisplayMember = "CUSTFIELDVALUE"
                        lbxDynFileds.ValueMember = "CFID"
                        lbxValue.DataSource = Nothing
                    Else
                        dsCF.Tables(0).Clear()
                    End If
                End If
            Else   '  Static 
                If intSaveMode = 1 Then 'modify
                    ' In edit mode a field whose loaded type is not Text cannot become static. The
                    ' option is set back to user-defined, and the method returns before either
                    ' panel changes.
                    If Not (strcmbdatatxt = "Text") Then   'restrict user to select static item if they have not slected "TEXT" item from cmbdata in txt cmbdatatxt contains the value of previous blank in case of add mode NTS
                        XtraMessageBox.Show(Message("RT62"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        rdgCF.SelectedIndex = 0
                        Exit Sub
                    End If
                    If dsCF.Tables.Count > 0 Then  ' bind static list box with dynmic collection
                        lbxValue.DataSource = dsCF.Tables(0)
                        lbxValue.DisplayMember = "CUSTFIELDVALUE"
                        lbxValue.ValueMember = "CFID"
                        lbxDynFileds.DataSource = Nothing
                    End If
                Else ' save mode
                    ' In create mode the first switch to static builds an empty table with CFID,
                    ' CUSTFIELDID and CUSTFIELDVALUE columns. Column 2 is the value, matching what
                    ' Add writes and Save reads.
                    If dsCF.Tables.Count = 0 Then
                        dtcfdata = New DataTable
                        typecol(0) = New DataColumn("CFID", Type.GetType("System.Int32"))
                        typecol(1) = New DataColumn("CUSTFIELDID", Type.GetType("System.String"))
                        typecol(2) = New DataColumn("CUSTFIELDVALUE", Type.GetType("System.String"))
                        dtcfdata.Columns.AddRange(typecol)
                        dsCF.Tables.Add(dtcfdata)
                        lbxValue.DataSource = dsCF.Tables(0)
                        lbxValue.DisplayMember = "CUSTFIELDVALUE"
                        lbxValue.ValueMember = "CFID"
                        lbxDynFileds.DataSource = Nothing
                    Else
                        lbxValue.DataSource = dsCF.Tables(0)
                        lbxValue.DisplayMember = "CUSTFIELDVALUE"
                        lbxValue.ValueMember = "CFID"
                        lbxDynFileds.DataSource = Nothing
                    End If
                End If
                ' The panels are swapped last, after the bindings above succeed.
                pnlData.Enabled = False
                pnlStatic.Enabled = True
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub cmbData_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbData.SelectedIndexChanged
        Try
            ' Any type other than Text discards the entered values, because only Text fields carry
            ' them.
            If Not (cmbData.Text = "Text") Then
                If Not (dsCF.Tables.Count = 0) Then
                    dsCF.Tables(0).Clear()
                End If
            End If
            If intSaveMode = 1 Then 'modify
                ' strcmbdatatxt is empty in create mode, so only edit mode asks for confirmation
                ' when the type changes.
                If Not (strcmbdatatxt = "") Then
                    If Not (strcmbdatatxt = cmbData.Text) Then
                        ' restrict user not to change "DATE" to "TEXT" or "NUMERIC " "NUMERIC" to "TEXT" or "DATE" "TEXT" to "NUMERIC" OR "DATE"
                        If (strcmbdatatxt.ToUpper(Cl_En) = "DATE") Then
                            ' Date uses its own message; answering No puts the combo text back to
                            ' the loaded type, which runs this handler again.
                            If (XtraMessageBox.Show(Message("RT41"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then cmbData.Text = strcmbdatatxt
                        Else
                            If (XtraMessageBox.Show(Message("RT40"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then cmbData.Text = strcmbdatatxt
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Retention:Cancel Property
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' The dialog closes with Cancel and leaves strPropFinal unchanged, so the caller gets no
        ' name back.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
