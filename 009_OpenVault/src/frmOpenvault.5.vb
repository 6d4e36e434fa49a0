' Drives folder navigation in an open dialog: a hidden drop-down tree (trvDir), a list view
' (lvdrfl) of folders or files, an image combo showing the current location, and a path text box.
' Clicking a tree node, entering a list item or pressing New moves the current location, rewrites
' the combo's second entry and calls FillDrawerFolders, which can append a tree node and refills
' the list from a stored procedure. The form fields strnamepath and strfolid hold the
' backslash-joined display path and id path, and myNode, node1 and ndSelected remember the current
' tree node so the drop-down can refocus it. Callers set blndra and blnIsNewFile before
' FillDrawerFolders: blndra decides whether a node is appended, and blnIsNewFile decides whether
' folders or files are listed. Choosing "Melranex" goes back to the root through FillDrawer and
' FillDocsvauttOnTree.
Imports System.IO
Imports System.Security.Cryptography
Imports DevExpress.Utils
Imports System.Linq
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.Runtime.InteropServices
Imports DevExpress.XtraTreeList.Nodes
Imports DVCommon

Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Tree node columns are read as Item(1) id path, Item(2) display path and Item(3) security id.
    ''' FillDrawerFolders sets Item(3) only on nodes appended directly under a node tagged "0", so
    ''' deeper nodes take the no-security-id branch below.
    ''' </summary>
    Private Sub trvdir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvDir.Click
        Try
            Dim strSecurityId As String = Me.trvDir.FocusedNode.Item(3)
            Dim strfid As String = Me.trvDir.FocusedNode.Item(1)
            Dim strFullPath As String = Me.trvDir.FocusedNode.Item(2)
            Dim intIcon As Integer = Me.trvDir.FocusedNode.StateImageIndex
            ' A node tagged "0" is handled as the root. It is deleted, the combo shows "Melranex"
            ' with icon 2, the drawer list and tree are rebuilt, and the path state is cleared so
            ' later appends start from the root.
            If Me.trvDir.FocusedNode.Tag = "0" Then
                Me.trvDir.DeleteNode(Me.trvDir.FocusedNode)
                ' Removing index 1 before appending keeps the combo at its first item plus one
                ' entry naming the current location. This needs at least two items; otherwise
                ' RemoveAt throws and the Catch logs it.
                imgcmbDir.Properties.Items.RemoveAt(1)
                imgcmbDir.Properties.Items.AddRange(New ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
                imgcmbDir.SelectedIndex = 1
                Call FillDrawer()
                Call FillDocsvauttOnTree()
                strnamepath = "Melranex"
                strfolid = ""
                btnUp.Enabled = False
            ElseIf Me.trvDir.FocusedNode.HasChildren Then
                Dim intCount As Integer
                ' The first child is deleted before the node's content is reloaded.
                If Me.trvDir.FocusedNode.Nodes.Count <> 0 Then
                    Me.trvDir.DeleteNode(Me.trvDir.FocusedNode.Nodes(0))
                End If

                Dim strfolname As String
                Dim strnamepath2 As String
                ' Example: strfid "\12\34" gives "34", and strFullPath "Melranex\A\B" gives "B".
                ' With no backslash, LastIndexOf returns -1 and the whole string is kept.
                strfolname = strfid.Substring(strfid.LastIndexOf("\") + 1)
                strnamepath2 = strFullPath.Substring(strFullPath.LastIndexOf("\") + 1)

                ' With blndra False, FillDrawerFolders appends a child under the clicked node and
                ' focuses it. That child is the FocusedNode deleted below, so focus returns to the
                ' saved clicked node, which is then stored in ndSelected, myNode and node1.
                If strSecurityId = Nothing Then
                    Dim ndSelectedNode As TreeListNode = trvDir.FocusedNode
                    blndra = False
                    FillDrawerFolders(strfolname, strnamepath2)
                    imgcmbDir.Properties.Items.RemoveAt(1)
                    imgcmbDir.Properties.Items.AddRange(New ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strnamepath2, strnamepath2, intIcon)})
                    imgcmbDir.SelectedIndex = 1
                    trvDir.DeleteNode(trvDir.FocusedNode)
                    Me.trvDir.SetFocusedNode(ndSelectedNode)
                    ndSelected = ndSelectedNode
                    myNode = ndSelectedNode
                    node1 = ndSelectedNode
                Else
                    ' With blndra True no node is appended. Children are then removed from the
                    ' last index down to 0, so the indices still to be visited stay valid while
                    ' nodes are removed.
                    blndra = True
                    FillDrawerFolders(strfolname, strnamepath2, strSecurityId)
                    imgcmbDir.Properties.Items.RemoveAt(1)
                    imgcmbDir.Properties.Items.AddRange(New ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strnamepath2, strnamepath2, intIcon)})
                    imgcmbDir.SelectedIndex = 1
                    If Me.trvDir.FocusedNode.HasChildren Then
                        For intCount = trvDir.FocusedNode.Nodes.Count - 1 To 0 Step -1
                            Me.trvDir.DeleteNode(trvDir.FocusedNode.Nodes(intCount))
                        Next
                    End If

                End If

                ' FillDrawerFolders appended flname to strnamepath and maybe flid to strfolid;
                ' both are replaced here by the clicked node's own paths.
                strnamepath = strFullPath
                strfolid = strfid

            End If

            Me.txtPath.Text = strnamepath
            Me.trvDir.Visible = False
        Catch ex As Exception
            ' Errors are logged and shown only when show_error is True; any state already changed
            ' in the handler stays as it is.
            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Acts on the first selected list item. SubItems 4 and 5 are the security and owner ids, in
    ''' the order FillDrawerFolders adds them after the name: description, size, date, SEID,
    ''' OWNERID.
    ''' </summary>
    Private Sub OnEnterDrawerFolder()
        Try
            trvDir.Visible = False
            If lvdrfl.SelectedItems.Count > 0 Then
                btnOk.Enabled = True
                Dim strfid As String = lvdrfl.SelectedItems(0).Tag
                Dim strFolname As String = lvdrfl.SelectedItems(0).Text
                Dim IcoIndex As Short = lvdrfl.SelectedItems(0).ImageIndex
                Dim securityid As String = lvdrfl.SelectedItems(0).SubItems(4).Text
                Dim ownerid As String = lvdrfl.SelectedItems(0).SubItems(5).Text
                Dim intCount As Integer
                ' Realigns the tree before navigating: focus goes back to node1 when the focused
                ' node's text differs from the last path segment, e.g. "B" for "Melranex\A\B".
                ' With no path, node1 is used if set.
                If strnamepath <> Nothing Then
                    If trvDir.FocusedNode.GetDisplayText(0).ToString <> strnamepath.Substring(strnamepath.LastIndexOf("\") + 1) Then
                        Me.trvDir.FocusedNode = node1
                    End If
                ElseIf Not node1 Is Nothing Then
                    Me.trvDir.FocusedNode = node1
                End If

                ' Ids starting "FL" stop here, after OK has been enabled and focus realigned,
                ' without changing the location.
                If strfid.StartsWith("FL") Then
                    Exit Sub
                End If
                Me.btnUp.Enabled = True
                ' For ids starting "0", focus moves to the child with the same display text and
                ' the drawer view is reloaded. strnamepath is reset to "Melranex", but strfolid is
                ' left as it was.
                If strfid.StartsWith("0") Then
                    imgcmbDir.Properties.Items.RemoveAt(1)
                    imgcmbDir.Properties.Items.AddRange(New ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolname, strFolname, IcoIndex)})
                    imgcmbDir.SelectedIndex = 1

                    For intCount = 0 To trvDir.FocusedNode.Nodes.Count - 1
                        If strFolname = trvDir.FocusedNode.Nodes(intCount).GetDisplayText(0) Then
                            trvDir.SetFocusedNode(trvDir.FocusedNode.Nodes(intCount))
                            Exit For
                        End If
                    Next
                    FillDrawer()
                    Me.btnNew.Enabled = True
                    strnamepath = "Melranex"
                ElseIf strfid.StartsWith("1") Then
                    If strOpenFor = "SCAN" Then
                        btnOk.Enabled = False
                    End If
                    Exit Sub
                Else
                    ' Focusing the matching child first makes FillDrawerFolders append its new
                    ' node under that child. If no child matches, the node is appended under the
                    ' current node. blndra is left True afterwards for later callers.
                    For intCount = 0 To trvDir.FocusedNode.Nodes.Count - 1
                        If strFolname = trvDir.FocusedNode.Nodes(intCount).GetDisplayText(0) Then
                            trvDir.SetFocusedNode(trvDir.FocusedNode.Nodes(intCount))
                            Exit For
                        End If
                    Next

                    imgcmbDir.Properties.Items.RemoveAt(1)
                    imgcmbDir.Properties.Items.AddRange(New ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolname, strFolname, IcoIndex)})
                    imgcmbDir.SelectedIndex = 1
                    blndra = False
                    FillDrawerFolders(strfid, strFolname, strfid, securityid, ownerid)
                    blndra = True
                    Me.btnNew.Enabled = True
                End If
                ' In both retention modes New stays disabled, whichever branch ran above.
                If IntCallFrom = OpenVaultCallFrom.Retention_Client OrElse IntCallFrom = OpenVaultCallFrom.Retention_Server Then
                    btnNew.Enabled = False
                End If

                Me.txtPath.Text = strnamepath
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Works only when FileFolderRight grants LIST on flid; either way, the sorter is reset and OK
    ''' is enabled at the end. The new node's icon comes from the selected list item, or 0 when
    ''' nothing is selected.
    ''' </summary>
    Private Sub FillDrawerFolders(ByVal flid As String, ByVal flname As String, Optional ByVal drid As String = Nothing, Optional ByVal secID As String = Nothing, Optional ByVal owID As String = Nothing)
        Dim dsFiles As DataSet
        Dim dsfolders As DataSet
        Dim intCount As Integer
        Try
            Dim intnew As Integer

            If Me.lvdrfl.SelectedItems.Count > 0 Then

                intnew = CInt(Me.lvdrfl.SelectedItems(0).ImageIndex)
            End If

            If FileFolderRight(flid, modOpenvault.RIGHT.LIST) = True Then
                ' Only the tail of strfolid is compared. For example, "\5" with flid "5" is left
                ' unchanged, and so is "\15". strnamepath is always extended, without a check.
                If Strings.Right(strfolid, flid.Length) <> flid Then
                    strfolid = strfolid & "\" & flid
                End If
                strnamepath = strnamepath & "\" & flname

                ' The node goes under the focused node, and the Tag test is case-insensitive.
                ' Under a non-root parent, the id and display paths extend the parent's. Under a
                ' "0" node they start fresh ("\flid", "Melranex\flname") and drid is stored as
                ' Item(3). In the single-line If, both Item(4) and Item(5) are set only when secID
                ' is given.
                If blndra <> True Then
                    Dim newNode As TreeListNode
                    ' Wrapping the append in BeginUnboundLoad/EndUnboundLoad makes the tree
                    ' refresh once, after the node's columns are filled.
                    trvDir.BeginUnboundLoad()
                    newNode = Me.trvDir.AppendNode(New Object() {flname}, trvDir.FocusedNode)
                    newNode.Tag = flid
                    If StrComp(trvDir.FocusedNode.Tag, "0", CompareMethod.Text) <> 0 Then
                        newNode.Item(1) = trvDir.FocusedNode.Item(1) & "\" & newNode.Tag
                        newNode.Item(2) = trvDir.FocusedNode.Item(2) & "\" & flname
                        newNode.StateImageIndex = intnew
                        newNode.SelectImageIndex = intnew
                        If Not secID Is Nothing Then newNode.Item(4) = secID : newNode.Item(5) = owID
                    Else
                        newNode.Item(1) = "\" & newNode.Tag
                        newNode.Item(2) = "Melranex\" & flname
                        newNode.Item(3) = drid
                        newNode.StateImageIndex = intnew
                        newNode.SelectImageIndex = intnew
                        If Not secID Is Nothing Then newNode.Item(4) = secID : newNode.Item(5) = owID
                    End If

                    trvDir.EndUnboundLoad()
                    Me.trvDir.SetFocusedNode(newNode)
                    trvDir.Select()
                    ' myNode and node1 point at the new node so imgCmbdir_Click and
                    ' OnEnterDrawerFolder refocus it.
                    myNode = newNode
                    node1 = newNode
                End If

                ' Parameter names and values are two parallel lists matched by position. Folders
                ' use SELECTDRFL with INTID 2; files use FILLFOLDERFILES with INTID 3 and VIEW 0.
                If blnIsNewFile <> True Then
                    ' ListView.Clear removes columns as well as items, which is why
                    ' AddListviewColumns runs again before the rows are added.
                    lvdrfl.Clear()
                    arrParam = New System.Collections.ArrayList
                    arrParam.Add("INTID")
                    arrParam.Add("FLID")
                    arrParam.Add("UID")
                    arrValue = New System.Collections.ArrayList
                    arrValue.Add(2)
                    arrValue.Add(flid)
                    arrValue.Add(strUserId)
                    dsfolders = objDB.storeProcedureDataset("SELECTDRFL", arrParam, arrValue)
                    arrValue = Nothing
                    arrParam = Nothing

                    lvdrfl.BeginUpdate()
                    Dim lstvwitems_folders As New List(Of ListViewItem)
                    For intCount = 0 To dsfolders.Tables(0).Rows.Count - 1
                        ' Rows without LIST right are skipped. The icon index is looked up as
                        ' "AUM" plus ICONID in IconArrayMain, which gives -1 when the key is
                        ' absent. The size column stays empty for folders.
                        If FileFolderRight(dsfolders.Tables(0).Rows(intCount).Item("FOLDERID").ToString, modOpenvault.RIGHT.LIST) = True Then
                            Dim lstvwitm_folders As ListViewItem
                            lstvwitm_folders = New ListViewItem(dsfolders.Tables(0).Rows(intCount).Item("DFNAME").ToString)
                            lstvwitm_folders.ImageIndex = IconArrayMain.IndexOf("AUM" & dsfolders.Tables(0).Rows(intCount).Item("ICONID"))
                            lstvwitm_folders.ToolTipText = dsfolders.Tables(0).Rows(intCount).Item("DFNAME").ToString
                            lstvwitm_folders.Tag = dsfolders.Tables(0).Rows(intCount).Item("FOLDERID").ToString
                            lstvwitm_folders.SubItems.Add(dsfolders.Tables(0).Rows(intCount).Item("DFDESC").ToString) 'folder description
                            lstvwitm_folders.SubItems.Add("") ''folder size
                            lstvwitm_folders.SubItems.Add(dsfolders.Tables(0).Rows(intCount).Item("CRDATE").ToString) 'crdate
                            lstvwitm_folders.SubItems.Add(dsfolders.Tables(0).Rows(intCount).Item("SEID").ToString) 'securityid
                            lstvwitm_folders.SubItems.Add(dsfolders.Tables(0).Rows(intCount).Item("OWNERID").ToString) ''ownerid
                            lstvwitems_folders.Add(lstvwitm_folders)
                        End If
                    Next
                    AddListviewColumns()
                    lvdrfl.Items.AddRange(lstvwitems_folders.ToArray)
                    lvdrfl.EndUpdate()
                    Me.btnUp.Enabled = True
                    ' The command object is disposed once the dataset has been read.
                    objDB.sqlcmd.Dispose()
                ElseIf blnIsNewFile = True Then
                    lvdrfl.Clear()
                    arrParam = New System.Collections.ArrayList
                    arrParam.Add("INTID")
                    arrParam.Add("FID")
                    arrParam.Add("UID")
                    arrParam.Add("VIEW")
                    arrValue = New System.Collections.ArrayList
                    arrValue.Add(3)
                    arrValue.Add(flid)
                    arrValue.Add(strUserId)
                    arrValue.Add(0)
                    dsFiles = objDB.storeProcedureDataset("FILLFOLDERFILES", arrParam, arrValue)
                    arrValue = Nothing
                    arrParam = Nothing
                    ' The form is repainted without processing input, so no other handler runs
                    ' before the list is refilled.
                    Me.Update()
                    lvdrfl.BeginUpdate()
                    Dim strsize As String
                    Dim lstvwitem_files As New List(Of ListViewItem)
                    For intCount = 0 To dsFiles.Tables(0).Rows.Count - 1
                        'CHECK FOR USER RIGHTS
                        If FileFolderRight(dsFiles.Tables(0).Rows(intCount).Item("FFID").ToString, modOpenvault.RIGHT.LIST) = True Then
                            ' Rows with "FL" ids must pass FilterExtension on their name or are
                            ' skipped. Rows with "FD" ids get no size and an IconArrayMain icon;
                            ' all other rows get a size in KB.
                            If dsFiles.Tables(0).Rows(intCount).Item("FFID").ToString.StartsWith("FL") Then
                                If Not FilterExtension(dsFiles.Tables(0).Rows(intCount).Item("FNAME").ToString) Then Continue For
                            End If
                            Dim lstvwitm_files As ListViewItem
                            lstvwitm_files = New ListViewItem(dsFiles.Tables(0).Rows(intCount).Item("FNAME").ToString)
                            lstvwitm_files.Tag = dsFiles.Tables(0).Rows(intCount).Item("FFID").ToString
                            lstvwitm_files.SubItems.Add(dsFiles.Tables(0).Rows(intCount).Item("FDESC").ToString)
                            If dsFiles.Tables(0).Rows(intCount).Item("FFID").ToString.StartsWith("FD") Then
                                strsize = ""

                                lstvwitm_files.ImageIndex = IconArrayMain.IndexOf("AUM" & dsFiles.Tables(0).Rows(intCount).Item("ICONID"))
                            Else

                                ' CInt rounds half to even. For example, 1536 bytes gives 2 KB and
                                ' 2560 gives 2 KB. 300 or 512 bytes round to 0, and the "0" prefix
                                ' turns that into "1 KB".
                                strsize = CInt(Val(dsFiles.Tables(0).Rows(intCount).Item("FSIZE")) / 1024)
                                strsize = strsize & " KB"
                                If strsize.Substring(0, 1) = "0" Then strsize = "1" & " KB"
                                ' DOCTYPE "1" uses the "DVRTN" icon; other files get an icon by
                                ' extension, such as ".pdf".
                                If dsFiles.Tables(0).Rows(intCount).Item("DOCTYPE").ToString = "1" Then
                                    lstvwitm_files.ImageIndex = GetIconIDX(imgMainList, "DVRTN")
                                Else
                                    lstvwitm_files.ImageIndex = GetIconIDX(imgMainList, System.IO.Path.GetExtension(dsFiles.Tables(0).Rows(intCount).Item("FNAME").ToString()))
                                End If
                            End If
                            lstvwitm_files.ToolTipText = dsFiles.Tables(0).Rows(intCount).Item("FNAME").ToString
                            lstvwitm_files.SubItems.Add(strsize)
                            lstvwitm_files.SubItems.Add(dsFiles.Tables(0).Rows(intCount).Item("CRDATE").ToString) 'crdate
                            lstvwitm_files.SubItems.Add(dsFiles.Tables(0).Rows(intCount).Item("SEID").ToString) 'securityid
                            lstvwitm_files.SubItems.Add(dsFiles.Tables(0).Rows(intCount).Item("OWNERID").ToString) 'ownerid
                            lstvwitem_files.Add(lstvwitm_files)
                        End If
                    Next
                    AddListviewColumns()
                    lvdrfl.Items.AddRange(lstvwitem_files.ToArray)
                    lvdrfl.EndUpdate()
                    dsFiles.Dispose()
                    objDB.sqlcmd.Dispose()
                End If
            End If
            ' A new ListViewComparer on column 0, ascending, is assigned on every call, including
            ' when LIST was refused.
            lvdrfl.ListViewItemSorter = New ListViewComparer(0, SortOrder.Ascending)
            btnOk.Enabled = True
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())

        End Try


    End Sub

    Private Sub txtPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPath.Click
        Me.trvDir.Visible = False
    End Sub

    ''' <summary>
    ''' At the root, New raises NewCabinetFolder(False, "") and reloads the drawers. Deeper, it
    ''' needs the NEWFILE right on the last id segment, raises the event with the node's tag, and
    ''' reloads the list with blndra True so no node is appended. It then restores the paths from
    ''' the node and leaves blndra False.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Me.trvDir.Visible = False
        Try
            If Me.imgcmbDir.Text = "Melranex" Then
                RaiseEvent NewCabinetFolder(False, "")
                Me.lvdrfl.Clear()
                Call FillDrawer()
                strnamepath = "Melranex"
                strfolid = ""
                Exit Sub
            End If

            Dim strfolname As String = Me.trvDir.FocusedNode.Item(1)
            Dim strFolderPath As String = Me.trvDir.FocusedNode.Item(2)
            If FileFolderRight(strfolname.Substring(strfolname.LastIndexOf("\") + 1), modOpenvault.RIGHT.NEWFILE) = True Then
                RaiseEvent NewCabinetFolder(True, Me.trvDir.FocusedNode.Tag)
                blndra = True
                FillDrawerFolders(strfolname.Substring(strfolname.LastIndexOf("\") + 1), strFolderPath.Substring(strFolderPath.LastIndexOf("\") + 1))
                blndra = False
                strnamepath = strFolderPath
                strfolid = strfolname
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())

        End Try
    End Sub

    ''' <summary>
    ''' The combo entry is built from the focused node after the tree is rebuilt. If no node is
    ''' focused, the exception is caught and logged, and the path state is not reset.
    ''' </summary>
    Private Sub LoadHome()
        Try
            Me.trvDir.ClearNodes()

            FillDrawer()
            FillDocsvauttOnTree()
            Me.btnUp.Enabled = False
            imgcmbDir.Properties.Items.RemoveAt(1)
            imgcmbDir.Properties.Items.AddRange(New ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(trvDir.FocusedNode.GetValue(0), trvDir.FocusedNode.GetValue(0), trvDir.FocusedNode.StateImageIndex)})
            imgcmbDir.SelectedIndex = 1
            strnamepath = "Melranex"
            txtPath.Text = "Melranex"
            strfolid = ""
        Catch ex As Exception

            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Switches the list to List view; Details is re-enabled so the two buttons act as a toggle.
    ''' </summary>
    Private Sub btnList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnList.Click
        Try
            Me.lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            Me.lvdrfl.EndUpdate()
            Me.btnList.Enabled = False
            Me.btnDetails.Enabled = True
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())

        End Try
    End Sub

    ''' <summary>
    ''' Toggles the drop-down tree. On opening, it expands all nodes and focuses myNode, or else the
    ''' current node. That node is recorded in node1, which OnEnterDrawerFolder uses to restore
    ''' focus.
    ''' </summary>
    Private Sub imgCmbdir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgcmbDir.Click
        Try
            If Me.trvDir.Visible = False Then
                Me.trvDir.Visible = True
                Me.trvDir.ExpandAll()
                If Not myNode Is Nothing Then
                    node1 = myNode
                    Me.trvDir.FocusedNode = node1
                    Me.trvDir.Select()
                Else
                    node1 = Me.trvDir.FocusedNode
                    Me.trvDir.Select()
                End If
            Else
                Me.trvDir.Visible = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error = True Then MessageBox.Show(ex.ToString())
        End Try


    End Sub

End Class
