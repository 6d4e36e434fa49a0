' Runs a two-step wizard that creates or edits one watch folder record. Step one takes the name,
' source folder, options and destination; Next validates them and opens step two, where index
' properties with values and assigned users or groups are chosen. Finish checks again, turns a
' mapped drive letter into a UNC path through WNetGetConnection, packs every setting into parallel
' field and value lists and saves them through the NEWWATCHFOLDER stored procedure inside a
' transaction. Shared state lives in dsUser (available and assigned users and groups), dsProperty
' (chosen properties) and dslkp (cached value lists per property id). Load must build these before
' any other handler touches them.
Imports DVCommon.ModMain
Imports System.Text
Imports DevExpress.XtraEditors

Public Class frmWatchFolderWizard
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Empty for a new watch folder and set to the record's id for an edit. It drives the data load
    ''' in Load, the self-exclusion in the duplicate-name query, the WFID parameter and the service
    ''' restart after saving.
    ''' </summary>
    Private strwfid As String
    ''' <summary>
    ''' Holds the single PROPERTY table that feeds the property grid. SetPropertyGrid creates it,
    ''' btnAdd merges rows into it and btnFinish reads it back through gvProperty.
    ''' </summary>
    Private dsProperty As DataSet
    ''' <summary>
    ''' Holds the USER, GROUPMASTER and ASSUSER tables. Entries move between the available lists and
    ''' the assigned list by adding a row to one table and deleting it from the other.
    ''' </summary>
    Private dsUser As DataSet
    Private blnClickUser As Boolean
    ''' <summary>
    ''' Caches one lookup table per property id, named by that id. It is filled on the first TEXT
    ''' edit of a property and reused afterwards, so values typed into the lookup stay offered for
    ''' the rest of the form's life.
    ''' </summary>
    Private dslkp As New DataSet
    ''' <summary>
    ''' Sent as LASTMODIFYDATE when an existing watch folder is saved without a path change; a
    ''' default (Nothing) date is sent as DBNull instead.
    ''' </summary>
    Private dtLastModfyDate As Date
    ''' <summary>
    ''' Set by btnBrowse when the newly picked folder differs, ignoring case, from the text already
    ''' in the path box; when true, an edit saves LASTMODIFYDATE as DBNull.
    ''' </summary>
    Dim blneditpath As Boolean = False
    Dim rpiCmbt As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Dim rpiCmbs As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    ''' <summary>
    ''' Replaced with a new lookup editor on every edit of a TEXT property cell.
    ''' </summary>
    Friend WithEvents rpilookupedit As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    ''' <summary>
    ''' Vault picker dialog used by cmdBrowse to choose the destination location; a new instance is
    ''' made on each click.
    ''' </summary>
    Private WithEvents frmOV As OpenVault.frmOpenvault
    ''' <summary>
    ''' One date editor instance shared by every DATE cell; it is reconfigured with the same
    ''' settings each time such a cell is edited.
    ''' </summary>
    Dim dte As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Opens the wizard in edit mode for the given watch folder id; the parameterless constructor
    ''' leaves strwfid empty, which means create mode.
    ''' </summary>
    Public Sub New(ByVal strwfid1 As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        strwfid = strwfid1
    End Sub

#Region "CheckSmartentry"
    ''' <summary>
    ''' Result codes of WNetGetConnection; UNCPath compares its return value against them.
    ''' </summary>
    Const ERROR_BAD_DEVICE As Long = 1200&
    Const ERROR_CONNECTION_UNAVAIL As Long = 1201&
    Const ERROR_EXTENDED_ERROR As Long = 1208&
    Const ERROR_MORE_DATA As Integer = 234
    Const ERROR_NOT_SUPPORTED As Long = 50&
    Const ERROR_NO_NET_OR_BAD_PATH As Long = 1203&
    Const ERROR_NO_NETWORK As Long = 1222&
    Const ERROR_NOT_CONNECTED As Long = 2250&
    Const NO_ERROR As Integer = 0
    ''' <summary>
    ''' ANSI entry point that takes a local device name such as "Z:" and writes the remote name it
    ''' is mapped to into the buffer; cbRemoteName passes in the buffer size and may come back
    ''' changed.
    ''' </summary>
    Private Declare Ansi Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByVal _
    lpszLocalName As String, _
    ByVal lpszRemoteName As StringBuilder, _
    ByRef cbRemoteName As Integer) As Integer


#End Region


    ''' <summary>
    ''' Validates step one and moves to step two only when every check passes; each failed check
    ''' shows a message and leaves the wizard on step one.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Dim wfpath As String
            Dim strtemp As String

            ' An empty path returns silently, with no message; the button is normally disabled in
            ' that case by Enable_DisablePREVNEXT.
            wfpath = txtwatchfolderpath.Text.Trim
            If wfpath = "" Then
                Exit Sub
            End If

            strtemp = txtName.Text.Trim.ToString
            ' The name is rejected if it contains any of the listed characters, including the
            ' double quote from Chr(34), or starts with a period. The message puts those
            ' characters in front of the resource text, and focus goes to the path box.
            If Checkstring(strtemp, "\/:*?<>|" & Chr(34)) OrElse txtName.Text.Trim.ToString.StartsWith(".") Then
                XtraMessageBox.Show("\/:*?<>|" & Chr(34) & Message("BR11"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtwatchfolderpath.Focus()
                Exit Sub
            End If


            ' The source folder must exist on disk right now; a path typed by hand is checked here
            ' and again in btnFinish.
            If Not IO.Directory.Exists(txtwatchfolderpath.Text.Trim) Then
                XtraMessageBox.Show(Message("WF3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtwatchfolderpath.Focus()
                Exit Sub
            End If
            'check destination folder selected or not
            If RbtnDestOpt.SelectedIndex = 0 Then
                ' Destination index 0 shows the allowed-users group on step two, and index 1 shows
                ' the owner group instead; index 1 also requires a chosen location.
                grpAllowed.Visible = True
                grpOwner.Visible = False
            Else
                If txtLocation.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("WF7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    grpAllowed.Visible = False
                    grpOwner.Visible = True
                End If
            End If

            ' A destination location that starts with "\\" is refused while the jobs service
            ' checked by getServiceLogon logs on as LocalSystem.
            If txtLocation.Text.ToString.StartsWith("\\") AndAlso getServiceLogon("MelranexJobs") = "LocalSystem" Then
                XtraMessageBox.Show(String.Format(Message("WF8"), vbCrLf, vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Tab index 1 is step two; focus goes to the add-property button so the user can start
            ' picking properties.
            tcWatchFolder.SelectedTabPageIndex = 1
            btnAdd.Select()
            btnAdd.Focus()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        Try
            tcWatchFolder.SelectedTabPageIndex = 0

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Next is enabled only when both the name and the path contain non-blank text; the two
    ''' EditValueChanged handlers call this on every change.
    ''' </summary>
    Private Sub Enable_DisablePREVNEXT()
        Try
            If txtName.Text.Trim = "" Or txtwatchfolderpath.Text.Trim = "" Then
                btnNext.Enabled = False
            Else
                btnNext.Enabled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Rejects a UNC path, or a drive whose type is "4", when the MelranexJobs service logs on as
    ''' LocalSystem, and clears the path box.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim FileBrowserDialog As New FolderBrowserDialog
        Dim drvtype As String
        Try
            Dim existingPath As String
            ' The current path is uppercased with the Cl_En culture so it can be compared with the
            ' new choice further down.
            existingPath = txtwatchfolderpath.Text.ToUpper(Cl_En)

            If FileBrowserDialog.ShowDialog = DialogResult.OK Then
                If FileBrowserDialog.SelectedPath Is Nothing Then Exit Sub
                'to check smartentry drive
                If FileBrowserDialog.SelectedPath.ToString.StartsWith("\\") Then
                    If getServiceLogon("MelranexJobs") = "LocalSystem" Then
                        XtraMessageBox.Show(String.Format(Message("WF10"), vbCrLf, vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtwatchfolderpath.Text = ""
                        Exit Sub
                    End If
                Else
                    ' Takes the first two characters of the chosen path as the drive, for example
                    ' "D:" from "D:\Scans", and asks for its type.
                    drvtype = GetDriveType(FileBrowserDialog.SelectedPath.ToString.Substring(0, 2))
                    If drvtype = "4" AndAlso getServiceLogon("MelranexJobs") = "LocalSystem" Then
                        XtraMessageBox.Show(String.Format(Message("WF10"), vbCrLf, vbCrLf), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtwatchfolderpath.Text = ""
                        Exit Sub
                    End If
                End If

                'use to store path 
                Dim selectedpath As String
                selectedpath = FileBrowserDialog.SelectedPath.ToString
                ' Example: the box holds "d:\scans" and the user picks "D:\Scans"; both become
                ' "D:\SCANS", so blneditpath stays false and the saved last-modify date is kept.
                If selectedpath.ToUpper(Cl_En) = existingPath Then
                    blneditpath = False
                Else
                    blneditpath = True
                End If


                txtwatchfolderpath.Text = FileBrowserDialog.SelectedPath
                txtwatchfolderpath.Text = FileBrowserDialog.SelectedPath
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        Finally
            ' Runs even after the Exit Sub branches above, so the dialog is disposed on every path
            ' out of the method.
            FileBrowserDialog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Both cancel buttons share this handler and close the form with a Cancel result.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnCancel2.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the property grid and the user and group lists before loading an existing record,
    ''' because filling that record relies on dsProperty and dsUser being ready.
    ''' </summary>
    Private Sub frmWatchFolderWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Text = strDVTitleServer
            SetPropertyGrid()
            FillUserGropup()
            tcWatchFolder.SelectedTabPage = tabStep1
            FillUsers()
            If strwfid <> "" Then
                ' In edit mode the stored settings are loaded; a record whose destination option
                ' is index 0 then has the option locked.
                FillWatchFolderData()
                'If Global/Local watchfolder is "Global Watchfolder" user not rights to change path
                If RbtnDestOpt.SelectedIndex = 0 Then
                    RbtnDestOpt.Enabled = False
                End If
            Else
                ' New watch folders default to including subfolders, and the location browse stays
                ' disabled because destination index 0 is the starting choice.
                chkIncludeSubFolder.CheckState = Windows.Forms.CheckState.Checked
                cmdBrowse.Enabled = False
            End If
            txtName.Focus()
            txtName.Select()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an untyped four-column table. PROPERTYID and DATATYPE are hidden but still read by
    ''' the cell editors and by btnFinish, and only PROPERTYVALUE can be edited.
    ''' </summary>
    Private Sub SetPropertyGrid()
        Try
            Dim dt As New DataTable
            dt.TableName = "PROPERTY"
            dt.Columns.Add("PROPERTYID")
            dt.Columns.Add("PROPERTYNAME")
            dt.Columns.Add("DATATYPE")
            dt.Columns.Add("PROPERTYVALUE")
            dsProperty = New DataSet
            dsProperty.Tables.Add(dt)
            grdProperty.DataSource = dsProperty.Tables(0)
            With gvProperty
                .Columns("PROPERTYID").Visible = False
                .Columns("DATATYPE").Visible = False
                .Columns("PROPERTYNAME").Caption = My.Resources.Cap_Index
                .Columns("PROPERTYVALUE").Caption = My.Resources.Cap_Index_Value
                .OptionsBehavior.Editable = True
                .Columns("PROPERTYNAME").OptionsColumn.AllowEdit = False
                .Columns("PROPERTYVALUE").OptionsColumn.AllowEdit = True
            End With
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a WHERE clause that excludes every property name already in the grid, so the picker
    ''' does not offer them again. Example: rows "Invoice" and "O'Neil" give " WHERE
    ''' UPPER(PROPERTYNAME) &lt;&gt; 'INVOICE' AND UPPER(PROPERTYNAME) &lt;&gt; 'O''NEIL'".
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim s As New frmPropertySelect
            Dim strquery As String = ""
            For i As Integer = 0 To gvProperty.RowCount - 1
                If gvProperty.GetRowCellValue(i, "PROPERTYNAME").ToString <> "" Then
                    If strquery = "" Then
                        strquery = " WHERE UPPER(PROPERTYNAME) <> '" & gvProperty.GetRowCellValue(i, "PROPERTYNAME").ToString.ToUpper.Replace("'", "''") & "'"
                    Else
                        strquery = strquery & " AND UPPER(PROPERTYNAME) <> '" & gvProperty.GetRowCellValue(i, "PROPERTYNAME").ToString.ToUpper.Replace("'", "''") & "'"
                    End If
                End If
            Next
            s.strQuery = strquery
            If s.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The picked rows are read from dsProp through the frmPropertySelect class rather
                ' than through the instance s. Because the target table has no primary key, Merge
                ' appends them instead of matching existing rows.
                dsProperty.Tables(0).Merge(frmPropertySelect.dsProp.Tables(0))
                grdProperty.DataSource = dsProperty.Tables(0)
            End If
            s.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the table row behind the focused grid row, so a sorted view removes the row shown.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            If gvProperty.SelectedRowsCount > 0 Then
                dsProperty.Tables(0).Rows.Remove(gvProperty.GetDataRow(gvProperty.FocusedRowHandle))
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Loads active, non-deleted users, leaving out user id UR0001, and all groups except GR0001,
    ''' each sorted by name, into dsUser for the two source lists.
    ''' </summary>
    Private Sub FillUserGropup()
        Dim strImgstype As String
        Dim Strpages As String
        Try
            strImgstype = "folderright"
            Strpages = ""
            dsUser = New DataSet
            objDB.cmdDataset("SELECT USERID,USERNAME FROM USERMASTER WHERE  DELFLAG='1' AND ACTIVE=1 AND USERID <>'UR0001' ORDER BY USERNAME", dsUser, "USER")
            ilbxUser.DataSource = dsUser.Tables("USER").DefaultView
            ilbxUser.DisplayMember = dsUser.Tables("USER").Columns(1).Caption
            ilbxUser.ValueMember = dsUser.Tables("USER").Columns(0).Caption
            If ilbxUser.ItemCount > 0 Then
                blnClickUser = True
            Else
                blnClickUser = False
            End If
            ' The ICON expression column is a constant, so every user row shows image 0 and every
            ' group row image 1; rows added back later by btnRemoveUser get the same value.
            dsUser.Tables("USER").Columns.Add("ICON", System.Type.GetType("System.String"), "0")
            ilbxUser.ImageIndexMember = "Icon"
            objDB.cmdDataset("SELECT GROUPID,GROUPNAME FROM GROUPMASTER WHERE GROUPID <> 'GR0001' ORDER BY GROUPNAME ", dsUser, "GROUPMASTER")
            ilbxGroup.DataSource = dsUser.Tables("GROUPMASTER").DefaultView
            ilbxGroup.DisplayMember = dsUser.Tables("GROUPMASTER").Columns(1).Caption
            ilbxGroup.ValueMember = dsUser.Tables("GROUPMASTER").Columns(0).Caption
            dsUser.Tables("GROUPMASTER").Columns.Add("ICON", System.Type.GetType("System.String"), "1")
            ilbxGroup.ImageIndexMember = "Icon"

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Records whether the group list has any items when it is clicked.
    ''' </summary>
    Private Sub ilbxGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ilbxGroup.Click
        Try
            If ilbxGroup.ItemCount > 0 Then
                blnClickUser = True
            Else
                blnClickUser = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Records whether the user list has any items when it gains focus.
    ''' </summary>
    Private Sub ilbxUser_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ilbxUser.GotFocus
        Try
            If ilbxUser.ItemCount > 0 Then
                blnClickUser = True
            Else
                blnClickUser = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If MainModule.Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected user or group from its source list into ASSUSER, tagging the row with
    ''' TYPE "USER" or "GROUP" so btnRemoveUser knows where to return it.
    ''' </summary>
    Private Sub btnAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUser.Click
        Try
            Dim dtAssuser As New DataTable
            Dim dtNewRow As DataRow

            ' ASSUSER is created on first use with USERID as its primary key, so the same id
            ' cannot be assigned twice; a duplicate add throws and is logged by the Catch.
            If dsUser.Tables.Contains("ASSUSER") = False Then
                dtAssuser.TableName = "ASSUSER"
                dtAssuser.Columns.Add("USERID")
                dtAssuser.Columns.Add("USERNAME")
                dtAssuser.Columns.Add("TYPE")
                Dim key(1) As DataColumn
                key(0) = dtAssuser.Columns(0)
                dtAssuser.PrimaryKey = key
                dsUser.Tables.Add(dtAssuser)
            End If
            ' Tab 0 of tabctrlUG holds users and tab 1 holds groups; the other list is left
            ' untouched.
            If tabctrlUG.SelectedTabPageIndex = 0 Then
                If Not ilbxUser.SelectedValue Is Nothing Then

                    dtNewRow = dsUser.Tables("ASSUSER").NewRow()
                    dtNewRow.Item(0) = ilbxUser.SelectedValue
                    dtNewRow.Item(1) = ilbxUser.Text
                    dtNewRow.Item(2) = "USER"
                    dsUser.Tables("ASSUSER").Rows.Add(dtNewRow)

                    ' Delete followed by AcceptChanges removes the row from the table for good, so
                    ' it disappears from the bound list and later row indexes shift down by one.
                    dsUser.Tables("USER").Rows(ilbxUser.SelectedIndex).Delete()
                    dsUser.Tables("USER").AcceptChanges()
                End If
            ElseIf tabctrlUG.SelectedTabPageIndex = 1 Then
                If Not ilbxGroup.SelectedValue Is Nothing Then
                    dtNewRow = dsUser.Tables("ASSUSER").NewRow()
                    dtNewRow.Item(0) = ilbxGroup.SelectedValue
                    dtNewRow.Item(1) = ilbxGroup.Text
                    dtNewRow.Item(2) = "GROUP"
                    dsUser.Tables("ASSUSER").Rows.Add(dtNewRow)
                    dsUser.Tables("GROUPMASTER").Rows(ilbxGroup.SelectedIndex).Delete()
                    dsUser.Tables("USER").AcceptChanges()
                    dsUser.Tables("GROUPMASTER").AcceptChanges()

                End If
            End If
            ' The assigned list is bound again after every add so that it shows the table once it
            ' has been created.
            lstAssignUser.DataSource = dsUser.Tables("ASSUSER").DefaultView
            lstAssignUser.DisplayMember = dsUser.Tables("ASSUSER").Columns(1).Caption
            lstAssignUser.ValueMember = dsUser.Tables("ASSUSER").Columns(0).Caption
            lstAssignUser.ImageIndexMember = "Icon"
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If MainModule.Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the assigned row by its primary key from the selected value and copies its id and name
    ''' back into the table named by TYPE. The returned row is appended at the end, not in name
    ''' order.
    ''' </summary>
    Private Sub btnRemoveUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveUser.Click
        Try
            If lstAssignUser.SelectedIndex >= 0 Then
                Dim dtNewRow As DataRow
                dtNewRow = dsUser.Tables("ASSUSER").NewRow()
                dtNewRow = dsUser.Tables("ASSUSER").Rows.Find(lstAssignUser.SelectedValue.ToString)
                If dtNewRow.Item("TYPE") = "USER" Then
                    Dim newitem As DataRow = dsUser.Tables("USER").NewRow()
                    newitem.Item(0) = dtNewRow.Item(0).ToString
                    newitem.Item(1) = dtNewRow.Item(1).ToString
                    dsUser.Tables("USER").Rows.Add(newitem)
                    ' Delete only marks the ASSUSER row as deleted, which hides it from the
                    ' default view bound to the assigned list.
                    dtNewRow.Delete()
                ElseIf dtNewRow.Item("TYPE") = "GROUP" Then
                    Dim newitem As DataRow = dsUser.Tables("GROUPMASTER").NewRow()
                    newitem.Item(0) = dtNewRow.Item(0).ToString
                    newitem.Item(1) = dtNewRow.Item(1).ToString
                    dsUser.Tables("GROUPMASTER").Rows.Add(newitem)
                    dtNewRow.Delete()
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If MainModule.Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows DATE property values as short dates; cells that are null or empty keep their default
    ''' text.
    ''' </summary>
    Private Sub gvProperty_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvProperty.CustomColumnDisplayText

        Try
            If e.Column Is gvProperty.Columns("PROPERTYVALUE") Then
                Dim ptype As String = gvProperty.GetRowCellValue(e.RowHandle, gvProperty.Columns("DATATYPE"))
                Dim dt As Date : dt = Nothing
                ' The DATATYPE column comes from the hidden grid column, and the comparison
                ' ignores case through Cl_En.
                If ptype.ToUpper(Cl_En) = "DATE" Then
                    If Not IsDBNull(gvProperty.GetRowCellValue(e.RowHandle, e.Column)) AndAlso gvProperty.GetRowCellValue(e.RowHandle, e.Column) <> "" Then
                        dt = gvProperty.GetRowCellValue(e.RowHandle, e.Column)
                    Else
                        Exit Sub
                    End If
                    e.DisplayText = FormatDateTime(e.Value, DateFormat.ShortDate)
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If MainModule.Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses an editor for a PROPERTYVALUE cell from the row's DATATYPE, read from column 2, and
    ''' PROPERTYID, read from column 0. The four type checks are separate Ifs, and a type matching
    ''' none of them keeps the grid's default editor.
    ''' </summary>
    Private Sub gvProperty_CustomRowCellEditForEditing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvProperty.CustomRowCellEditForEditing
        Dim PT, PID As String

        Try
            If e.Column Is gvProperty.Columns("PROPERTYVALUE") Then

                ' cell edit for property value in different datatyes 

                PID = gvProperty.GetRowCellValue(e.RowHandle, gvProperty.Columns(0))
                PT = gvProperty.GetRowCellValue(e.RowHandle, gvProperty.Columns(2))

                '\\\\\  TEXT PROTERTY \\\\\\\\\'''''
                If PT.ToUpper(Cl_En) = "TEXT" Then
                    Dim dr As DataRow
                    rpilookupedit = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

                    If dslkp.Tables.Contains(PID) = False Then
                        ' The query returns each value twice, as P2 and P1, with the table's
                        ' columns ordered PID, P2, P1; the doubled quote keeps a PID containing an
                        ' apostrophe inside the literal.
                        Dim Qrykey As String = "SELECT  PID,PROPERTYVALUE P2,PROPERTYVALUE P1 FROM PROPERTYVALUE WHERE PROPERTYID= '" & PID.Replace("'", "''") & "' ORDER BY UPPER(PROPERTYVALUE)"
                        objDB.cmdDataset(Qrykey, dslkp, PID)
                        dr = dslkp.Tables(PID).NewRow
                        ' A blank row with PID 0 is put at the top of the cached list. If the cell
                        ' already holds a value on this first load, it is appended with PID -21 so
                        ' the current text has a matching entry.
                        dr.Item("PID") = 0
                        dr.Item("P1") = ""
                        dr.Item("P2") = ""
                        dslkp.Tables(PID).Rows.InsertAt(dr, 0)
                        If gvProperty.GetRowCellValue(e.RowHandle, gvProperty.Columns("PROPERTYVALUE")) IsNot DBNull.Value Then
                            dr = dslkp.Tables(PID).NewRow
                            dr.Item("PID") = -21
                            dr.Item("P1") = gvProperty.GetRowCellValue(e.RowHandle, gvProperty.Columns("PROPERTYVALUE")).ToString.Trim
                            dr.Item("P2") = gvProperty.GetRowCellValue(e.RowHandle, gvProperty.Columns("PROPERTYVALUE")).ToString.Trim
                            dslkp.Tables(PID).Rows.Add(dr)
                        End If
                    End If

                    rpilookupedit.Properties.DataSource = dslkp.Tables(PID)
                    ' Lookup columns are added as P2, P1, PID, so position 0 is P2. The captions
                    ' below are set by position and the visibility by name, which leaves only P1
                    ' shown.
                    rpilookupedit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dslkp.Tables(PID).Columns(1).ToString))
                    rpilookupedit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dslkp.Tables(PID).Columns(2).ToString))
                    rpilookupedit.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dslkp.Tables(PID).Columns(0).ToString))
                    rpilookupedit.Properties.Columns(0).Caption = "PID"
                    rpilookupedit.Properties.Columns(1).Caption = My.Resources.Cap_Index_Value
                    rpilookupedit.Properties.Columns(2).Caption = My.Resources.Cap_Index_Value
                    rpilookupedit.Properties.Columns(dslkp.Tables(PID).Columns(0).ToString).Visible = False
                    rpilookupedit.Properties.Columns(dslkp.Tables(PID).Columns(1).ToString).Visible = False
                    ' P1 is displayed and P2 is the value; both hold the same text, so the grid
                    ' cell stores the property value text itself.
                    rpilookupedit.Properties.DisplayMember = dslkp.Tables(PID).Columns(2).ToString
                    rpilookupedit.Properties.ValueMember = dslkp.Tables(PID).Columns(1).ToString
                    rpilookupedit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                    rpilookupedit.Properties.ImmediatePopup = False
                    rpilookupedit.Properties.AutoHeight = False
                    rpilookupedit.CaseSensitiveSearch = False
                    rpilookupedit.DropDownRows = 7
                    rpilookupedit.HotTrackItems = True
                    rpilookupedit.Properties.NullText = ""
                    rpilookupedit.Properties.ReadOnly = False
                    rpilookupedit.Properties.ShowFooter = False
                    rpilookupedit.ShowHeader = False
                    rpilookupedit.SortColumnIndex = 3
                    ' Each editor built here gets ProcessNewValue attached, which accepts text
                    ' typed into the lookup that is not yet in its list.
                    AddHandler rpilookupedit.ProcessNewValue, AddressOf rpilookupedit_ProcessNewValue
                    e.RepositoryItem = rpilookupedit
                End If

                '\\\\\  STATIC PROTERTY \\\\\\\\\'''''

                If PT.ToUpper(Cl_En) = "STATIC" Then
                    ' STATIC properties get a fresh combo box each time, filled straight from the
                    ' database without caching. HideTextEditor limits entry to picking from the
                    ' sorted list.
                    rpiCmbs = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox

                    With rpiCmbs
                        .HotTrackItems = True
                        .ImmediatePopup = True
                        .AutoComplete = True
                        .Sorted = True
                        .TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                        .Properties.NullText = ""
                    End With
                    Dim Qrystr As String = "SELECT PID, PROPERTYVALUE FROM PROPERTYVALUE WHERE PROPERTYID = '" & PID.Replace("'", "''") & "' ORDER BY PROPERTYVALUE"
                    Dim dt As DataTable = objDB.cmdDataTable(Qrystr)
                    For i As Integer = 0 To dt.Rows.Count - 1
                        rpiCmbs.Items.Add(dt.Rows(i).Item(1))
                    Next
                    e.RepositoryItem = rpiCmbs
                    dt.Dispose()
                End If

                '\\\\\  DATE PROTERTY \\\\\\\\\'''''
                If PT.ToUpper(Cl_En) = "DATE" Then

                    ' The en-US culture with the "d" format makes dates enter and display as
                    ' month/day/year, for example 3/7/2024 for the seventh of March.
                    dte.Mask.Culture = New System.Globalization.CultureInfo("en-US")
                    dte.EditMask = "d"
                    dte.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                    dte.EditFormat.FormatString = "d"
                    dte.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                    dte.DisplayFormat.FormatString = "d"
                    e.RepositoryItem = dte
                End If

                '\\\\\  NUMERIC PROTERTY \\\\\\\\\'''''
                If PT.ToUpper(Cl_En) = "NUMERIC" Then
                    Dim spnInt As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                    ' NUMERIC cells get a new spin editor, which is also registered with the
                    ' grid's repository items, each time such a cell is edited.
                    spnInt = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                    grdProperty.RepositoryItems.Add(spnInt)
                    e.RepositoryItem = spnInt
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts text typed into a TEXT lookup that matches no list entry. Clearing the text empties
    ''' the editor, and any other text is added as a new row of the editor's data source table,
    ''' which is the cached dslkp table.
    ''' </summary>
    Private Sub rpilookupedit_ProcessNewValue(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ProcessNewValueEventArgs) Handles rpilookupedit.ProcessNewValue
        Try
            Dim dtTbl As System.Data.DataTable
            Dim newrow As DataRow
            Dim lkp As DevExpress.XtraEditors.LookUpEdit = CType(gvProperty.ActiveEditor, DevExpress.XtraEditors.LookUpEdit)
            Dim proname As String = CType(gvProperty.GetRowCellValue(gvProperty.FocusedRowHandle, "PROPERTYNAME"), String)
            Dim Strnewvalue As String
            If e.DisplayValue = String.Empty Then
                lkp.EditValue = Nothing
                e.Handled = True
                Exit Sub
            End If
            dtTbl = CType(lkp.Properties.DataSource, System.Data.DataTable)
            ' PID is "1" only when the table is empty. Tables built in the TEXT branch start with
            ' a blank row, so new entries there get "11111".
            If dtTbl.Rows.Count = 0 Then Strnewvalue = "1" Else Strnewvalue = "11111"
            newrow = dtTbl.NewRow
            ' Columns 1 and 2 are P2 and P1, so the typed text becomes both the value and the
            ' display text, matching how existing rows are stored.
            newrow(1) = e.DisplayValue
            newrow(2) = e.DisplayValue
            newrow("PID") = Strnewvalue
            dtTbl.Rows.Add(newrow)
            dtTbl.AcceptChanges()


            ' Writes the text straight into the grid cell so the value is kept after the editor
            ' closes; e.Handled stops the editor's own handling of the new value.
            gvProperty.SetRowCellValue(gvProperty.FocusedRowHandle, gvProperty.FocusedColumn, e.DisplayValue)
            lkp.EditValue = lkp.Properties.GetDataSourceRowByDisplayValue(e.DisplayValue)
            e.Handled = True

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub



    ''' <summary>
    ''' Maps the drive letter at the start of strPath to the network share it is connected to.
    ''' Example: "Z:" mapped to "\\srv\share" returns "\\srv\share". When the call fails, for
    ''' instance on a local drive, the buffer stays empty, the path is logged and an empty string is
    ''' returned. The result code is not passed to the caller, which detects failure by the empty
    ''' result.
    ''' </summary>
    Function UNCPath(ByVal strPath As String) As String
        Try
            Dim mResult As Integer
            Dim mRTV As String
            Dim mszError As String
            Dim cbBuff As Integer
            ' The buffer starts with a capacity of 255 characters, and cbBuff tells the API that
            ' size.
            cbBuff = 255
            Dim mBuff As New StringBuilder(cbBuff)
            mRTV = WNetGetConnection(Strings.Left(strPath, 2), mBuff, cbBuff)
            Select Case mRTV
                Case ERROR_BAD_DEVICE : mszError = "Error: Bad Device"
                Case ERROR_CONNECTION_UNAVAIL : mszError = "Error: Connection Un-Available"
                Case ERROR_EXTENDED_ERROR : mszError = "Error: Extended Error"
                Case ERROR_MORE_DATA : mszError = "Error: More Data"
                Case ERROR_NOT_SUPPORTED : mszError = "Error: Feature not Supported"
                Case ERROR_NO_NET_OR_BAD_PATH : mszError = "Error: No Network Available or Bad Path"
                Case ERROR_NO_NETWORK : mszError = "Error: No Network Available"
                Case ERROR_NOT_CONNECTED : mszError = "Error: Not Connected"
                Case NO_ERROR
            End Select
            If mBuff.ToString.Trim <> "" Then
                Return (mBuff.ToString)
            Else
                WriteLogServer("Docs Path is :" & strPath)
                Return (mBuff.ToString)
            End If
        Catch ex As Exception
            ' An exception is only shown in a message box, and the function then returns Nothing.
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Validates again, builds the parallel field and value lists, and saves in one transaction. It
    ''' closes with OK only after the commit, and an edit also restarts the service.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        Dim strwfProp As String
        Dim strpropvalue As String
        Dim strsecurity As String
        Dim wfpath As String
        Dim spath As String
        Dim i As Integer
        Dim arlField, arlValue As ArrayList
        Try
            'Create arraylist for save watchfolder properties
            If Not dsUser.Tables("ASSUSER") Is Nothing Then
                If dsUser.Tables("ASSUSER").Rows.Count = 0 Then
                    strsecurity = ""
                Else
                    For i = 0 To dsUser.Tables("ASSUSER").Rows.Count - 1
                        If strsecurity = "" Then
                            strsecurity = dsUser.Tables("ASSUSER").Rows(i).Item("USERID")
                        Else
                            strsecurity = strsecurity & "," & dsUser.Tables("ASSUSER").Rows(i).Item("USERID")

                        End If

                    Next
                End If
            Else
                strsecurity = ""
            End If

            'WatchFolder Name Already Exists Chack
            If strwfid = "" Then
                ' Duplicate names are checked case-insensitively, only among rows with
                ' LOCAL_GLOBALWATCHFOLDER = 1. When editing, the record's own WFID is excluded so
                ' keeping the same name is allowed.
                If objDB.cmdExecuteScalar("SELECT COUNT(FOLDERNAME) FROM WATCHFOLDER WHERE LOCAL_GLOBALWATCHFOLDER = 1 AND UPPER(FOLDERNAME) = '" & Replace(UCase(Trim(txtName.Text)), "'", "''") & "'", False) >= "1" Then
                    XtraMessageBox.Show(Me, Message("WF5") & " '" & Trim(txtName.Text) & "' " & Message("WF6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtName.Focus()
                    Exit Sub
                End If
            Else
                If objDB.cmdExecuteScalar("SELECT COUNT(FOLDERNAME) FROM WATCHFOLDER WHERE LOCAL_GLOBALWATCHFOLDER = 1 AND UPPER(FOLDERNAME) = '" & Replace(UCase(Trim(txtName.Text)), "'", "''") & "' AND WFID <> " & strwfid, False) >= "1" Then
                    XtraMessageBox.Show(Me, Message("WF5") & " '" & Trim(txtName.Text) & "' " & Message("WF6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtName.Focus()
                    Exit Sub
                End If
            End If

            ' The source folder and destination are checked again at save time, because step-one
            ' fields can be changed after Next. Every early exit up to here happens before
            ' BeginTran, so no transaction is left open.
            If IO.Directory.Exists(txtwatchfolderpath.Text) = False Then
                XtraMessageBox.Show(Message("WF3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtwatchfolderpath.Focus()
                Exit Sub
            ElseIf RbtnDestOpt.SelectedIndex = 1 Then
                If txtLocation.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("WF7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            arlField = New ArrayList
            arlValue = New ArrayList
            objDB.BeginTran()
            ' arlField and arlValue are parallel: the nth name pairs with the nth value. Any field
            ' added here must add exactly one value in the same step, or every later pair shifts.
            arlField.Add("WFID")
            If strwfid = "" Then
                ' A null WFID marks a new record; an edit passes the existing id.
                arlValue.Add(System.DBNull.Value)
            Else
                arlValue.Add(strwfid)
            End If
            arlField.Add("FNAME") : arlValue.Add(txtName.Text)
            arlField.Add("FPATH")
            wfpath = txtwatchfolderpath.Text
            'convert local path to UNC
            If Not wfpath.StartsWith("\\") Then
                spath = UNCPath(Mid(wfpath, 1, 2))
                If spath.Trim <> "" Then
                    wfpath = spath.ToString.Trim & Mid(wfpath, 3, wfpath.Length)
                    If wfpath.EndsWith("\") Then
                        wfpath = wfpath.Remove(wfpath.Length - 1, 1)
                    End If
                End If

            End If
            arlValue.Add(wfpath)
            ' LOC_OR_GLOBAL and PRESERVEFOL are always sent as True, and COMPNAME is always empty.
            arlField.Add("LOC_OR_GLOBAL") : arlValue.Add(True)
            arlField.Add("USERID") : arlValue.Add(strUserId)
            arlField.Add("COMPNAME") : arlValue.Add("")
            arlField.Add("INCLUDESUBFOL") : arlValue.Add(chkIncludeSubFolder.Checked)
            arlField.Add("PRESERVEFOL") : arlValue.Add(True)
            arlField.Add("KEEPORIGINALDATE") : arlValue.Add(chkOrgDate.Checked)
            arlField.Add("DELETEFROMSOURCE")
            ' rbtnWFOption index 2 sets DELETEFROMSOURCE and index 0 sets KEEPORIGINALFILE further
            ' down; index 1 leaves both False.
            If rbtnWFOption.SelectedIndex = 2 Then
                arlValue.Add(True)
            Else
                arlValue.Add(False)
            End If

            arlField.Add("LASTMODIFYDATE")
            ' LASTMODIFYDATE is null for a new record or when browsing changed the path. Otherwise
            ' the stored date is kept, and a default (Nothing) date also goes as null.
            If strwfid = "" Then
                arlValue.Add(System.DBNull.Value)
            Else
                If blneditpath Then
                    arlValue.Add(System.DBNull.Value)
                Else
                    If dtLastModfyDate = Nothing Then
                        arlValue.Add(System.DBNull.Value)
                    Else
                        arlValue.Add(dtLastModfyDate)
                    End If
                End If

            End If

            arlField.Add("CHECKMINUTES") : arlValue.Add(spnMinutes.EditValue)
            arlField.Add("DESC") : arlValue.Add(txtFileDesc.Text)
            ' Builds two "♠"-separated strings of property ids and values, skipping rows whose id
            ' is empty. DATE values come from the short-date display text through String_to_Date,
            ' and other types from the raw value. Trim applies to the whole string built so far,
            ' not only to the newest value.
            For i = 0 To gvProperty.RowCount - 1
                If gvProperty.GetRowCellValue(i, "PROPERTYID").ToString <> "" Then
                    If strwfProp = "" Then
                        strwfProp = gvProperty.GetRowCellValue(i, "PROPERTYID")
                        If gvProperty.GetRowCellValue(i, "DATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                            If gvProperty.GetRowCellDisplayText(i, "PROPERTYVALUE").ToString <> "" Then
                                strpropvalue = String_to_Date(gvProperty.GetRowCellDisplayText(i, "PROPERTYVALUE").ToString)
                            Else
                                strpropvalue = ""
                            End If
                        Else
                            strpropvalue = gvProperty.GetRowCellValue(i, "PROPERTYVALUE").ToString

                        End If
                        If strpropvalue <> "" Then
                            strpropvalue = strpropvalue.Trim
                        End If


                    Else
                        strwfProp = strwfProp & "♠" & gvProperty.GetRowCellValue(i, "PROPERTYID")
                        If gvProperty.GetRowCellValue(i, "DATATYPE").ToString.ToUpper(Cl_En) = "DATE" Then
                            If gvProperty.GetRowCellDisplayText(i, "PROPERTYVALUE").ToString <> "" Then
                                strpropvalue = strpropvalue & "♠" & String_to_Date(gvProperty.GetRowCellDisplayText(i, "PROPERTYVALUE").ToString)
                            Else
                                strpropvalue = strpropvalue & "♠"
                            End If

                        Else
                            strpropvalue = strpropvalue & "♠" & gvProperty.GetRowCellValue(i, "PROPERTYVALUE").ToString

                        End If

                        If strpropvalue <> "" Then
                            strpropvalue = strpropvalue.Trim
                        End If

                    End If
                End If


            Next
            ' A trailing separator is added only when at least one property exists. Example: "P1"
            ' with "ABC" and "P2" with a blank date give "P1♠P2♠" and "ABC♠♠".
            If strwfProp <> "" Then
                strwfProp = strwfProp & "♠"
                strpropvalue = strpropvalue & "♠"
            End If
            arlField.Add("PROPERTYID")
            If strwfProp = "" Then
                arlValue.Add(System.DBNull.Value)
            Else
                arlValue.Add(strwfProp)

            End If
            arlField.Add("PROPERTYVALUE")
            ' The value string is empty only when no property was added, because any property
            ' leaves at least the trailing separator.
            If strpropvalue = "" Then
                arlValue.Add(System.DBNull.Value)
            Else
                arlValue.Add(strpropvalue)
            End If
            arlField.Add("SECURITY") : arlValue.Add(strsecurity)
            arlField.Add("KEEPORIGINALFILE")
            If rbtnWFOption.SelectedIndex = 0 Then
                arlValue.Add(True)
            Else
                arlValue.Add(False)
            End If

            arlField.Add("LOCATION")
            ' LOCATION is taken from the Tag set by cmdBrowse, not from the displayed text, and is
            ' null when no location was chosen.
            If Not txtLocation.Tag Is Nothing AndAlso txtLocation.Tag.ToString.Trim <> "" Then
                arlValue.Add(txtLocation.Tag.ToString.Trim)
            Else : arlValue.Add(System.DBNull.Value)
            End If
            arlField.Add("IMPORTOWNER")
            ' The import owner is sent only for destination index 1; index 0 sends null.
            If RbtnDestOpt.SelectedIndex = 1 Then
                arlValue.Add(LkpUsers.EditValue)
            Else : arlValue.Add(System.DBNull.Value)
            End If

            ' The single stored procedure call both inserts and updates, telling them apart by the
            ' null or set WFID; the commit follows it directly.
            objDB.storeProcedureNonQuery("NEWWATCHFOLDER", arlField, arlValue)
            arlField.Clear() : arlValue.Clear()
            objDB.CommitTran()
            If strwfid <> "" Then
                ' Only edits restart the service, and only after the commit, so it restarts after
                ' the changed settings are saved.
                Stop_Service(Service.Misc_Service, True)
                Start_Service(Service.Misc_Service)
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Try

        Catch ex As Exception
            ' Any failure after BeginTran, including in the procedure call, rolls the transaction
            ' back before it is logged.
            objDB.RollbackTran()
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A change to the path re-evaluates whether Next is enabled.
    ''' </summary>
    Private Sub txtwatchfolderpath_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtwatchfolderpath.EditValueChanged
        Try
            Enable_DisablePREVNEXT()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A change to the name re-evaluates whether Next is enabled.
    ''' </summary>
    Private Sub txtName_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.EditValueChanged
        Try
            Enable_DisablePREVNEXT()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the vault picker. The location box gets the first picked name path, and the Tag gets
    ''' the last segment of the first picked id path, which btnFinish saves as LOCATION.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            frmOV = New OpenVault.frmOpenvault(strUserId, "SEARCH", "", False, "*.msg", "DV", False, OpenVault.frmOpenvault.OpenVaultCallFrom.Server)
            frmOV.DefaultLocation = "DV"
            frmOV.TopMost = True
            If frmOV.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtLocation.Text = frmOV.arrNamePath(0).ToString
                'to avoid problem with "&" save id in txtlocation tag
                txtLocation.Tag = IO.Path.GetFileName(frmOV.arrIDPath(0).ToString)
            End If
            frmOV.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the owner lookup with every active, non-deleted user, including the one excluded from
    ''' the assignment list. It shows names only and preselects the first row.
    ''' </summary>
    Private Sub FillUsers()
        Try
            ' This local dsuser hides the form-level dsUser, because VB names ignore case, so the
            ' assignment tables are not touched here.
            Dim dsuser As New DataSet
            objDB.cmdDataset("SELECT USERID ,USERNAME AS USERS FROM USERMASTER WHERE DELFLAG='1' AND ACTIVE=1", dsuser, "USER")
            LkpUsers.Properties.Columns.Clear()

            LkpUsers.Properties.DataSource = dsuser.Tables("USER")
            LkpUsers.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsuser.Tables("USER").Columns(0).ToString))
            LkpUsers.Properties.Columns.Add(New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsuser.Tables("USER").Columns(1).ToString))
            LkpUsers.Properties.DisplayMember = dsuser.Tables("USER").Columns(1).ToString
            LkpUsers.Properties.ValueMember = dsuser.Tables("USER").Columns(0).ToString
            LkpUsers.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            LkpUsers.Properties.Columns(0).Visible = False

            LkpUsers.EditValue = dsuser.Tables("USER").Rows(0).Item(0)
            dsuser.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Choosing index 0 clears both the location text and its Tag, so a later save sends LOCATION
    ''' as null; index 1 only enables the browse button.
    ''' </summary>
    Private Sub RbtnDestOpt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbtnDestOpt.SelectedIndexChanged
        Try
            If RbtnDestOpt.SelectedIndex = 0 Then
                txtLocation.Text = ""
                txtLocation.Tag = ""
                cmdBrowse.Enabled = False
            ElseIf RbtnDestOpt.SelectedIndex = 1 Then
                cmdBrowse.Enabled = True
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
End Class
