' Provides the folder-browsing handlers of the vault open dialog: moving up one folder, reacting
' to clicks and column sorts in the item list, switching to details view, choosing a file-type
' filter, and loading or adding shortcuts. The form keeps the current location in two parallel
' backslash-separated paths: strfolid holds folder IDs and strnamepath holds display names. The Up
' button and the filter lookup both rewrite these paths and refill lvdrfl through stored
' procedures. Each listed item keeps its ID in Tag, and FileFolderRight decides which items appear
' or can be opened. Every handler logs exceptions and shows them only when show_error is set.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.IO

Imports Microsoft.Win32

Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors

Imports DVCommon

#End Region

#Region "NameSpace"

#End Region

Partial Public Class frmOpenvault
    Inherits XtraForm

#Region "Method"

#Region "Up Folder"

    ''' <summary>
    ''' Moves one level up by dropping the last segment of strfolid and strnamepath, then refills
    ''' the list from the new last ID. The tree is hidden at the start of this handler.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        trvDir.Visible = False

        Try
            Dim ds As DataSet

            Dim nodedel As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim nodefocus As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim i As Integer

            btnUp.Enabled = True

            ' i is the index of the last backslash in the path before it is cut. After the cut,
            ' the path length equals i. For "AAAAAAAAAA\BBBBBBBBBB", i is 10 and the remaining
            ' path is "AAAAAAAAAA".
            If strfolid Is Nothing Then
                i = -1
            Else
                i = strfolid.LastIndexOf("\")
            End If

            ' If the focused tree node does not match the last name in strnamepath, focus returns
            ' to node1. The following steps then delete the node that matches the path.
            If strnamepath <> Nothing Then
                Dim str As String = strnamepath
                str = str.Substring(str.LastIndexOf("\") + 1)

                If trvDir.FocusedNode.GetDisplayText(0).ToString <> str Then
                    trvDir.FocusedNode = node1
                End If
            Else
                If Not (node1 Is Nothing) Then
                    trvDir.FocusedNode = node1
                End If
            End If

            ' An i of 0 means a single segment that starts with a backslash. Cutting it leaves an
            ' empty path, so the child node is deleted and the tree is later rebuilt from the top.
            If i = 0 Then
                strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))

                nodedel = trvDir.FocusedNode
                trvDir.SetFocusedNode(trvDir.FocusedNode.ParentNode)
                trvDir.DeleteNode(nodedel)
            Else
                strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                ' An i of 10 means only one 10-character ID remains, so the dialog is at the first
                ' level. The node is kept and Up is disabled. At any deeper level, the node left
                ' behind is deleted from the tree.
                If Not i = 10 Then
                    nodefocus = trvDir.FocusedNode
                    trvDir.SetFocusedNode(trvDir.FocusedNode.ParentNode)
                    trvDir.DeleteNode(nodefocus)
                Else
                    trvDir.SetFocusedNode(trvDir.FocusedNode.ParentNode)
                    btnUp.Enabled = False
                End If
            End If

            lvdrfl.Clear()
            ' At the top, the tree is cleared and refilled with drawers and vault nodes, and OK
            ' stays disabled unless the dialog runs as a quick search.
            If i = 0 Then
                trvDir.ClearNodes()
                FillDrawer()
                FillDocsvauttOnTree()
                btnUp.Enabled = False
                btnOk.Enabled = False
                If strOpenFor = "QSEARCH" Then
                    btnOk.Enabled = True
                End If
            Else
                If Not blnIsNewFile Then
                    lvdrfl.Clear()
                    arrParam = New ArrayList
                    arrParam.Add("INTID")
                    arrParam.Add("FLID")
                    arrParam.Add("UID")
                    arrValue = New ArrayList
                    arrValue.Add(2)

                    ' Substring(i - 10, 10) takes the last 10 characters of the cut path, which is
                    ' the new current folder ID. With three 10-character IDs, i is 21, so this
                    ' reads characters 11 to 20, the middle ID.
                    arrValue.Add(strfolid.Substring(i - 10, 10))
                    arrValue.Add(strUserId)
                    ' SELECTDRFL with INTID 2 returns the subfolders of the folder. Only rows the
                    ' user may LIST are added, and the Tag keeps the FOLDERID for later clicks.
                    ds = objDB.storeProcedureDataset("SELECTDRFL", arrParam, arrValue, Nothing, Nothing, Nothing, Nothing)

                    arrValue = Nothing
                    arrParam = Nothing

                    lvdrfl.BeginUpdate()
                    Dim lviDir As ListViewItem
                    Dim arrDirectory As New List(Of ListViewItem)
                    For K As Integer = 0 To ds.Tables(0).Rows.Count - 1
                        If FileFolderRight(ds.Tables(0).Rows(K)("FOLDERID").ToString, modOpenvault.RIGHT.LIST, Nothing) = True Then
                            lviDir = New ListViewItem(ds.Tables(0).Rows(K)("DFNAME").ToString)
                            lviDir.ImageIndex = IconArrayMain.IndexOf("AUM" & ds.Tables(0).Rows(K)("ICONID"))
                            lviDir.Tag = ds.Tables(0).Rows(K)("FOLDERID").ToString
                            lviDir.ToolTipText = ds.Tables(0).Rows(K)("DFNAME").ToString
                            lviDir.SubItems.Add(ds.Tables(0).Rows(K)("DFDESC").ToString)
                            ' An empty subitem fills the size column, so folder rows line up with
                            ' file rows under the same headers.
                            lviDir.SubItems.Add("")
                            lviDir.SubItems.Add(ds.Tables(0).Rows(K)("CRDATE").ToString)
                            lviDir.SubItems.Add(ds.Tables(0).Rows(K)("SEID").ToString)
                            lviDir.SubItems.Add(ds.Tables(0).Rows(K)("OWNERID").ToString)
                            arrDirectory.Add(lviDir)
                        End If
                    Next
                    ' Items are collected first and added in one AddRange between BeginUpdate and
                    ' EndUpdate, after the columns are rebuilt.
                    AddListviewColumns()
                    lvdrfl.Items.AddRange(arrDirectory.ToArray)
                    lvdrfl.EndUpdate()

                    btnUp.Enabled = Not i = 10
                    objDB.sqlcmd.Dispose()
                Else
                    If blnIsNewFile Then
                        arrParam = New ArrayList
                        arrParam.Add("INTID")
                        arrParam.Add("FID")
                        arrParam.Add("UID")
                        arrParam.Add("VIEW")

                        arrValue = New ArrayList
                        arrValue.Add(3)
                        arrValue.Add(strfolid.Substring(i - 10, 10))

                        arrValue.Add(strUserId)
                        arrValue.Add(0)

                        ' FILLFOLDERFILES with INTID 3 and VIEW 0 returns both subfolders (IDs
                        ' starting with "FD") and files (IDs starting with "FL"). Files are
                        ' further filtered by FilterExtension.
                        ds = objDB.storeProcedureDataset("FILLFOLDERFILES", arrParam, arrValue, Nothing, Nothing, Nothing, Nothing)

                        arrValue = Nothing
                        arrParam = Nothing

                        Dim lvi As ListViewItem
                        Dim strSize As String
                        lvdrfl.BeginUpdate()
                        Dim arrFiles As New List(Of ListViewItem)
                        For L As Integer = 0 To ds.Tables(0).Rows.Count - 1
                            If FileFolderRight(ds.Tables(0).Rows(L)("FFID").ToString, modOpenvault.RIGHT.LIST, Nothing) = True Then
                                If ds.Tables(0).Rows(L)("FFID").ToString.StartsWith("FL") Then
                                    If Not FilterExtension(ds.Tables(0).Rows(L)("FNAME").ToString) Then
                                        Continue For
                                    End If
                                End If

                                lvi = New ListViewItem(ds.Tables(0).Rows(L)("FNAME").ToString)
                                lvi.Tag = ds.Tables(0).Rows(L)("FFID").ToString
                                lvi.SubItems.Add(ds.Tables(0).Rows(L)("FDESC").ToString)

                                If ds.Tables(0).Rows(L)("FFID").ToString.StartsWith("FD") Then
                                    strSize = ""
                                    lvi.ImageIndex = IconArrayMain.IndexOf("AUM" & ds.Tables(0).Rows(L)("ICONID"))
                                Else
                                    ' The size is shown in whole kilobytes. CInt rounds half to
                                    ' even, so 2560 bytes (2.5) shows as "2 KB". A file under 512
                                    ' bytes rounds to "0 KB" and is shown as "1 KB" instead.
                                    strSize = CInt(Val(ds.Tables(0).Rows(L)("FSIZE")) / 1024) & " KB"
                                    If strSize.Substring(0, 1) = "0" Then
                                        strSize = "1 KB"
                                    End If
                                    ' The form is repainted for each file row without processing
                                    ' input, so no other UI handler runs while this loop is still
                                    ' filling the list.
                                    Me.Update()
                                    ' Files get an icon looked up by extension in imgMainList.
                                    ' Folders use the stored ICONID from IconArrayMain.
                                    lvi.ImageIndex = GetIconIDX(imgMainList, IO.Path.GetExtension(ds.Tables(0).Rows(L)("FNAME").ToString))


                                End If

                                lvi.ToolTipText = ds.Tables(0).Rows(L)("FNAME").ToString
                                lvi.SubItems.Add(strSize)
                                lvi.SubItems.Add(ds.Tables(0).Rows(L)("CRDATE").ToString)
                                lvi.SubItems.Add(ds.Tables(0).Rows(L)("SEID").ToString)
                                lvi.SubItems.Add(ds.Tables(0).Rows(L)("OWNERID").ToString)
                                arrFiles.Add(lvi)
                            End If
                        Next
                        AddListviewColumns()
                        lvdrfl.Items.AddRange(arrFiles.ToArray)
                        lvdrfl.EndUpdate()
                        ds.Dispose()
                        objDB.sqlcmd.Dispose()
                    End If
                End If
            End If

            ' The path combo expects at least two items. Item 1 is replaced with the focused
            ' node's value and state image and then selected, so the combo shows the new current
            ' folder.
            imgcmbDir.Properties.Items.RemoveAt(1)

            imgcmbDir.Properties.Items.AddRange(New Object() {New ImageComboBoxItem(trvDir.FocusedNode.GetValue(0), trvDir.FocusedNode.GetValue(0), trvDir.FocusedNode.StateImageIndex)})
            imgcmbDir.SelectedIndex = 1
            txtPath.Text = strnamepath
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "List View"

    ''' <summary>
    ''' Handles selection in the item list. It enables OK for the open, save, create and scan modes,
    ''' and shows the shortcut menu on right-click. Server and retention-server callers get no
    ''' interaction here.
    ''' </summary>
    Private Sub lvdrfl_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseUp
        Try
            If IntCallFrom = OpenVaultCallFrom.Server Or IntCallFrom = OpenVaultCallFrom.Retention_Server Then Exit Sub

            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' A right-click on an empty list does nothing, so the shortcut menu never appears
                ' without items.
                If lvdrfl.Items.Count = 0 Then Exit Sub
            End If

            ' A click on empty space clears the selection and disables OK and Create Link. OK
            ' is then re-enabled only for the open, save or create captions, and never on the
            ' "Melranex" root node.
            If lvdrfl.GetItemAt(e.X, e.Y) Is Nothing Then
                btnOk.Enabled = False
                btnCreateLink.Enabled = False
                ' Only selected items are cleared. OK is then re-evaluated below from the button
                ' caption and the focused tree node.
                If lvdrfl.SelectedItems.Count = 1 Then
                    If lvdrfl.SelectedItems(0).Selected Then
                        lvdrfl.SelectedItems(0).Selected = False
                    End If
                ElseIf lvdrfl.SelectedItems.Count > 1 Then
                    For i As Int16 = 0 To lvdrfl.Items.Count - 1
                        If lvdrfl.Items(i).Selected Then
                            lvdrfl.Items(i).Selected = False
                            btnOk.Enabled = False
                        End If
                    Next
                End If

                If StrComp(trvDir.FocusedNode.Item(0).ToString, "Melranex") <> 0 Then
                    If btnOk.Text = My.Resources.Button_CreateHotkey Or btnOk.Text = My.Resources.Button_Create Or btnOk.Text = My.Resources.Button_Save Or btnOk.Text = My.Resources.Button_SaveHotkey Or btnOk.Text = My.Resources.Button_Open Or btnOk.Text = My.Resources.Button_OpenHotkey Then
                        btnOk.Enabled = True
                    End If
                Else
                    btnOk.Enabled = False
                End If

                ' strItemSelected holds the text of the last clicked item. A click on empty space,
                ' when no double-click is in progress, removes that name from the end of txtPath,
                ' but not when the combo already shows it as the current folder.
                If Len(strItemSelected) > 0 And blnDoubleClick = False Then

                    If Len(imgcmbDir.Text) <> 0 Then
                        If StrComp(imgcmbDir.Text.Trim, strItemSelected) = 0 Then
                            blnDoubleClick = Nothing
                            Exit Sub
                        End If
                    End If

                    If txtPath.Text.Substring(txtPath.Text.LastIndexOf("\") + 1) = strItemSelected Then
                        txtPath.Text = txtPath.Text.Substring(0, txtPath.Text.LastIndexOf("\"))
                    End If


                    If lvdrfl.SelectedItems.Count > 0 Then

                        ' For a selected file, the file name box gets the name without its
                        ' extension. The ADDINS_O mode does this only when multiple selection is
                        ' off.
                        If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                            If Not strOpenFor = "ADDINS_O" Or (strOpenFor = "ADDINS_O" And blnMultiple = False) Then

                                txtFileName.Text = IO.Path.GetFileNameWithoutExtension(lvdrfl.SelectedItems(0).Text)
                            End If
                        End If
                    End If
                End If

                If strOpenFor = "QSEARCH" Then
                    btnOk.Enabled = True
                End If

                blnDoubleClick = Nothing
                Exit Sub
            End If

            ' A plain click on an item remembers its text, selects it and enables OK. After a
            ' double-click, blnDoubleClick is set, so only the reset below runs.
            If blnDoubleClick = False Then
                strItemSelected = lvdrfl.GetItemAt(e.X, e.Y).Text
                lvdrfl.GetItemAt(e.X, e.Y).Selected = True
                btnOk.Enabled = True
            End If

            blnDoubleClick = Nothing

            If strOpenFor = "SCAN" Then
                ' In SCAN mode, OK is also enabled when an item is selected while the focused tree
                ' node has Tag "0".
                If lvdrfl.SelectedItems.Count > 0 And trvDir.FocusedNode.Tag = "0" Then
                    btnOk.Enabled = True
                End If
            End If

            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim str As String
                If lvdrfl.SelectedItems.Count = 1 Then
                    str = lvdrfl.SelectedItems(0).Tag.ToString.Trim
                    If Not str.Length = 0 Then
                        ' A Tag of "-1" skips the LIST-right check. Any other ID the user may not
                        ' list shows message A10 and stops before the menu opens.
                        If Not str.ToString = "-1" Then
                            If FileFolderRight(str, modOpenvault.RIGHT.LIST, Nothing) = False Then
                                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                blnPath = Nothing
                                Exit Sub
                            End If
                        End If
                    End If

                    If CType(sender, ListView).SelectedItems.Count > 0 Then
                        ' The shortcut popup opens only for non-file items. In that menu, Add is
                        ' enabled and Remove is disabled.
                        If CType(sender, ListView).SelectedItems(0).Tag.Substring(0, 2) <> "FL" Then
                            btnAdd.Enabled = True
                            btnRemove.Enabled = False
                            popMenuShortcut.ShowPopup(MousePosition)
                        End If
                    End If
                End If

                If lvdrfl.GetItemAt(e.X, e.Y) Is Nothing Then
                    btnCreateLink.Enabled = False
                    Exit Sub
                End If
                If lvdrfl.Items.Count > 0 Then
                    If Not lvdrfl.GetItemAt(e.X, e.Y) Is Nothing Then
                        Dim lvstr As String
                        lvstr = lvdrfl.GetItemAt(e.X, e.Y).Text
                        ' If the clicked item's text equals the text of an existing navigation bar
                        ' item, Create Link is disabled. This handler only ever disables Create
                        ' Link and never enables it.
                        If NavBarControl1.Items.Count > 0 Then
                            For J As Int16 = 0 To NavBarControl1.Items.Count - 1
                                If StrComp(lvstr, NavBarControl1.Items.Item(J).ToString.Trim) = 0 Then
                                    btnCreateLink.Enabled = False
                                    Exit Sub
                                End If

                            Next
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the list by the clicked column. The sort direction is kept as a two-character prefix
    ''' on the header text: "&gt; " means ascending and "&lt; " means descending.
    ''' </summary>
    Private Sub lvdrfl_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvdrfl.ColumnClick
        Dim colClicked As ColumnHeader = lvdrfl.Columns(e.Column)
        Dim sortDir As SortOrder

        If m_SortingColumn Is Nothing Then
            sortDir = SortOrder.Ascending
        Else
            ' Clicking the same column again flips the order. "> Name" becomes descending and is
            ' shown as "< Name". A click on a different column always starts ascending.
            If colClicked.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sortDir = SortOrder.Descending
                Else
                    sortDir = SortOrder.Ascending
                End If
            Else
                sortDir = SortOrder.Ascending
            End If

            ' The prefix is stripped from the previous column's header before a new one is added.
            ' This holds because any column stored in m_SortingColumn always carries a prefix.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        m_SortingColumn = colClicked
        If sortDir = SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' A new ListViewComparer is built for the column index and direction on every click, then
        ' Sort applies it.
        lvdrfl.ListViewItemSorter = New ListViewComparer(e.Column, sortDir)
        lvdrfl.Sort()
    End Sub

#End Region

#Region "Detail"

    ''' <summary>
    ''' Switches the list to details view. The Details button is disabled and List is enabled, so
    ''' only the other view can be chosen next.
    ''' </summary>
    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            lvdrfl.EndUpdate()
            btnDetails.Enabled = False
            btnList.Enabled = True
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "File type filter index changed"

    ''' <summary>
    ''' Stores the chosen extension pattern in StrFilterExt, taken from the row's first column,
    ''' colExt. If the focused node does not have Tag "0", the current folder is refilled with the
    ''' new filter.
    ''' </summary>
    Private Sub lkupFileType_EditValueChanged(sender As Object, e As System.EventArgs) Handles lkupFileType.EditValueChanged
        Try
            Dim drv As DataRowView = CType(CType(lkupFileType.Properties.GetDataSourceRowByKeyValue(lkupFileType.EditValue), DataRowView), DataRowView)
            If Not drv Is Nothing Then
                StrFilterExt = drv(0).ToString

                If Not trvDir.FocusedNode Is Nothing Then
                    If trvDir.FocusedNode.Tag <> "0" Then
                        ' Item(1) of the node holds the ID path and Item(2) the name path. Only
                        ' their last segments are passed to FillDrawerFolders.
                        Dim StrId As String = trvDir.FocusedNode.Item(1)
                        Dim StrPath As String = trvDir.FocusedNode.Item(2)
                        ' blndra is set only for the duration of the refill. The full paths are
                        ' written back afterwards, so the current location stays on the node.
                        blndra = True
                        FillDrawerFolders(StrId.Substring(StrId.LastIndexOf("\") + 1), StrPath.Substring(StrPath.LastIndexOf("\") + 1), Nothing, Nothing, Nothing)
                        blndra = Nothing
                        strnamepath = StrPath
                        strfolid = StrId
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the lookup's data source: a two-column table where colExt is the value and colName
    ''' the displayed text. The append-PDF and merge-PDF modes offer only PDF, ADDINSVIEW offers all
    ''' files and Office documents, and every other mode offers seven filters.
    ''' </summary>
    Private Sub FillDefaultFilterType()
        Dim dt As New DataTable
        Dim colName As New DataColumn
        Dim colExt As New DataColumn
        Dim dr As DataRow
        Try
            dt.Clear()
            dt.Columns.Clear()

            colExt.ColumnName = "colExt"
            colName.ColumnName = "colName"
            dt.Columns.Add(colExt)
            dt.Columns.Add(colName)

            If strOpenFor = "APPEND_PDF_VISAGE" Then    'Appending pdf 
                dr = dt.NewRow
                dr(0) = "*.pdf"
                dr(1) = "*.pdf"
                dt.Rows.Add(dr)
            ElseIf strOpenFor = "MERGE_PDF" Then
                dr = dt.NewRow
                dr(0) = "*.pdf"
                dr(1) = "*.pdf"
                dt.Rows.Add(dr)
            ElseIf strOpenFor = "ADDINSVIEW" Then
                dr = dt.NewRow
                dr(0) = "*.*"
                dr(1) = My.Resources.Filter_AllFiles
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(0) = "*.doc, *.xls, *.ppt, *.rtf,*.docx,*.xlsx,*.pptx"
                dr(1) = My.Resources.Filter_OfficeDoc
                dt.Rows.Add(dr)
            Else

                dr = dt.NewRow
                dr(0) = "*.*"
                dr(1) = My.Resources.Filter_AllFiles
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(0) = "*.txt"
                dr(1) = My.Resources.Filter_TextFile
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(0) = "*.Pdf"
                dr(1) = My.Resources.Filter_PDF
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(0) = "*.bmp,*.gif,*.jpg,*.jpeg,*.png,*.ico,*.tif,*.tiff"
                dr(1) = My.Resources.Filter_ImageFile
                dt.Rows.Add(dr)

                dr = dt.NewRow
                dr(0) = "*.doc,*.xls,*.ppt,*.rtf,*.docx,*.xlsx,*.pptx"
                dr(1) = My.Resources.Filter_OfficeDoc
                dt.Rows.Add(dr)


                dr = dt.NewRow
                dr(0) = "*.msg,*.eml "
                dr(1) = My.Resources.Filter_Emails
                dt.Rows.Add(dr)


                dr = dt.NewRow
                dr(0) = "*.htm,*.html,*.mht,*.mhtml"
                dr(1) = My.Resources.Filter_WebPage
                dt.Rows.Add(dr)
            End If

            ' DropDownRows is set to the row count, so the whole list opens without scrolling.
            ' Header, footer and typing are turned off.
            lkupFileType.Properties.DataSource = dt
            lkupFileType.Properties.DisplayMember = dt.Columns(1).ToString
            lkupFileType.Properties.ValueMember = dt.Columns(0).ToString

            lkupFileType.Properties.ShowHeader = False
            lkupFileType.Properties.ShowFooter = False
            lkupFileType.Properties.TextEditStyle = TextEditStyles.HideTextEditor
            lkupFileType.Properties.DropDownRows = dt.Rows.Count
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "ShortCut"

    ''' <summary>
    ''' Adds a shortcut for the first selected item, using its name, ID Tag and icon. This handler
    ''' is reached from the popup, which opens only for non-file items.
    ''' </summary>
    Private Sub btnAdd_ItemClick(sender As Object, e As ItemClickEventArgs) Handles btnAdd.ItemClick
        Try
            AddShortCut(lvdrfl.SelectedItems(0).Text, lvdrfl.SelectedItems(0).Tag, lvdrfl.SelectedItems(0).ImageIndex)
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the navigation shortcuts. Server and retention-server callers get only the root "DV"
    ''' shortcut. Other callers read the "shortcut" value under the current user's registry key and
    ''' split it on "@".
    ''' </summary>
    Private Sub GetShortcut()
        Try
            If IntCallFrom = OpenVaultCallFrom.Server Or IntCallFrom = OpenVaultCallFrom.Retention_Server Then
                FillShortCut("Melranex", "DV", 2)
                Exit Sub
            End If

            Dim StrArray() As String
            Dim intArray As Int16
            Dim objshortcutv As Object
            Using keyShortcut As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\MELRANEX\DVSB", True)
                objshortcutv = keyShortcut.GetValue("shortcut")
            End Using
            StrArray = objshortcutv.Split("@")
            Dim dt As DataTable
            For intArray = 0 To StrArray.Length - 1

                ' The "DV" token adds the root shortcut. Only 10-character folder IDs the user may
                ' READ are looked up. For example, "DV@AAAAAAAAAA" gives the root plus one folder,
                ' if that folder exists.
                If StrArray(intArray) = "DV" Then
                    FillShortCut("Melranex", "DV", 2)
                Else
                    If StrArray(intArray).Length = 10 And FileFolderRight(StrArray(intArray), modOpenvault.RIGHT.READ, Nothing) = True Then
                        If StrArray(intArray).Length = 10 Then
                            ' Single quotes are doubled before the ID is placed in the query. Only
                            ' folders not flagged as deleted are returned.
                            dt = objDB.cmdDataTable("SELECT FOLDERNAME,ICONID FROM FOLDERSTRUCTURE WHERE FOLDERID='" & StrArray(intArray).ToString.Replace("'", "''") & "' AND FOLDERDELETEFLAG='N'")

                            ' A folder whose name is "-1", or that has no matching row, gets no
                            ' shortcut.
                            If dt.Rows.Count > 0 AndAlso dt.Rows(0).Item("FOLDERNAME") <> "-1" Then
                                FillShortCut(dt.Rows(0).Item("FOLDERNAME"), StrArray(intArray), IconArrayMain.IndexOf("AUM" & dt.Rows(0).Item("ICONID")))
                            End If
                        Else
                            dt = objDB.cmdDataTable("SELECT FOLDERNAME,ICONID FROM FOLDERSTRUCTURE WHERE FOLDERID='" & StrArray(intArray).ToString.Substring(StrArray(intArray).ToString.LastIndexOf("\") + 1).Replace("'", "''") & "' AND FOLDERDELETEFLAG='N'")

                            If dt.Rows(0).Item("FOLDERNAME") <> "-1" Then
                                FillShortCut(dt.Rows(0).Item("FOLDERNAME"), StrArray(intArray), IconArrayMain.IndexOf("AUM" & dt.Rows(0).Item("ICONID")))
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#End Region

End Class

#Region "NameSpace"

#End Region
