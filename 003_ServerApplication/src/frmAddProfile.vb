' Drives a dialog that creates a profile or edits an existing one by moving properties between an
' available grid and an assigned grid, then saving the assigned list through a stored procedure.
' The assigned grid is backed by the in-memory table dtProp built in PropertyTable. The available
' grid is backed by table 0 of dsProperty, loaded from PROPERTIES. Add and remove actions move
' rows between the two grids rather than copying them, and per-row editors chosen from DATA TYPE
' control how default values are entered and shown. Save_Data turns the assigned rows, in grid
' order, into ♠-separated strings; in edit mode it also compares them with the IDs captured at
' load so that added and removed properties are sent separately.
#Region " Import "
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
#End Region

Public Class frmAddProfile

#Region " Variable "
    ''' <summary>
    ''' Selects the dialog's behaviour: 0 creates a new profile, and any other value loads and
    ''' updates the profile in strProfID. The parameterless constructor leaves it at 0.
    ''' </summary>
    Private intSaveMode As Int16
    ''' <summary>
    ''' ID of the profile being edited. It is placed in SQL text with single quotes doubled, and
    ''' Save_Data overwrites it with "-1" before an add.
    ''' </summary>
    Private strProfID As String
    ''' <summary>
    ''' Set to True once a new property has been created from this dialog, so the caller can tell
    ''' that the property list changed even if the profile save is cancelled.
    ''' </summary>
    Public PropAdded As Boolean = False
    ''' <summary>
    ''' Check-box editor for the REQUIRED FIELD column. WithEvents makes chkreqfield_CheckedChanged
    ''' follow whichever instance AssigPropGrid_Setup assigned last.
    ''' </summary>
    Private WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    ''' <summary>
    ''' Table 0 is the data source of the available grid. The whole data set is replaced whenever
    ''' the full property list is reloaded.
    ''' </summary>
    Private dsProperty As DataSet
    ''' <summary>
    ''' Class-level loop counter shared by several methods; RemoveProperty declares its own local of
    ''' the same name.
    ''' </summary>
    Dim intLoop As Integer
    ''' <summary>
    ''' Row handles of the available grid that were selected when Add was clicked.
    ''' </summary>
    Private intPropSelectRows() As Integer
    Private intAddMode As Int16
    Private intRemoveMode As Int16
    Private rpiDate As RepositoryItemDateEdit
    Private rpiCombo1 As RepositoryItemComboBox
    Private rpiCombo2 As RepositoryItemComboBox
    Private rpiSpnNum As RepositoryItemSpinEdit
    ''' <summary>
    ''' Row handle of the last DATE default-value cell that was given a date editor;
    ''' gvAssgProp_CellValueChanged reads it together with blnhandle.
    ''' </summary>
    Private intRowhndl As Int16
    ''' <summary>
    ''' True while a date editor has been supplied and its value has not yet been trimmed in
    ''' gvAssgProp_CellValueChanged. It is cleared before the trimmed value is written back, so that
    ''' the write does not trim again.
    ''' </summary>
    Private blnhandle As Boolean
    ''' <summary>
    ''' Property IDs assigned to the profile when the edit dialog loaded; Save_Data compares them
    ''' with arrNew.
    ''' </summary>
    Private arrOld As ArrayList
    ''' <summary>
    ''' Property IDs in the assigned grid at save time.
    ''' </summary>
    Private arrNew As ArrayList
    ''' <summary>
    ''' IDs found in arrNew but not in arrOld, that is, properties attached during this edit.
    ''' </summary>
    Private arrAdd As ArrayList
    ''' <summary>
    ''' IDs found in arrOld but not in arrNew, that is, properties detached during this edit.
    ''' </summary>
    Private arrRmv As ArrayList
    Private dcolProp As DataColumn
    ''' <summary>
    ''' Backing table of the assigned grid. Its row order is the order in which the properties are
    ''' saved.
    ''' </summary>
    Private dtProp As DataTable
    Private drowProp As DataRow
    ''' <summary>
    ''' Scratch values for the row being moved by cmdUp_Click or cmdDown_Click.
    ''' </summary>
    Private strPropID As String
    Private strPropName As String
    Private strDesc As String
    Private strType As String
    Private strField As String
    Private strValue As String
    ''' <summary>
    ''' Trimmed profile name after a successful save, for the caller to read.
    ''' </summary>
    Public STRPROFNM_final As String
#End Region

#Region " Form Load "

    ''' <summary>
    ''' Leaves intSaveMode at 0 and strProfID unset, so the form opens in add mode.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Forms Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' intSaveMode picks add (0) or edit (any other value); strProfID names the profile to load in
    ''' edit mode.
    ''' </summary>
    Public Sub New(ByVal intSaveMode As Int16, Optional ByVal strProfID As String = "PF0000")
        MyBase.New()
        Me.intSaveMode = intSaveMode
        Me.strProfID = strProfID
        'This call is required by the Windows Forms Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmAddProfile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Builds the empty assigned table first because both branches bind or fill dtProp. Add
        ' mode then shows every property as available, while edit mode fills both grids from the
        ' stored profile.
        Dim intCount As Integer
        Try
            MainModule.LoadApplicationIcon(Me)
            txtProfile.Properties.MaxLength = 250
            txtDescr.Properties.MaxLength = 450
            txtProfile.Focus()

            PropertyTable()
            If intSaveMode = 0 Then
                dsProperty = New DataSet
                ' In add mode nothing is assigned yet, so the full PROPERTIES list goes straight
                ' into the available grid.
                dsProperty = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE FROM PROPERTIES")
                gdAvailProp.DataSource = dsProperty.Tables(0)
                gvAvailProp.RefreshData()
                Call AvailPropGrid_Setup()
                Call AssigPropGrid_Setup()
            Else
                ProfPropData_Display()
            End If
            EnableDisableBtn()

            ' The four ID lists are created after the grids are filled. Save_Data clears and
            ' refills every list except arrOld.
            arrOld = New ArrayList
            arrNew = New ArrayList
            arrAdd = New ArrayList
            arrRmv = New ArrayList

            ' Takes a snapshot of the profile's original property IDs, read from the grid after
            ' ProfPropData_Display has filled it. Save_Data compares against this snapshot to find
            ' additions and removals.
            If intSaveMode = 1 Then
                For intCount = 0 To gvAssgProp.RowCount - 1
                    arrOld.Add(gvAssgProp.GetRowCellValue(intCount, gvAssgProp.Columns("PROPERTYID")))
                Next
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

#End Region

#Region " Custom Function "

    'This Function is used to Display the data in the assignprop grid.
    Private Sub PropertyTable()
        ' Creates dtProp with six columns whose ColumnName values are the keys used everywhere
        ' else. ProfPropData_Display, AddProperty and the move buttons also write by position 0 to
        ' 5, so the column order must not change.
        Dim drRow As DataRow
        Try
            dtProp = New DataTable("PROPERTIES")
            dcolProp = New DataColumn()

            dcolProp.DataType = System.Type.GetType("System.String")
            'column 1 - PropertyID
            dcolProp.Caption = "PropertyID"
            dcolProp.ColumnName = "PROPERTYID"
            dtProp.Columns.Add(dcolProp)
            'column 2 - PropertyName
            dcolProp = New DataColumn()
            dcolProp.DataType = System.Type.GetType("System.String")
            dcolProp.Caption = My.Resources.Cap_Property
            dcolProp.ColumnName = "PROPERTY NAME"
            dtProp.Columns.Add(dcolProp)
            'column 3 - PropertyDesc
            dcolProp = New DataColumn()
            dcolProp.DataType = System.Type.GetType("System.String")
            dcolProp.Caption = My.Resources.Cap_Desc
            dcolProp.ColumnName = "DESCRIPTION"
            dtProp.Columns.Add(dcolProp)
            'column 4 - DataType
            dcolProp = New DataColumn()
            dcolProp.DataType = System.Type.GetType("System.String")
            dcolProp.Caption = My.Resources.Cap_Type
            dcolProp.ColumnName = "DATA TYPE"
            dtProp.Columns.Add(dcolProp)
            'column 5 - Required Filed
            dcolProp = New DataColumn()
            ' REQUIRED FIELD is the only Boolean column. The others are strings, so default values
            ' of every type, dates included, are held as text.
            dcolProp.DataType = System.Type.GetType("System.Boolean")
            dcolProp.Caption = My.Resources.Cap_Field_Required
            dcolProp.ColumnName = "REQUIRED FIELD"
            dtProp.Columns.Add(dcolProp)
            'column 6 - Default Value
            dcolProp = New DataColumn()
            dcolProp.DataType = System.Type.GetType("System.String")
            dcolProp.Caption = My.Resources.frmAddProfile_Default_Value
            dcolProp.ColumnName = "DEFAULT VALUE"
            dtProp.Columns.Add(dcolProp)

            For Each drRow In dtProp.Rows
                If drRow("DATA TYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                    If Not (drRow("DEFAULT VALUE").ToString Is Nothing Or drRow("DEFAULT VALUE").ToString = "") Then
                        drRow("DEFAULT VALUE") = MainModule.formatdate(drRow("DEFAULT VALUE"))
                    End If
                End If
            Next
            ' Binding here lets AssigPropGrid_Setup find the grid columns by the names given
            ' above.
            gdAssgProp.DataSource = dtProp
            Call AssigPropGrid_Setup()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub


    'This function is used to format the assigned property grid which contains
    'the properties of the profile.
    Private Sub AssigPropGrid_Setup()
        ' Only the required flag and the default value stay editable. Name and type are locked,
        ' and ID and description are hidden but kept for moves and saves. Sorting is disabled on
        ' the visible columns because the up/down buttons and Save_Data treat grid row handles as
        ' positions in dtProp.
        Try
            gvAssgProp.Columns("PROPERTY NAME").OptionsColumn.AllowEdit = False
            gvAssgProp.Columns("DATA TYPE").OptionsColumn.AllowEdit = False
            gvAssgProp.Columns("PROPERTYID").VisibleIndex = -1
            gvAssgProp.Columns("DESCRIPTION").VisibleIndex = -1

            ' The property name column is shown under the Cap_Index caption, matching the caption
            ' the available grid uses for PROPERTYNAME.
            gvAssgProp.Columns("PROPERTY NAME").Caption = My.Resources.Cap_Index

            gvAssgProp.Columns("DATA TYPE").Caption = My.Resources.Cap_Type

            gvAssgProp.Columns("PROPERTY NAME").Width = 50
            gvAssgProp.Columns("DATA TYPE").Width = 25
            gvAssgProp.Columns("REQUIRED FIELD").Width = 40
            gvAssgProp.Columns("REQUIRED FIELD").Caption = My.Resources.Cap_Field_Required + "?"
            gvAssgProp.Columns("REQUIRED FIELD").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            gvAssgProp.Columns("REQUIRED FIELD").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            gvAssgProp.Columns("PROPERTY NAME").OptionsColumn.AllowMove = False
            gvAssgProp.Columns("DATA TYPE").OptionsColumn.AllowMove = False
            gvAssgProp.Columns("PROPERTY NAME").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            gvAssgProp.Columns("DATA TYPE").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            gvAssgProp.Columns("DEFAULT VALUE").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False

            ' Each call creates a new editor and adds it to the grid's repository. Assigning it to
            ' the WithEvents field moves the CheckedChanged handler to this instance.
            chkreqfield = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            ' Rows whose REQUIRED FIELD is DBNull are displayed as unchecked rather than greyed.
            chkreqfield.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
            chkreqfield.ValueGrayed = DBNull.Value
            gdAssgProp.RepositoryItems.Add(chkreqfield)
            gvAssgProp.Columns("REQUIRED FIELD").ColumnEdit = chkreqfield
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    'This function is used to display the data in the assignprop grid.
    Private Sub ProfPropData_Display()
        ' The query joins the profile, its property links and the property definitions, ordered by
        ' SEQUENCE so the grid shows the saved order. A profile with no property links returns no
        ' rows, which leaves the name and description boxes empty.
        Dim dsProfProp As New DataSet
        Dim strPropList() As String
        Dim intCount As Integer
        Dim drCurrent As DataRow
        Try
            dsProfProp = objDB.cmdDataset("SELECT PROFILE.PROFILEID,PROFILE.PROFILENAME," & _
                                                               "PROFILE.PROFILEDESC,PROFILEPROPERTIES.PROFILEID," & _
                                                                "PROFILEPROPERTIES.PROPERTYID," & _
                                                               "PROFILEPROPERTIES.REQUIREDFIELD,PROFILEPROPERTIES.DEFAULTVALUE," & _
                                                               "PROPERTIES.PROPERTYID,PROPERTIES.PROPERTYNAME," & _
                                                               "PROPERTIES.PROPERTYDESC,PROPERTIES.DATATYPE FROM PROFILE,PROPERTIES,PROFILEPROPERTIES " & _
                                                               "WHERE (PROFILE.PROFILEID='" & Replace(strProfID, "'", "''") & "') AND (PROFILEPROPERTIES.PROFILEID='" & Replace(strProfID, "'", "''") & "') " & _
                                                               "AND (PROFILEPROPERTIES.PROPERTYID=PROPERTIES.PROPERTYID)" & _
                                                               "ORDER BY PROFILEPROPERTIES.SEQUENCE")
            ' Every row carries the same profile name and description, so each pass overwrites the
            ' text boxes with the same values.
            For Each drCurrent In dsProfProp.Tables(0).Rows
                txtProfile.Text = drCurrent("PROFILENAME")
                If Not drCurrent("PROFILEDESC") Is System.DBNull.Value Then
                    txtDescr.Text = drCurrent("PROFILEDESC")
                Else
                    txtDescr.Text = ""
                End If
                drowProp = dtProp.NewRow
                drowProp(0) = (drCurrent("PROPERTYID"))
                drowProp(1) = (drCurrent("PROPERTYNAME"))
                drowProp(2) = (drCurrent("PROPERTYDESC"))
                drowProp(3) = (drCurrent("DATATYPE"))
                drowProp(4) = (drCurrent("REQUIREDFIELD"))
                ' Non-empty date defaults are converted through DVCommon.ModMain.formatdate and
                ' reduced to their date part before being stored in the string column. Blank date
                ' defaults leave the cell DBNull.
                If drCurrent("DATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                    If Not (drCurrent("DEFAULTVALUE").ToString Is Nothing Or drCurrent("DEFAULTVALUE").ToString = "") Then
                        drowProp(5) = DVCommon.ModMain.formatdate(drCurrent("DEFAULTVALUE")).Date
                    End If
                Else
                    drowProp(5) = (drCurrent("DEFAULTVALUE"))
                End If
                dtProp.Rows.Add(drowProp)
            Next
            objDB.sqlcmd.Dispose()

            gdAssgProp.DataSource = dtProp

            'Since the content displayed in the available and assigned property panel needs to 
            'be in synch for the Edit Profile functionality. 
            dsProperty = New DataSet
            ' Loads the full property list into a table named PROPERTIES inside dsProperty, which
            ' AvailPropGrid_Setup then binds to the available grid.
            objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE FROM PROPERTIES", dsProperty, "PROPERTIES")
            Call AvailPropGrid_Setup()

            ' Collects the assigned IDs. With no assigned rows the array is empty and nothing is
            ' removed below.
            ReDim strPropList(gvAssgProp.RowCount - 1)

            For intLoop = 0 To gvAssgProp.RowCount - 1
                strPropList(intLoop) = gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID"))
            Next

            ' Walks the available grid from the last handle down, so that deleting a row does not
            ' shift the handles still to be visited. Each available property whose ID is already
            ' assigned is removed from the available list.
            For intLoop = gvAvailProp.RowCount - 1 To 0 Step -1
                For intCount = 0 To strPropList.Length - 1
                    If strPropList(intCount) = gvAvailProp.GetRowCellValue(intLoop, _
                                                gvAvailProp.Columns("PROPERTYID")) Then
                        gvAvailProp.DeleteRow(intLoop)
                    End If
                Next
            Next

            ' Reapplied after the data source was set again above, so the assigned columns keep
            ' their captions, widths and locked states.
            AssigPropGrid_Setup()
            Call gvAvailProp.RefreshData()
            gvAssgProp.RefreshData()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    'This function is used to format the available property grid which contains all
    'the properties in the PROPERTY table.
    Private Sub AvailPropGrid_Setup()
        ' Requires dsProperty to have been filled already. It rebinds the grid to table 0, hides
        ' the ID and sorts by property name, which is the only column the user may sort.
        Try
            gdAvailProp.DataSource = Me.dsProperty.Tables(0)
            gvAvailProp.Columns("PROPERTYID").VisibleIndex = -1
            gvAvailProp.Columns("PROPERTYNAME").Caption = My.Resources.Cap_Index
            gvAvailProp.Columns("PROPERTYDESC").Caption = My.Resources.Cap_Desc
            gvAvailProp.Columns("DATATYPE").Caption = My.Resources.Cap_Type
            gvAvailProp.Columns("PROPERTYNAME").Width = 100
            gvAvailProp.Columns("PROPERTYDESC").Width = 170
            gvAvailProp.Columns("DATATYPE").Width = 50
            gvAvailProp.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            gvAvailProp.Columns("PROPERTYNAME").OptionsColumn.AllowMove = False
            gvAvailProp.Columns("PROPERTYDESC").OptionsColumn.AllowMove = False
            gvAvailProp.Columns("DATATYPE").OptionsColumn.AllowMove = False
            gvAvailProp.Columns("PROPERTYNAME").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True
            gvAvailProp.Columns("PROPERTYDESC").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            gvAvailProp.Columns("DATATYPE").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            gvAvailProp.MoveFirst()
            gvAvailProp.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

#End Region

#Region " Control Function and Puposeful Alternative Method(s) "

    ''' <summary>
    ''' Moves only the selected available rows, updates the button states, then focuses the first
    ''' row of each grid.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            AddProperty(0)
            Call EnableDisableBtn()
            gvAvailProp.MoveFirst()
            gvAssgProp.MoveFirst()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub AddProperty(ByVal intAddMode As Int16)
        ' Mode 0 moves the selected available rows; any other value moves all of them. New
        ' assigned rows start as not required with a single-space default, which Save_Data trims
        ' to an empty value.
        Try
            Dim intCount As Integer
            If intAddMode = 0 Then
                If gvAvailProp.SelectedRowsCount > 0 Then
                    intPropSelectRows = gvAvailProp.GetSelectedRows()
                    For intLoop = 0 To gvAvailProp.SelectedRowsCount - 1
                        drowProp = dtProp.NewRow
                        drowProp(0) = gvAvailProp.GetRowCellValue(intPropSelectRows(intLoop), "PROPERTYID")
                        drowProp(1) = gvAvailProp.GetRowCellValue(intPropSelectRows(intLoop), "PROPERTYNAME")
                        drowProp(2) = gvAvailProp.GetRowCellValue(intPropSelectRows(intLoop), "PROPERTYDESC")
                        drowProp(3) = gvAvailProp.GetRowCellValue(intPropSelectRows(intLoop), "DATATYPE")
                        drowProp(4) = False
                        drowProp(5) = " "
                        dtProp.Rows.Add(drowProp)
                    Next
                    ' Commits the new rows so that dtProp holds them in the Unchanged state, as
                    ' the other edits to the table do.
                    dtProp.AcceptChanges()
                    ' Deletes the selected rows from last to first, so that removing one row does
                    ' not shift the handles of those earlier in the array.
                    For intCount = intPropSelectRows.Length - 1 To 0 Step -1
                        gvAvailProp.DeleteRow(intPropSelectRows(intCount))
                    Next
                    gvAvailProp.RefreshData()
                    gvAssgProp.RefreshData()
                End If
            Else
                ' Every data row is copied before any is deleted, so handles 0 to DataRowCount-1
                ' stay valid while copying.
                If gvAvailProp.DataRowCount > 0 Then
                    For intLoop = 0 To gvAvailProp.DataRowCount - 1
                        drowProp = dtProp.NewRow
                        drowProp("PROPERTYID") = gvAvailProp.GetRowCellValue(intLoop, "PROPERTYID")
                        drowProp(1) = gvAvailProp.GetRowCellValue(intLoop, "PROPERTYNAME")
                        drowProp(2) = gvAvailProp.GetRowCellValue(intLoop, "PROPERTYDESC")
                        drowProp(3) = gvAvailProp.GetRowCellValue(intLoop, "DATATYPE")
                        drowProp(4) = False
                        drowProp(5) = " "
                        dtProp.Rows.Add(drowProp)
                    Next
                    ' The loop bound is evaluated once, so deleting row 0 RowCount times empties
                    ' the grid. For example, with 5 rows, row 0 is deleted 5 times.
                    For intLoop = 0 To gvAvailProp.RowCount - 1
                        gvAvailProp.DeleteRow(0)
                    Next
                End If
                gvAvailProp.RefreshData()
                gvAssgProp.RefreshData()
                gvAssgProp.MoveFirst()
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Returns Cancel to the caller without saving; dtProp and the database are left as
            ' they are.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub cmdAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddAll.Click
        Try
            ' Moves every available row, then updates the button states so that Add and Add All
            ' turn off.
            AddProperty(1)
            Call EnableDisableBtn()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try
            ' Moves the selected assigned rows back, resets focus in both grids, then updates the
            ' button states.
            RemoveProperty(0)
            gvAssgProp.MoveFirst()
            gvAvailProp.MoveFirst()
            Call EnableDisableBtn()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub RemoveProperty(ByVal intRemoveMode As Int16)
        ' Mode 0 returns the selected assigned rows to the available grid. Any other value clears
        ' the assigned table and reloads the whole property list from the database. The locals
        ' declared here shadow the class fields of the same names.
        Try
            Dim intLoop As Integer
            Dim intPropSelectRows() As Integer
            Dim intCount As Integer
            If intRemoveMode = 0 Then
                If gvAssgProp.SelectedRowsCount > 0 Then
                    intPropSelectRows = gvAssgProp.GetSelectedRows()
                    For intLoop = 0 To gvAssgProp.SelectedRowsCount - 1
                        ' AddNewRow focuses the new row, so each SetRowCellValue below writes into
                        ' it through FocusedRowHandle. Only ID, name, description and type go
                        ' back, so the required flag and default value are dropped.
                        gvAvailProp.AddNewRow()
                        gvAvailProp.SetRowCellValue(gvAvailProp.FocusedRowHandle, _
                                       "PROPERTYID", gvAssgProp.GetRowCellValue(intPropSelectRows(intLoop), gvAssgProp.Columns("PROPERTYID")))
                        gvAvailProp.SetRowCellValue(gvAvailProp.FocusedRowHandle, _
                                       "PROPERTYNAME", gvAssgProp.GetRowCellValue(intPropSelectRows(intLoop), gvAssgProp.Columns("PROPERTY NAME")))
                        gvAvailProp.SetRowCellValue(gvAvailProp.FocusedRowHandle, _
                                       "PROPERTYDESC", gvAssgProp.GetRowCellValue(intPropSelectRows(intLoop), gvAssgProp.Columns("DESCRIPTION")))
                        gvAvailProp.SetRowCellValue(gvAvailProp.FocusedRowHandle, _
                                       "DATATYPE", gvAssgProp.GetRowCellValue(intPropSelectRows(intLoop), gvAssgProp.Columns("DATA TYPE")))

                    Next
                    ' Deletes from last to first, for the same handle-shifting reason as in
                    ' AddProperty.
                    For intCount = intPropSelectRows.Length - 1 To 0 Step -1
                        gvAssgProp.DeleteRow(intPropSelectRows(intCount))
                    Next

                    dtProp.AcceptChanges()

                    gvAssgProp.RefreshData()

                End If

            Else
                If gvAssgProp.RowCount > 0 Then
                    ' Clearing the table removes every assigned row at once. The available list is
                    ' then rebuilt from PROPERTIES instead of being copied back row by row.
                    dtProp.Rows.Clear()

                    gvAssgProp.RefreshData()

                    dtProp.AcceptChanges()
                    dsProperty = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE FROM PROPERTIES")
                    gdAvailProp.DataSource = dsProperty.Tables(0)

                End If
                gvAvailProp.RefreshData()
                gvAssgProp.RefreshData()
                gvAvailProp.MoveFirst()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally

        End Try

    End Sub

    Private Sub cmdRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        Try
            ' Clears the assigned list and reloads all properties, then updates the button states.
            RemoveProperty(1)
            Call EnableDisableBtn()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Validation, saving and closing all happen in Save_Data.
        Save_Data()
    End Sub

    Private Sub Save_Data()
        ' Validates the name, then sends the assigned rows to ADDPROFILE in add mode or
        ' UPDATEPROFILE in edit mode. Each per-row list is built in grid order as a ♠-separated
        ' string ending in ♠. For example, with properties P1, P2 and P3 the ID string is
        ' "P1♠P2♠P3♠" and the sequence string is "1♠2♠3♠".
        Dim arrField As ArrayList
        Dim arrValue As ArrayList
        Dim blnDefaultFound As Boolean
        Try

            ' A blank or space-only name stops the save with message A12 and returns focus to the
            ' name box.
            If txtProfile.Text.Trim = "" Then
                XtraMessageBox.Show(Message("A12"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtProfile.Focus()
                Exit Sub
            End If

            Dim strPropId As String
            Dim strPropVal As String
            Dim strPropReq As String
            Dim strPropSeq As String
            Dim strDelProp As String
            Dim strPronNew As String


            ' In add mode the ID sent is "-1", and the name must not match any existing profile in
            ' a case-insensitive comparison.
            If Me.intSaveMode = 0 Then
                strProfID = "-1"
                If ValidateName() Then
                    Exit Sub
                End If
                ' A profile needs at least one assigned property. Otherwise message A13 is shown
                ' and nothing is saved.
                If gvAssgProp.RowCount > 0 Then
                    ' The parameter names line up position by position with the values added to
                    ' arrValue below.
                    arrField = New ArrayList
                    arrField.Add("PFID")
                    arrField.Add("PFNAME")
                    arrField.Add("PFDESC")
                    arrField.Add("PRID")
                    arrField.Add("PRVAL")
                    arrField.Add("PRREQ")
                    arrField.Add("PRSEQ")

                    arrValue = New ArrayList
                    arrValue.Add(Me.strProfID)
                    arrValue.Add(Trim(txtProfile.Text))
                    arrValue.Add(Trim(txtDescr.Text))

                    For intLoop = 0 To gvAssgProp.RowCount - 1
                        ' The first row starts each string and every later row appends a ♠ and its
                        ' value, so each list has one entry per assigned row in display order.
                        If intLoop = 0 Then
                            strPropSeq = (intLoop + 1).ToString
                            strPropId = (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID"))).ToString
                            ' Non-date defaults are sent as trimmed text; a blank date default is
                            ' sent as an empty entry.
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DATA TYPE"))).ToString.ToUpper(Cl_En) <> "DATE" Then
                                strPropVal = Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString)
                            Else
                                If Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString) = "" Then
                                    strPropVal = ""
                                Else
                                    Dim strDay As String
                                    Dim strMonth As String
                                    Dim strYear As String
                                    Dim strDt As Date = New Date
                                    ' Date defaults are parsed again with CDate and rewritten as
                                    ' month/day/year with the month and day padded to two digits.
                                    ' For example, month 3 and day 7 give "03/07/" followed by the
                                    ' year.
                                    strDt = CDate(Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString))
                                    strMonth = (strDt.Month).ToString
                                    strYear = (strDt.Year).ToString
                                    strDay = (strDt.Day).ToString
                                    If (strDt.Month) < 10 Then
                                        strMonth = "0" & CStr(strDt.Month)
                                    End If
                                    If (strDt.Day) < 10 Then
                                        strDay = "0" & CStr(strDt.Day)
                                    End If
                                    strPropVal = strMonth & "/" & strDay & "/" & strYear
                                End If

                            End If
                            ' The Boolean cell's text is "True" only when it is checked, so both
                            ' unchecked and DBNull send "0".
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("REQUIRED FIELD"))).ToString = "True" Then
                                strPropReq = "1"
                            Else
                                strPropReq = "0"
                            End If
                        Else
                            ' Follows the same per-row rules as the first row, with the ♠
                            ' separator in front of each value.
                            strPropSeq += "♠" & (intLoop + 1).ToString
                            strPropId += "♠" & (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID"))).ToString
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DATA TYPE"))).ToString.ToUpper(Cl_En) <> "DATE" Then
                                strPropVal += "♠" & Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString)
                            Else
                                If Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString) = "" Then
                                    strPropVal += "♠"
                                Else
                                    Dim strDay As String
                                    Dim strMonth As String
                                    Dim strYear As String
                                    Dim strDt As Date = New Date
                                    strDt = CDate(Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString))
                                    strMonth = (strDt.Month).ToString
                                    strYear = (strDt.Year).ToString
                                    strDay = (strDt.Day).ToString
                                    If (strDt.Month) < 10 Then
                                        strMonth = "0" & CStr(strDt.Month)
                                    End If
                                    If (strDt.Day) < 10 Then
                                        strDay = "0" & CStr(strDt.Day)
                                    End If
                                    strPropVal += "♠" & strMonth & "/" & strDay & "/" & strYear
                                End If

                            End If
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("REQUIRED FIELD"))).ToString = "True" Then
                                strPropReq += "♠1"
                            Else
                                strPropReq += "♠0"
                            End If

                        End If
                    Next

                    ' The trailing separator ends the last entry of each list.
                    strPropId += "♠"
                    strPropVal += "♠"
                    strPropReq += "♠"
                    strPropSeq += "♠"
                    arrValue.Add(strPropId)
                    arrValue.Add(strPropVal)
                    arrValue.Add(strPropReq)
                    arrValue.Add(strPropSeq)

                    objDB.storeProcedureNonQuery("ADDPROFILE", arrField, arrValue)
                    ' Stored only after the procedure call returns; if the call throws, the Catch
                    ' block runs and the name stays unset.
                    STRPROFNM_final = Trim(txtProfile.Text)
                    Call XtraMessageBox.Show(Message("PP10"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.DialogResult = DialogResult.OK

                Else
                    XtraMessageBox.Show(Message("A13"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                Dim intCount As Integer
                If gvAssgProp.RowCount > 0 Then
                    ' The profile's own ID is excluded, so keeping its current name passes the
                    ' duplicate check.
                    If ValidateName(Me.strProfID) Then
                        Exit Sub
                    End If
                    ' Switches to the wait cursor. Each path after this point, including the
                    ' declined-removal exit and the Catch block, restores the default cursor with
                    ' MainModule.DefaultCursorSB.
                    MainModule.WaitCursor()
                    arrNew.Clear()
                    arrAdd.Clear()
                    arrRmv.Clear()
                    For intCount = 0 To gvAssgProp.RowCount - 1
                        arrNew.Add(gvAssgProp.GetRowCellValue(intCount, gvAssgProp.Columns("PROPERTYID")))
                    Next
                    ' Both lists are sorted so that BinarySearch can test membership. For example,
                    ' old {A,B,C} and new {B,C,D} give arrAdd {D} and arrRmv {A}.
                    arrOld.Sort()
                    arrNew.Sort()
                    Dim intCheckindex As Integer
                    For intCheckindex = 0 To arrNew.Count - 1
                        If arrOld.BinarySearch(arrNew(intCheckindex)) < 0 Then
                            arrAdd.Add(arrNew(intCheckindex))
                        End If
                    Next
                    For intCheckindex = 0 To arrOld.Count - 1
                        If arrNew.BinarySearch(arrOld(intCheckindex)) < 0 Then
                            arrRmv.Add(arrOld(intCheckindex))
                        End If
                    Next
                    ' Removing properties needs confirmation through message A266. Answering No
                    ' abandons the save and leaves the dialog open with the grids unchanged.
                    If arrRmv.Count > 0 Then
                        If XtraMessageBox.Show(Message("A266"), strDVTitleServer, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                            arrRmv.Clear()
                            arrAdd.Clear()
                            MainModule.DefaultCursorSB()
                            Exit Sub
                        End If
                    End If

                    Dim dsProp As New DataSet
                    arrField = New ArrayList
                    arrField.Add("PFID")
                    arrField.Add("PFNAME")
                    arrField.Add("PFDESC")
                    ' The PRN entries describe the full new assigned list. BLNFLUP carries the
                    ' user's answer to message A243, and PRDID lists the removed IDs.
                    arrField.Add("PRNID")
                    arrField.Add("PRNVAL")
                    arrField.Add("PRNREQ")
                    arrField.Add("PRNSEQ")
                    arrField.Add("PRNNEW")
                    arrField.Add("BLNFLUP")
                    arrField.Add("PRDID")
                    arrValue = New ArrayList
                    arrValue.Add(Me.strProfID)
                    arrValue.Add(Trim(txtProfile.Text))
                    arrValue.Add(Trim(txtDescr.Text))
                    For intLoop = 0 To gvAssgProp.RowCount - 1
                        If intLoop = 0 Then
                            strPropSeq = (intLoop + 1).ToString
                            strPropId = (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID"))).ToString
                            ' PRNNEW marks each row with 1 when its ID was added during this edit
                            ' and 0 when it was already assigned.
                            If arrAdd.Contains(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID")).ToString) Then
                                strPronNew = "1"
                            Else
                                strPronNew = "0"
                            End If
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DATA TYPE"))).ToString.ToUpper(Cl_En) <> "DATE" Then
                                strPropVal = Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString)
                            Else
                                If Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString) = "" Then
                                    strPropVal = ""
                                Else
                                    Dim strDay As String
                                    Dim strMonth As String
                                    Dim strYear As String
                                    Dim strDt As Date = New Date
                                    strDt = CDate(Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString))
                                    strMonth = (strDt.Month).ToString
                                    strYear = (strDt.Year).ToString
                                    strDay = (strDt.Day).ToString
                                    If (strDt.Month) < 10 Then
                                        strMonth = "0" & CStr(strDt.Month)
                                    End If
                                    If (strDt.Day) < 10 Then
                                        strDay = "0" & CStr(strDt.Day)
                                    End If
                                    strPropVal = strMonth & "/" & strDay & "/" & strYear
                                End If

                            End If
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("REQUIRED FIELD"))).ToString = "True" Then
                                strPropReq = "1"
                            Else
                                strPropReq = "0"
                            End If
                        Else
                            strPropSeq += "♠" & (intLoop + 1).ToString
                            strPropId += "♠" & (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID"))).ToString
                            If arrAdd.Contains(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("PROPERTYID")).ToString) Then
                                strPronNew += "♠1"
                            Else
                                strPronNew += "♠0"
                            End If
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DATA TYPE"))).ToString.ToUpper(Cl_En) <> "DATE" Then
                                strPropVal += "♠" & Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString)
                            Else
                                If Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString) = "" Then
                                    strPropVal = strPropVal & "♠"
                                Else
                                    Dim strDay As String
                                    Dim strMonth As String
                                    Dim strYear As String
                                    Dim strDt As Date = New Date
                                    strDt = CDate(Trim(gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("DEFAULT VALUE")).ToString))
                                    strMonth = (strDt.Month).ToString
                                    strYear = (strDt.Year).ToString
                                    strDay = (strDt.Day).ToString
                                    If (strDt.Month) < 10 Then
                                        strMonth = "0" & CStr(strDt.Month)
                                    End If
                                    If (strDt.Day) < 10 Then
                                        strDay = "0" & CStr(strDt.Day)
                                    End If
                                    strPropVal += "♠" & strMonth & "/" & strDay & "/" & strYear
                                End If

                            End If
                            If (gvAssgProp.GetRowCellValue(intLoop, gvAssgProp.Columns("REQUIRED FIELD"))).ToString = "True" Then
                                strPropReq += "♠1"
                            Else
                                strPropReq += "♠0"
                            End If
                        End If
                    Next
                    If strPropVal Is Nothing Then
                        strPropVal = ""
                    End If
                    strPropId += "♠"
                    strPropVal += "♠"
                    strPropReq += "♠"
                    strPropSeq += "♠"
                    strPronNew += "♠"
                    arrValue.Add(strPropId)
                    arrValue.Add(strPropVal)
                    arrValue.Add(strPropReq)
                    arrValue.Add(strPropSeq)
                    arrValue.Add(strPronNew)
                    ' Message A243 is shown only when at least one newly added property has a
                    ' non-blank default. Untouched new rows hold a single space, which trims to
                    ' blank, so they do not trigger the question. BLNFLUP is 1 only when the user
                    ' answers Yes.
                    If arrAdd.Count > 0 Then
                        For Each strAddID As String In arrAdd
                            ' A LINQ query over dtProp finds the row for the added ID. The first
                            ' non-blank default found ends both loops.
                            Dim dr = From r In Me.dtProp Where r("PROPERTYID") = strAddID Select r
                            For Each rowProp As DataRow In dr
                                If rowProp("DEFAULT VALUE").ToString.Trim <> "" Then
                                    blnDefaultFound = True
                                    Exit For
                                End If
                            Next
                            If blnDefaultFound Then
                                Exit For
                            End If
                        Next
                        If blnDefaultFound Then
                            If XtraMessageBox.Show(Message("A243"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                arrValue.Add(1)
                            Else
                                arrValue.Add(0)
                            End If
                        Else
                            arrValue.Add(0)
                        End If
                    Else
                        arrValue.Add(0)
                    End If

                    ' Removed IDs are joined with ♠; when nothing was removed, the value sent is
                    ' just "♠".
                    If arrRmv.Count > 0 Then
                        For intCount = 0 To arrRmv.Count - 1
                            If intCount = 0 Then
                                strDelProp = arrRmv(intCount)
                            Else
                                strDelProp = strDelProp & "♠" & arrRmv(intCount)
                            End If

                        Next
                    Else
                        strDelProp = ""
                    End If
                    strDelProp += "♠"
                    arrValue.Add(strDelProp)
                    objDB.storeProcedureNonQuery("UPDATEPROFILE", arrField, arrValue)
                    STRPROFNM_final = Trim(txtProfile.Text)
                    Me.DialogResult = DialogResult.OK
                    MainModule.DefaultCursorSB()
                Else
                    XtraMessageBox.Show(Message("A13"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' Logs the error. When show_error is off, the user still sees the short message.
            ' MemoryRefresh and the cursor reset run on every failure, and Exit Sub keeps the
            ' dialog open.
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
            objDB.MemoryRefresh()
            MainModule.DefaultCursorSB()
            If show_error = False Then
                XtraMessageBox.Show(ex.Message, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Exit Sub
        Finally
            ' The Finally block runs on every exit, including the early Exit Sub paths.
            arrValue = Nothing
            arrField = Nothing
        End Try

        ' Reached only when the Try block finishes. Every Exit Sub above
        ' skips it, so a blank name, a duplicate name, an empty property list, a declined
        ' removal or a failed save leave the dialog open for correction.
        Me.Close()

    End Sub

    Private Function ValidateName(Optional ByVal strID As String = "") As Boolean
        ' Returns True and shows message A26 when another profile already uses this name, compared
        ' in upper case after trimming. When strID is given, that profile's own row is ignored.
        ' Any scalar result other than the text "-1" counts as a match. If the query throws, the
        ' error is logged and the function returns False, so the save goes on.
        Try
            Dim strResult As String

            If strID = "" Then
                strResult = CStr(objDB.cmdExecuteScalar("SELECT PROFILENAME FROM PROFILE WHERE UPPER(PROFILENAME) = " & _
                                                        "'" & Replace(UCase(Trim(txtProfile.Text)), "'", "''") & "'", False))

            Else
                strResult = CStr(objDB.cmdExecuteScalar("SELECT PROFILENAME FROM PROFILE WHERE UPPER(PROFILENAME) = " & _
                                                        "'" & Replace(UCase(Trim(txtProfile.Text)), "'", "''") & _
                                                        "' AND PROFILEID <> '" & Replace(strID, "'", "''") & "'", False))
            End If
            If strResult <> CStr(-1) Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A26"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtProfile.Focus()
                Return True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function

    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        ' Moves the single selected assigned row up by taking the row above it out of dtProp and
        ' reinserting it below. With rows A, B, C and B focused (handle 1), A is copied and
        ' removed, leaving B, C. The copy is inserted at index 1, giving B, A, C, and focus moves
        ' to handle 0, still on B.
        Dim intFocusedRowHandle As Integer
        Try
            If gvAssgProp.SelectedRowsCount = 1 Then
                ' Multi-select is switched off so that the moved row stays the only selection;
                ' gvAssgProp_GotFocus turns it back on.
                gvAssgProp.OptionsSelection.MultiSelect = False
                intFocusedRowHandle = gvAssgProp.FocusedRowHandle
                ' The top row cannot move further up.
                If intFocusedRowHandle = 0 Then Return
                strPropID = (gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("PROPERTYID")))
                strPropName = (gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("PROPERTY NAME")))
                If Not gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("DESCRIPTION")) Is System.DBNull.Value Then
                    strDesc = (gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("DESCRIPTION")))
                Else
                    strDesc = ""
                End If
                strType = (gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("DATA TYPE")))
                ' Convert.ToString turns a DBNull flag into "", which is written back as DBNull.
                ' The text "True" or "False" is parsed back into the Boolean column.
                strField = Convert.ToString(gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("REQUIRED FIELD")))
                If Not gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("DEFAULT VALUE")) Is System.DBNull.Value Then
                    strValue = (gvAssgProp.GetRowCellValue(intFocusedRowHandle - 1, gvAssgProp.Columns("DEFAULT VALUE")))
                Else
                    strValue = ""
                End If
                drowProp = dtProp.NewRow
                drowProp(0) = strPropID
                drowProp(1) = strPropName
                drowProp(2) = strDesc
                drowProp(3) = strType
                drowProp(4) = If(strField = "", CObj(DBNull.Value), strField)
                drowProp(5) = strValue
                ' Grid handles are used directly as dtProp indexes. This holds because sorting is
                ' disabled on the assigned grid's visible columns.
                dtProp.Rows.RemoveAt(intFocusedRowHandle - 1)
                ' AcceptChanges after each step keeps the table's rows in the Unchanged state.
                dtProp.AcceptChanges()
                dtProp.Rows.InsertAt(drowProp, intFocusedRowHandle)
                dtProp.AcceptChanges()
                gvAssgProp.RefreshData()
                gvAssgProp.FocusedRowHandle = intFocusedRowHandle - 1
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        ' Moves the focused row down by removing it and reinserting its copy one index lower. With
        ' rows A, B, C and B focused, B is removed, leaving A, C. It is then inserted at index 2,
        ' giving A, C, B, and focus follows it to handle 2.
        Dim intFocusedRowHandle As Int16
        Try
            If gvAssgProp.SelectedRowsCount = 1 Then
                gvAssgProp.OptionsSelection.MultiSelect = False
                intFocusedRowHandle = gvAssgProp.FocusedRowHandle
                ' The last row cannot move further down.
                If intFocusedRowHandle = gvAssgProp.RowCount - 1 Then Return
                strPropID = (gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("PROPERTYID")))
                strPropName = (gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("PROPERTY NAME")))
                If Not gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("DESCRIPTION")) Is System.DBNull.Value Then
                    strDesc = (gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("DESCRIPTION")))
                Else
                    strDesc = ""
                End If
                strType = (gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("DATA TYPE")))
                strField = Convert.ToString(gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("REQUIRED FIELD")))
                If Not gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("DEFAULT VALUE")) Is System.DBNull.Value Then
                    strValue = (gvAssgProp.GetRowCellValue(intFocusedRowHandle, gvAssgProp.Columns("DEFAULT VALUE"))).ToString
                Else
                    strValue = ""
                End If
                drowProp = dtProp.NewRow
                drowProp(0) = strPropID
                drowProp(1) = strPropName
                drowProp(2) = strDesc
                drowProp(3) = strType
                drowProp(4) = If(strField = "", CObj(DBNull.Value), strField)
                drowProp(5) = strValue
                dtProp.Rows.RemoveAt(intFocusedRowHandle)
                dtProp.AcceptChanges()
                dtProp.Rows.InsertAt(drowProp, intFocusedRowHandle + 1)
                dtProp.AcceptChanges()
                gvAssgProp.RefreshData()
                gvAssgProp.FocusedRowHandle = intFocusedRowHandle + 1
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub gvAssgProp_CellValueChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvAssgProp.CellValueChanged
        ' For a date default (blnhandle is set by gvAssgProp_CustomRowCellEdit), keeps only the
        ' text before the first space, dropping any time part the value's text carries. blnhandle
        ' is cleared before SetRowCellValue because that call raises this event again, and the
        ' second pass must skip the trimming.
        Try
            Dim strSign As String
            If Me.gvAssgProp.FocusedColumn Is Me.gvAssgProp.Columns("DEFAULT VALUE") AndAlso blnhandle Then
                If Not IsDBNull(Me.gvAssgProp.GetRowCellValue(intRowhndl, "DEFAULT VALUE")) Then
                    strSign = Me.gvAssgProp.GetRowCellValue(intRowhndl, "DEFAULT VALUE")
                    Dim splString() As String = New String(2) {}
                    If strSign <> Nothing Then
                        splString = strSign.Split(" ")
                        blnhandle = False
                        Me.gvAssgProp.SetRowCellValue(intRowhndl, "DEFAULT VALUE", splString(0))
                    End If
                    blnhandle = False
                End If
                blnhandle = False
            End If
            Me.gdAssgProp.Refresh()
            ' Runs after any cell change in the assigned grid, using that row's default value.
            ' When CheckPropertyValue returns True, the default is blanked and message A11 is
            ' shown.
            If CheckPropertyValue((Me.gvAssgProp.GetRowCellValue(e.RowHandle, "DEFAULT VALUE")).ToString) Then
                Me.gvAssgProp.SetRowCellValue(e.RowHandle, "DEFAULT VALUE", "")
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A11"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub gvAssgProp_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvAssgProp.CustomRowCellEdit
        ' Chooses the default-value editor from the row's DATA TYPE: a date editor for DATE, an
        ' integer spin editor for NUMERIC, and for STATIC a drop-down limited to the values stored
        ' for that property. Other types keep the grid's plain text editor.
        Try
            Dim intCount As Integer
            Dim dataArray As DataTable
            If e.Column.FieldName = "DEFAULT VALUE" Then
                If gvAssgProp.GetRowCellValue(e.RowHandle, gvAssgProp.Columns("DATA TYPE")).ToString.ToUpper(Cl_En) = "DATE" Then
                    rpiDate = New RepositoryItemDateEdit            'Defining the repositoryItemDateTime
                    ' Records which row holds the date editor, so gvAssgProp_CellValueChanged can
                    ' trim that row's value.
                    intRowhndl = e.RowHandle
                    blnhandle = True
                    ' Mask "d" is the short-date pattern of the current culture.
                    rpiDate.Mask.EditMask = "d"
                    e.RepositoryItem = rpiDate
                ElseIf gvAssgProp.GetRowCellValue(e.RowHandle, gvAssgProp.Columns("DATA TYPE")).ToString.ToUpper(Cl_En) = "NUMERIC" Then
                    rpiSpnNum = New RepositoryItemSpinEdit
                    e.RepositoryItem = rpiSpnNum
                    rpiSpnNum.IsFloatValue = False
                ElseIf gvAssgProp.GetRowCellValue(e.RowHandle, gvAssgProp.Columns("DATA TYPE")).ToString.ToUpper(Cl_En) = "STATIC" Then
                    rpiCombo1 = New RepositoryItemComboBox
                    rpiCombo1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                    rpiCombo1.AllowNullInput = DevExpress.Utils.DefaultBoolean.True
                    ' The property ID comes from column 0 (PROPERTYID). The lookup runs each time
                    ' the event is raised for a STATIC row.
                    dataArray = objDB.cmdDataTable("SELECT PROPERTYVALUE FROM PROPERTYVALUE WHERE PROPERTYID ='" & Replace(Convert.ToString(gvAssgProp.GetRowCellValue(e.RowHandle, gvAssgProp.Columns(0))), "'", "''") & "'")
                    For intCount = 0 To dataArray.Rows.Count - 1
                        rpiCombo1.Items.Add(dataArray.Rows(intCount)("PROPERTYVALUE"))
                    Next
                    ' The empty item lets the user clear a chosen value, since typing is disabled.
                    rpiCombo1.Items.Add("")
                    e.RepositoryItem = rpiCombo1
                    dataArray.Dispose()
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub gvAssgProp_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvAssgProp.GotFocus
        ' Restores the multi-selection that cmdUp_Click and cmdDown_Click switch off.
        Me.gvAssgProp.OptionsSelection.MultiSelect = True
    End Sub

    Private Sub EnableDisableBtn()
        ' The add buttons depend on whether the available grid has rows, and the remove and move
        ' buttons on whether the assigned grid has rows. Call this after any change to either
        ' grid.
        Try
            If gvAvailProp.RowCount = 0 Then
                cmdAdd.Enabled = False
                cmdAddAll.Enabled = False
            Else
                cmdAdd.Enabled = True
                cmdAddAll.Enabled = True
            End If
            If gvAssgProp.RowCount = 0 Then
                cmdRemove.Enabled = False
                cmdRemoveAll.Enabled = False
                cmdUp.Enabled = False
                cmdDown.Enabled = False
            Else
                cmdRemove.Enabled = True
                cmdRemoveAll.Enabled = True
                cmdUp.Enabled = True
                cmdDown.Enabled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub chkreqfield_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkreqfield.CheckedChanged
        ' Flips the REQUIRED FIELD cell of the focused row directly and commits the change, so the
        ' stored Boolean matches the check box.
        Try
            If Me.gvAssgProp.GetRowCellValue(gvAssgProp.FocusedRowHandle, Me.gvAssgProp.Columns("REQUIRED FIELD")) = False Then
                gvAssgProp.SetRowCellValue(gvAssgProp.FocusedRowHandle, gvAssgProp.Columns("REQUIRED FIELD"), True)
            Else
                gvAssgProp.SetRowCellValue(gvAssgProp.FocusedRowHandle, gvAssgProp.Columns("REQUIRED FIELD"), False)
            End If
            dtProp.AcceptChanges()
            gvAssgProp.RefreshData()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub gvAssgProp_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvAssgProp.CustomColumnDisplayText
        ' Shows date defaults with ToShortDateString. Blank or DBNull date cells, non-date rows
        ' and all other columns keep their normal text. The value is parsed with CDate, so a
        ' stored date must be readable in the current culture.
        Try
            If e.Column Is gvAssgProp.Columns("DEFAULT VALUE") Then
                Dim aDate As Date = New Date
                If gvAssgProp.GetRowCellValue(e.RowHandle, gvAssgProp.Columns("DATA TYPE")).ToString.ToUpper(Cl_En) = "DATE" Then
                    If IsDBNull(gvAssgProp.GetRowCellValue(e.RowHandle, e.Column)) = False Then
                        If gvAssgProp.GetRowCellValue(e.RowHandle, e.Column).trim <> "" Then
                            aDate = CDate(gvAssgProp.GetRowCellValue(e.RowHandle, e.Column))
                        Else
                            Exit Sub
                        End If
                        e.DisplayText = aDate.ToShortDateString
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub cmdCreateProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateProfile.Click
        ' Opens frmAddProperties. On OK, the available list is reloaded from PROPERTIES without
        ' any property that is already assigned, and the new property is found by name and
        ' selected.
        Try
            Dim dlgAddPropertt As New frmAddProperties
            Dim strPropID As String
            dlgAddPropertt.Text = (strDVTitleClient & " - " & My.Resources.Title_CreateIndexes)
            If dlgAddPropertt.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' strPropFinal is matched against PROPERTYNAME below, not against PROPERTYID.
                strPropID = dlgAddPropertt.strPropFinal
                dsProperty = New DataSet
                dsProperty = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE FROM PROPERTIES")
                Dim rows() As DataRow    'declare an array to hold the returned rows

                For Each drow As DataRow In DirectCast(gdAssgProp.DataSource, DataTable).Rows
                    Dim strID As String = CType(drow("PROPERTYID"), String)
                    ' A DataTable Select filter finds rows with this ID, and only the first match
                    ' is removed.
                    rows = dsProperty.Tables(0).Select("PROPERTYID='" & strID & "'")
                    If rows.Count > 0 Then
                        dsProperty.Tables(0).Rows.Remove(rows(0))
                        dsProperty.AcceptChanges()
                    End If
                Next

                gdAvailProp.DataSource = dsProperty.Tables(0)
                gvAvailProp.RefreshData()
                ' Set even if the profile itself is never saved.
                PropAdded = True
                gvAvailProp.FocusedRowHandle = gvAvailProp.LocateByValue("PROPERTYNAME", strPropID)
                gvAvailProp.ClearSelection()
                gvAvailProp.SelectRow(gvAvailProp.FocusedRowHandle)

            End If
            ' The dialog is disposed whether or not OK was chosen.
            dlgAddPropertt.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

#End Region

End Class
