' A dialog that creates a property or edits an existing one, together with its list of values. The
' constructor fixes the mode and the property ID, and Load then fills the controls; in edit mode
' it also reads the property row and its values into dsprop and keeps a snapshot of those values
' in arrold. The add, edit and delete handlers and the Enter key all work on the first table of
' dsprop. One of the two list boxes binds to that table, depending on the radio group (index 0 is
' user defined, index 1 is static). Save checks that the name is unique and then runs the
' NEWPROPERTY stored procedure with every value joined by "♠", or the UPDATEPROPERTY procedure
' with only the values added and removed, found by comparing arrold with the current rows. On
' success strPropFinal holds the trimmed name and DialogResult is OK.
Option Explicit On

Imports DevExpress.XtraEditors
Imports DVCommon

Public Class frmAddProperties
    ''' <summary>
    ''' Set to the trimmed property name just before the form closes with OK, so the caller can read
    ''' it after the dialog returns.
    ''' </summary>
    Public strPropFinal As String = ""
    Dim strNewPropID As String
    Dim strproptxt As String
    ''' <summary>
    ''' A value of 0 means create; any other value takes the edit path in Load and Save, but the
    ''' radio handler tests for 1 exactly.
    ''' </summary>
    Dim intSaveMode As Short
    Dim intLoop As Integer
    Dim blnflgstat As Boolean
    Dim strPropID As String
    ''' <summary>
    ''' These four lists are created only in edit mode. arrold holds the values loaded from the
    ''' database, arrnew holds the rows present at save time, and arradd and arrrmv hold the
    ''' difference between the two.
    ''' </summary>
    Dim arrold As ArrayList
    Dim arrnew As ArrayList
    Dim arradd As ArrayList
    Dim arrrmv As ArrayList
    Dim intPropValueID As Integer
    Dim strDataType As String
    ''' <summary>
    ''' Starts with no tables. In edit mode a query result replaces it; in create mode a table is
    ''' built only when the static option is chosen. Several handlers check Tables.Count for this
    ''' reason.
    ''' </summary>
    Dim dsprop As New DataSet
    ''' <summary>
    ''' The data type as it was first loaded. The combo and radio handlers compare against it to
    ''' detect or refuse a change of type.
    ''' </summary>
    Dim strcmbdatatxt As String

    Public Sub New()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Edit callers pass the ID of the property to load; in create mode the ID is replaced with
    ''' "-1" at save time.
    ''' </summary>
    Public Sub New(ByVal intSaveMode As Short, Optional ByVal strPropID As String = "PR0000")
        MyBase.New()
        Me.intSaveMode = intSaveMode
        Me.strPropID = strPropID
        InitializeComponent()

    End Sub

    'Add Property form load
    Private Sub frmAddProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            LoadApplicationIcon(Me)
            Me.txtProperty.Properties.MaxLength = 250
            Me.txtDesc.Properties.MaxLength = 450
            Me.cmbData.Properties.Items.Add("Text")
            Me.cmbData.Properties.Items.Add("Numeric")
            Me.cmbData.Properties.Items.Add("Date")
            Me.cmbData.Text = "Text"
            ' In create mode the user-defined option is preselected, and all value editing stays
            ' disabled until the user switches options.
            If intSaveMode = 0 Then 'create new index mode
                Me.Text = strDVTitleServer & " - " & My.Resources.Resources.Title_CreateIndexes
                Me.rdgprop.SelectedIndex = 0
                Me.pnlStatic.Enabled = False
                Me.cmdEdit.Enabled = False
                Me.cmdDelete.Enabled = False
                Me.lbldynProp.Enabled = False
                Me.lbxDynProp.Enabled = False
                Me.cmdDynDel.Enabled = False
                Me.cmdDynDelAll.Enabled = False
            Else
                Me.Text = strDVTitleServer & " - " & My.Resources.Resources.Title_EditIndexes 'modify property mode
                Me.arrold = New ArrayList
                Me.arrnew = New ArrayList
                Me.arradd = New ArrayList
                Me.arrrmv = New ArrayList
                ' Order matters: LoadPropertyValues_Data branches on the radio and combo
                ' selections, and LoadProperty_Data sets both of them.
                LoadProperty_Data()
                Me.LoadPropertyValues_Data()
                Me.strproptxt = Trim(Me.txtProperty.Text)
                If strDataType = "Static" Then
                    Me.lbxValue.SelectedIndex = -1
                End If

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    'Load selected property
    Private Sub LoadProperty_Data()
        Dim ds As New DataSet
        Try
            ' Single quotes in the ID are doubled so the value stays inside its SQL string
            ' literal.
            ds = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE,PROPERTYFLAG FROM PROPERTIES WHERE PROPERTYID ='" & Replace(strPropID, "'", "''") & "'")
            If ds.Tables(0).Rows.Count > 0 Then
                Me.txtProperty.Text = ds.Tables(0).Rows(0).Item("PROPERTYNAME")
                If ds.Tables(0).Rows(0).Item("PROPERTYDESC") IsNot System.DBNull.Value Then
                    Me.txtDesc.Text = ds.Tables(0).Rows(0).Item("PROPERTYDESC")
                Else
                    Me.txtDesc.Text = ""
                End If
                ' A PROPERTYFLAG of "1" marks a user-defined property; any other value is handled
                ' as static.
                If ds.Tables(0).Rows(0).Item("PROPERTYFLAG") = "1" Then 'User Defined(Dynamic)
                    Me.rdgprop.SelectedIndex = 0
                    Me.strDataType = "UserDefined"
                    Me.pnlData.Enabled = True
                    Me.pnlStatic.Enabled = False
                    ' A Text type locks the combo. A Date or Numeric type leaves the combo enabled
                    ' but offers only Text or the current type, so the type can move only between
                    ' Text and its own value.
                    If ds.Tables(0).Rows(0).Item("DATATYPE").ToString.ToUpper(Cl_En) = "TEXT" Then
                        Me.cmbData.Text = "Text"
                        Me.lbxDynProp.Enabled = True
                        Me.cmdDynDelAll.Enabled = True
                        Me.cmdDynDel.Enabled = True
                        Me.cmbData.Enabled = False
                        Me.lbxValue.BackColor = Me.txtValue.BackColor
                    ElseIf ds.Tables(0).Rows(0).Item("DATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                        Me.lbxDynProp.Enabled = False
                        Me.cmdDynDelAll.Enabled = False
                        Me.cmdDynDel.Enabled = False
                        Me.cmbData.Enabled = True
                        Me.cmbData.Properties.Items.Clear()
                        ' New String(1) makes a two-element array, so the list becomes exactly
                        ' "Text" and "Date".
                        Me.cmbData.Properties.Items.AddRange(New String(1) {"Text", "Date"})
                        Me.cmbData.Text = "Date"
                    Else
                        Me.lbxDynProp.Enabled = False
                        Me.cmdDynDelAll.Enabled = False
                        Me.cmdDynDel.Enabled = False
                        Me.cmbData.Enabled = True
                        Me.cmbData.Properties.Items.Clear()
                        Me.cmbData.Properties.Items.AddRange(New String(1) {"Text", "Numeric"})
                        Me.cmbData.Text = "Numeric"
                    End If
                    ' The loaded type is stored here before any change the user makes;
                    ' cmbData_SelectedIndexChanged uses it to ask for confirmation.
                    Me.strcmbdatatxt = Me.cmbData.Text
                    Me.blnflgstat = True
                Else
                    ' A static property only allows Text, so the combo is cut down to that single
                    ' item.
                    strDataType = "Static"
                    Me.cmbData.Properties.Items.Clear()
                    Me.cmbData.Properties.Items.Add("Text")
                    Me.cmbData.SelectedIndex = 0
                    Me.strcmbdatatxt = Me.cmbData.Text
                    ' If setting the index raises rdgProp_SelectedIndexChanged, the handler finds
                    ' dsprop still without tables at this point, so it only swaps the enabled
                    ' panels.
                    Me.rdgprop.SelectedIndex = 1
                    Me.txtProperty.Text = ds.Tables(0).Rows(0).Item("PROPERTYNAME")
                    If ds.Tables(0).Rows(0).Item("PROPERTYDESC") IsNot System.DBNull.Value Then
                        Me.txtDesc.Text = ds.Tables(0).Rows(0).Item("PROPERTYDESC")
                    Else
                        Me.txtDesc.Text = ""
                    End If
                End If
            End If
            ds.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Load Property Values
    Private Sub LoadPropertyValues_Data()
        Dim i As Integer = 0
        Try
            ' Values are loaded only for static properties and for user-defined properties of type
            ' Text (combo index 0). For Date or Numeric, dsprop keeps no tables.
            If Me.rdgprop.SelectedIndex = 0 Then
                If Me.cmbData.SelectedIndex = 0 Then
                    Me.dsprop = objDB.cmdDataset("SELECT * FROM PROPERTYVALUE WHERE PROPERTYID='" & Replace(strPropID, "'", "''") & "'")
                    Me.lbxDynProp.DataSource = Me.dsprop.Tables(0)
                    Me.lbxDynProp.DisplayMember = "PROPERTYVALUE"
                    Me.lbxDynProp.ValueMember = "PID"
                    ' Leaving the list unsorted keeps each list index equal to its row index in
                    ' the table, which the update code relies on when it writes to
                    ' Rows(SelectedIndex).
                    Me.lbxDynProp.SortOrder = System.Windows.Forms.SortOrder.None
                    If Me.lbxDynProp.ItemCount = 0 Then
                        Me.cmdDynDel.Enabled = False
                        Me.cmdDynDelAll.Enabled = False
                    Else
                        ' The snapshot is taken from the table rows in order. At save time it is
                        ' compared with arrnew to find which values were added and which were
                        ' removed.
                        While i < Me.lbxDynProp.ItemCount
                            Me.arrold.Add(Trim(dsprop.Tables(0).Rows(i).Item("PROPERTYVALUE").ToString))
                            i += 1
                        End While
                        Me.cmdDynDel.Enabled = True
                        Me.cmdDynDelAll.Enabled = True
                    End If
                End If
            Else
                Me.dsprop = objDB.cmdDataset("SELECT * FROM PROPERTYVALUE WHERE PROPERTYID='" & Replace(strPropID, "'", "''") & "'")
                Me.lbxValue.DataSource = Me.dsprop.Tables(0)
                Me.lbxValue.DisplayMember = "PROPERTYVALUE"
                Me.lbxValue.ValueMember = "PID"
                Me.lbxValue.SortOrder = System.Windows.Forms.SortOrder.None
                While i < Me.lbxValue.ItemCount
                    Me.arrold.Add(Me.dsprop.Tables(0).Rows(i).Item("PROPERTYVALUE").ToString)
                    i += 1
                End While
                ' Edit and Delete stay disabled until the user picks an item, which enables them
                ' in lbxValue_Click.
                Me.cmdEdit.Enabled = False
                Me.cmdDelete.Enabled = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    'close form
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    'Add values
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim dr As DataRow
        Try
            ' The button caption sets the mode. "Add" appends a new value, while the Update
            ' caption set by cmdEdit_Click rewrites the selected value.
            If Me.cmdAdd.Text = My.Resources.ButtonCaptionAdd Then
                If Trim(Me.txtValue.Text) = "" Then
                    XtraMessageBox.Show(Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.txtValue.Focus()
                Else
                    For Me.intLoop = 0 To Me.dsprop.Tables(0).Rows.Count - 1
                        ' The duplicate check ignores case: the input is trimmed and both sides
                        ' are upper-cased. For example, with "abc" already present, typing " ABC "
                        ' gives "ABC" = "ABC" and the value is rejected.
                        If Trim(Me.txtValue.Text.ToUpper(Cl_En)) = Me.dsprop.Tables(0).Rows(intLoop).Item(2).ToString.ToUpper(Cl_En) Then
                            XtraMessageBox.Show(My.Resources.frmAddProp_value & " " & Message("A7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.txtValue.Text = ""
                            Me.txtValue.Focus()
                            Exit Sub
                        End If
                    Next
                    ' Columns are set by position: PID, then the property ID, then the value. The
                    ' PID -99999 only marks a row that did not come from the database; save reads
                    ' just column 2.
                    dr = Me.dsprop.Tables(0).NewRow
                    dr(0) = -99999
                    dr(1) = strPropID
                    dr(2) = Trim(Me.txtValue.Text)
                    dsprop.Tables(0).Rows.Add(dr)
                    ' AcceptChanges leaves the row unchanged in state. The table is never written
                    ' back directly; Save reads its rows and builds the stored procedure
                    ' parameters.
                    dsprop.Tables(0).AcceptChanges()
                    If Me.dsprop.Tables(0).Rows.Count > 0 Then
                        ' Selects the new entry, so Edit and Delete can act on it straight away.
                        Me.lbxValue.SelectedItem = Me.txtValue.Text
                        Me.cmdEdit.Enabled = True
                        Me.cmdDelete.Enabled = True
                    Else
                        Me.cmdEdit.Enabled = False
                        Me.cmdDelete.Enabled = False
                    End If
                    Me.txtValue.Text = ""
                    Me.lbxValue.Refresh()
                End If
            Else
                If Me.txtValue.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.txtValue.Focus()
                Else
                    Me.lbxValue.Enabled = True
                    ' Writes to the row with the same index as the list selection. This depends on
                    ' the list being bound unsorted to the same table.
                    Me.dsprop.Tables(0).Rows(Me.lbxValue.SelectedIndex).Item(2) = Trim(Me.txtValue.Text)
                    Me.txtValue.Text = ""
                    Me.cmdAdd.Text = My.Resources.ButtonCaptionAdd
                    Me.cmdEdit.Text = My.Resources.ButtonCaptionEdit
                    Me.cmdSave.Enabled = True
                    ' Focus() returns whether focus actually moved to the list, and the edit
                    ' buttons are enabled only if it did.
                    If Me.lbxValue.Focus() = False Then
                        Me.cmdEdit.Enabled = False
                        Me.cmdDelete.Enabled = False
                    Else
                        Me.cmdEdit.Enabled = True
                        Me.cmdDelete.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Edit values
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            If Not Me.lbxValue.SelectedIndex = -1 Then
                ' The Edit button toggles. The first click starts editing and the caption becomes
                ' Cancel; a second click leaves edit mode and discards the text.
                If Me.cmdEdit.Text = My.Resources.ButtonCaptionEdit Then
                    ' Copies the selected value into the input box and locks the list, so the
                    ' selection (and so the target row) cannot change while the user edits.
                    Me.txtValue.Text = Me.lbxValue.Text
                    Me.txtValue.Focus()
                    Me.cmdAdd.Text = My.Resources.ButtonCaptionUpdate
                    Me.cmdEdit.Enabled = False
                    Me.cmdDelete.Enabled = False
                    Me.lbxValue.Enabled = False
                    If Me.lbxValue.ItemCount = 0 Then
                        Me.cmdDelete.Enabled = False
                        Me.cmdEdit.Enabled = False
                    Else
                        Me.cmdEdit.Enabled = True
                        Me.cmdDelete.Enabled = False
                        Me.cmdEdit.Text = My.Resources.ButtonCaptionCancel
                        ' Save is blocked while an edit is pending; finishing the update or
                        ' cancelling turns it back on.
                        Me.cmdSave.Enabled = False
                    End If
                Else
                    ' Cancel branch: puts both captions back and unlocks the list without touching
                    ' the table.
                    Me.cmdEdit.Text = My.Resources.ButtonCaptionEdit
                    Me.cmdAdd.Text = My.Resources.ButtonCaptionAdd
                    Me.txtValue.Text = ""
                    Me.cmdDelete.Enabled = True
                    Me.cmdSave.Enabled = True
                    Me.lbxValue.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Delete Property Values
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim al As New ArrayList
        Dim dr As DataRowView
        Dim dragu As DataRow()
        Dim str As String
        Dim r As DataRow
        Try
            If Not Me.lbxValue.SelectedIndex = -1 Then
                ' The selected values are collected first. Removing rows while looping over
                ' SelectedItems would change that collection during the loop.
                For Each dr In Me.lbxValue.SelectedItems
                    al.Add(dr("PROPERTYVALUE"))
                Next
                For Each str In al
                    ' Rows are matched by value, with quotes doubled for the Select expression.
                    ' Every row holding that value is removed, not only the selected one.
                    dragu = Me.dsprop.Tables(0).Select("PROPERTYVALUE = '" & Replace(str, "'", "''") & "'")
                    For Each r In dragu
                        Me.dsprop.Tables(0).Rows.Remove(r)
                        dsprop.Tables(0).AcceptChanges()
                    Next
                Next
                ' The buttons are enabled again only while values remain.
                If Me.lbxValue.ItemCount = 0 Then
                    Me.cmdDelete.Enabled = False
                    Me.cmdEdit.Enabled = False
                Else
                    Me.cmdEdit.Enabled = True
                    Me.cmdDelete.Enabled = True
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Value list box click event
    Private Sub lbxValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxValue.Click
        Try
            ' Edit and Delete are enabled only when the list has items to act on.
            If Me.lbxValue.ItemCount > 0 Then
                Me.cmdEdit.Enabled = True
                Me.cmdDelete.Enabled = True
            Else
                Me.cmdEdit.Enabled = False
                Me.cmdDelete.Enabled = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Value list box got focus event
    Private Sub lbxValue_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxValue.GotFocus
        Try
            ' Focusing the list enables the buttons but, unlike Click, never disables them.
            If Me.lbxValue.ItemCount > 0 Then
                Me.cmdEdit.Enabled = True
                Me.cmdDelete.Enabled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Save button
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Save_Data_New()
    End Sub

    'save modify data new
    Private Sub Save_Data_New()
        Dim addprop As String
        Dim rmvprop As String
        Dim praraystr As String
        Dim colname As ArrayList
        Dim colvalue As ArrayList
        Dim addcolname As ArrayList
        Dim addcolvalue As ArrayList
        Dim i As String
        Dim j As String

        Try
            ' Validation order: a name is required first, then a static property must have at
            ' least one value.
            If Me.txtProperty.Text.Trim = "" Then
                XtraMessageBox.Show(Message("A8"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtProperty.Focus()
            ElseIf Me.rdgprop.SelectedIndex = 1 And Me.lbxValue.ItemCount = 0 Then 'Static
                XtraMessageBox.Show(Message("PP4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.txtValue.Focus()
            Else
                If intSaveMode = 0 Then 'Add Property
                    ' In create mode the name must not match any existing property name, ignoring
                    ' case.
                    If ValidateName() Then
                        ' Sent as PID for a new record, so the stored procedure is given no
                        ' existing ID.
                        strPropID = "-1"
                        ' Parameter names and values are paired by position, so both lists must be
                        ' filled in the same order.
                        addcolname = New ArrayList
                        addcolname.Add("PID")
                        addcolname.Add("PNAME")
                        addcolname.Add("PDESC")
                        addcolname.Add("DTYPE")
                        addcolname.Add("PFLG")
                        addcolname.Add("PRVAL")
                        addcolvalue = New ArrayList
                        addcolvalue.Add(strPropID)
                        addcolvalue.Add(Trim(Me.txtProperty.Text))
                        addcolvalue.Add(Trim(Me.txtDesc.Text))
                        If Me.rdgprop.SelectedIndex = 1 Then
                            addcolvalue.Add("Static")
                            addcolvalue.Add("0")
                            ' Every static value goes out as one string joined with "♠". For
                            ' example, rows "A", "B", "C" give "A♠B♠C".
                            For Me.intLoop = 0 To Me.dsprop.Tables(0).Rows.Count - 1
                                If intLoop = 0 Then
                                    praraystr = Me.dsprop.Tables(0).Rows(intLoop).Item(2)
                                Else
                                    praraystr = praraystr & "♠" & Me.dsprop.Tables(0).Rows(intLoop).Item(2)
                                End If
                            Next
                            addcolvalue.Add(praraystr)
                        Else
                            ' A user-defined property sends the chosen type, flag "1" and an empty
                            ' value string; its values are not saved.
                            addcolvalue.Add(Me.cmbData.EditValue.ToString())
                            addcolvalue.Add("1")
                            addcolvalue.Add("")
                        End If
                        objDB.storeProcedureNonQuery("NEWPROPERTY", addcolname, addcolvalue)
                        strPropFinal = Trim(Me.txtProperty.Text)
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                Else 'Update Property
                    ' In edit mode the uniqueness check leaves out this property's own ID, so
                    ' saving under an unchanged name passes.
                    If ValidateName(strPropID) Then
                        colname = New ArrayList
                        colname.Add("PID")
                        colname.Add("PNAME")
                        colname.Add("PDESC")
                        colname.Add("DTYPE")
                        colname.Add("PFLG")
                        colname.Add("PRNEW")
                        colname.Add("PRRMV")
                        colvalue = New ArrayList
                        colvalue.Add(strPropID)
                        colvalue.Add(Trim(Me.txtProperty.Text))
                        colvalue.Add(Trim(Me.txtDesc.Text))
                        If Me.rdgprop.SelectedIndex = 1 Then
                            colvalue.Add("Static")
                            colvalue.Add("0")
                        Else
                            colvalue.Add(Me.cmbData.EditValue)
                            colvalue.Add("1")
                        End If
                        ' A user-defined Date or Numeric property has no table in dsprop, so it
                        ' adds nothing to arrnew.
                        If Me.dsprop.Tables.Count <> 0 AndAlso Me.dsprop.Tables(0).Rows.Count > 0 Then
                            For Me.intLoop = 0 To Me.dsprop.Tables(0).Rows.Count - 1
                                arrnew.Add(Trim(Me.dsprop.Tables(0).Rows(intLoop).Item(2).ToString))
                            Next
                        End If
                        ' Both lists are sorted because BinarySearch gives correct results only on
                        ' a sorted list.
                        Me.arrold.Sort()
                        Me.arrnew.Sort()
                        ' Values in arrnew but not in arrold count as added, and the reverse count
                        ' as removed. For example, arrold {"A","B"} and arrnew {"B","C"} give
                        ' arradd {"C"} and arrrmv {"A"}, sent as PRNEW "C" and PRRMV "A".
                        For Me.intLoop = 0 To Me.arrnew.Count - 1
                            If Not Me.arrold.BinarySearch(Me.arrnew(intLoop)) >= 0 Then
                                Me.arradd.Add(Me.arrnew(intLoop))
                            End If
                        Next
                        For Me.intLoop = 0 To Me.arrold.Count - 1
                            If Not Me.arrnew.BinarySearch(Me.arrold(intLoop)) >= 0 Then
                                Me.arrrmv.Add(Me.arrold(intLoop))
                            End If
                        Next
                        For Each i In Me.arradd
                            ' While addprop is still Nothing it compares equal to "" in VB, so the
                            ' first value is assigned directly and later values are joined with
                            ' "♠".
                            If addprop = "" Then
                                addprop = i
                            Else
                                addprop = addprop & "♠" & i
                            End If
                        Next
                        For Each j In Me.arrrmv
                            If rmvprop = "" Then
                                rmvprop = j
                            Else
                                rmvprop = rmvprop & "♠" & j
                            End If
                        Next
                        ' With no additions or removals the strings were never assigned, so they
                        ' are set to "" before being passed as parameters.
                        If addprop Is Nothing Then addprop = ""
                        If rmvprop Is Nothing Then rmvprop = ""
                        colvalue.Add(addprop)
                        colvalue.Add(rmvprop)
                        objDB.storeProcedureNonQuery("UPDATEPROPERTY", colname, colvalue)
                        strPropFinal = Trim(Me.txtProperty.Text)
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'validate property exist or not
    Private Function ValidateName(Optional ByVal strID As String = "") As Boolean
        Dim lastname As String
        Try
            If intSaveMode = 0 Then 'create new
                ' The check ignores case by upper-casing both the column and the trimmed input.
                lastname = objDB.cmdExecuteScalar("SELECT PROPERTYNAME FROM PROPERTIES WHERE UPPER(PROPERTYNAME)='" & Replace(UCase(Trim(Me.txtProperty.Text)), "'", "''") & "'", False)
            Else 'modify
                lastname = objDB.cmdExecuteScalar("SELECT PROPERTYNAME FROM PROPERTIES WHERE UPPER(PROPERTYNAME) ='" & (Replace(UCase(Trim(Me.txtProperty.Text)), "'", "''") & "' AND PROPERTYID <> '" & Replace(strID, "'", "''") & "'"), False)
            End If
            ' The scalar helper's result is compared with "-1", and any other result counts as a
            ' name clash.
            If lastname <> CStr(-1) Then
                XtraMessageBox.Show(Me, Message("A10"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.txtProperty.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            ' After an exception the function ends without a Return, so it yields the default
            ' False and the save does not go ahead.
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        Finally
        End Try
    End Function

    'Property value enter key press
    Private Sub txtValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValue.KeyDown
        Dim i As Integer
        Try
            ' Enter does the same work as the Add/Update button, and the button caption again
            ' decides which path runs.
            If e.KeyCode = Keys.Enter Then
                If Me.cmdAdd.Text = My.Resources.ButtonCaptionAdd Then
                    If Trim(Me.txtValue.Text) = "" Then
                        XtraMessageBox.Show(Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtValue.Focus()
                        Exit Sub
                    Else
                        For i = 0 To Me.dsprop.Tables(0).Rows.Count - 1
                            If Trim(Me.txtValue.Text.ToUpper(Cl_En)) = Me.dsprop.Tables(0).Rows(i).Item(2).ToString.ToUpper(Cl_En) Then
                                XtraMessageBox.Show(My.Resources.frmAddProp_value & " " & Message("A7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.txtValue.Text = ""
                                Me.txtValue.Focus()
                                Exit Sub
                            End If
                        Next
                        ' Same placeholder row layout as cmdAdd_Click: PID -99999, then the
                        ' property ID, then the trimmed value.
                        Dim dr As DataRow = Me.dsprop.Tables(0).NewRow
                        dr(0) = -99999
                        dr(1) = strPropID
                        dr(2) = Trim(Me.txtValue.Text)
                        Me.dsprop.Tables(0).Rows.Add(dr)
                        Me.dsprop.Tables(0).AcceptChanges()
                        Me.txtValue.Text = ""
                        Me.lbxValue.Refresh()
                    End If
                Else
                    Me.lbxValue.Enabled = True
                    If Me.txtValue.Text = "" Then
                        XtraMessageBox.Show(Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtValue.Focus()
                        Exit Sub
                    Else
                        ' Uses the list's selected index as the row index, which depends on the
                        ' unsorted binding set up when the values were loaded.
                        Me.dsprop.Tables(0).Rows(Me.lbxValue.SelectedIndex).Item(2) = Trim(Me.txtValue.Text)
                        Me.txtValue.Text = ""
                        Me.cmdAdd.Text = My.Resources.ButtonCaptionAdd
                        Me.cmdEdit.Text = My.Resources.ButtonCaptionEdit
                        Me.cmdSave.Enabled = True
                        If Me.lbxValue.Focus() = False Then
                            Me.cmdEdit.Enabled = False
                        Else
                            Me.cmdEdit.Enabled = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'delete selected values
    Private Sub btnDynDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDynDel.Click
        Dim al As New ArrayList
        Dim dr As DataRowView
        Dim dragu As DataRow()
        Dim str As String
        Dim r As DataRow
        Try
            If Not Me.lbxDynProp.SelectedIndex = -1 Then
                ' Values are collected before any rows are removed, for the same reason as in
                ' cmdDelete_Click.
                For Each dr In Me.lbxDynProp.SelectedItems
                    al.Add(dr("PROPERTYVALUE"))
                Next
                For Each str In al
                    ' Every row holding a selected value is removed, including any duplicates.
                    dragu = Me.dsprop.Tables(0).Select("PROPERTYVALUE = '" & Replace(str, "'", "''") & "'")
                    For Each r In dragu
                        Me.dsprop.Tables(0).Rows.Remove(r)
                        dsprop.Tables(0).AcceptChanges()
                    Next
                Next
                If Me.lbxDynProp.ItemCount = 0 Then
                    Me.cmdDynDel.Enabled = False
                    Me.cmdDynDelAll.Enabled = False
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'delete all values
    Private Sub btnDynDelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDynDelAll.Click
        Try
            ' Clears every row. In edit mode the next save then sends every value in arrold as
            ' removed.
            Me.dsprop.Tables(0).Rows.Clear()
            Me.cmdDynDel.Enabled = False
            Me.cmdDynDelAll.Enabled = False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'based on radio group change enableing buttons
    Private Sub rdgProp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdgprop.SelectedIndexChanged
        Try
            ' Index 0 is user defined: the type panel is enabled and the value panel disabled.
            If rdgprop.SelectedIndex = 0 Then
                Me.pnlData.Enabled = True
                Me.pnlStatic.Enabled = False
                ' In edit mode the same table is moved from the static list to the dynamic list,
                ' so existing values stay in view.
                If intSaveMode = 1 Then 'modify mode
                    If Me.lbxValue.ItemCount > 0 Then
                        Me.lbxDynProp.DataSource = Me.dsprop.Tables(0)
                        Me.lbxDynProp.DisplayMember = "PROPERTYVALUE"
                        Me.lbxDynProp.ValueMember = "PID"
                        Me.lbxValue.DataSource = Nothing
                    End If
                Else
                    ' When creating a Text property the values carry over to the dynamic list; any
                    ' other type clears them, because only Text keeps a value list.
                    If Me.cmbData.Text = "Text" Then 'if text present in value and dyn value
                        Me.lbxDynProp.DataSource = Me.dsprop.Tables(0)
                        Me.lbxDynProp.DisplayMember = "PROPERTYVALUE"
                        Me.lbxDynProp.ValueMember = "PID"
                        Me.lbxValue.DataSource = Nothing
                    Else
                        Me.dsprop.Tables(0).Clear()
                    End If
                End If
            Else
                If intSaveMode = 1 Then 'modify mode
                    ' A property loaded as Date or Numeric cannot become static. The radio is set
                    ' back to 0, which runs this handler again down the user-defined branch.
                    If Me.strcmbdatatxt <> "Text" Then
                        XtraMessageBox.Show(Message("PP6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.rdgprop.SelectedIndex = 0
                        Exit Sub
                    End If
                    If Me.dsprop.Tables.Count > 0 Then
                        Me.lbxValue.DataSource = Me.dsprop.Tables(0)
                        Me.lbxValue.DisplayMember = "PROPERTYVALUE"
                        Me.lbxValue.ValueMember = "PID"
                        Me.lbxDynProp.DataSource = Nothing
                    End If
                Else
                    ' The first time the static option is chosen in create mode, an empty table is
                    ' built with the PID, PROPERTYID and PROPERTYVALUE columns. cmdAdd_Click and
                    ' the Enter key then have somewhere to put new rows.
                    If Me.dsprop.Tables.Count = 0 Then
                        Dim dt As New DataTable
                        Dim dcCol(3) As DataColumn
                        dcCol(0) = New DataColumn("PID", Type.GetType("System.Int32"))
                        dcCol(1) = New DataColumn("PROPERTYID", Type.GetType("System.String"))
                        dcCol(2) = New DataColumn("PROPERTYVALUE", Type.GetType("System.String"))
                        dt.Columns.AddRange(dcCol)
                        Me.dsprop.Tables.Add(dt)
                        Me.lbxValue.DataSource = Me.dsprop.Tables(0)
                        Me.lbxValue.DisplayMember = "PROPERTYVALUE"
                        Me.lbxValue.ValueMember = "PID"
                        Me.lbxDynProp.DataSource = Nothing
                    Else
                        Me.lbxValue.DataSource = Me.dsprop.Tables(0)
                        Me.lbxValue.DisplayMember = "PROPERTYVALUE"
                        Me.lbxValue.ValueMember = "PID"
                        Me.lbxDynProp.DataSource = Nothing
                    End If
                End If
                Me.pnlData.Enabled = False
                Me.pnlStatic.Enabled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'based on datatype change enable dyn buttons and clear values
    Private Sub cmbData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbData.SelectedIndexChanged
        Try
            ' Any type other than Text drops all current values, since only Text properties keep a
            ' value list.
            If Me.cmbData.Text <> "Text" Then
                If Me.dsprop.Tables.Count > 0 Then
                    Me.dsprop.Tables(0).Clear()
                End If
            End If
            If intSaveMode = 1 Then 'modify mode
                ' Only a change away from the type loaded from the database asks for confirmation.
                ' Answering No puts the combo text back, which raises this handler again with the
                ' original type.
                If Me.strcmbdatatxt <> "" Then
                    If Me.strcmbdatatxt <> Me.cmbData.Text Then
                        If Me.strcmbdatatxt.ToUpper(Cl_En) = "DATE" Then
                            If XtraMessageBox.Show(Message("PP8"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                Me.cmbData.Text = Me.strcmbdatatxt
                            End If
                        Else
                            If XtraMessageBox.Show(Message("PP8"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                Me.cmbData.Text = Me.strcmbdatatxt
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
