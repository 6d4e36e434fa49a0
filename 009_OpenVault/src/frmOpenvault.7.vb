' Manages the form's navigation-bar shortcuts and the folder tree that a shortcut restores. Each
' shortcut is a NavBarItem whose Tag holds a folder ID, and the item tagged "DV" is the home
' entry. AddShortCut saves a new shortcut to XML and to a per-user registry value, and
' RemoveShortcut rebuilds that saved list from the links that remain. Clicking a link runs
' FillDefaultData, which turns the ID into a path and rebuilds trvDir; if that fails, the shortcut
' is removed through the shared itemToRemove field. The list-view handlers turn btnCreateLink on
' or off by the FD, DR or FL prefix of the selected item's Tag.
Imports System.Security
Imports Microsoft.VisualBasic.FileIO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DVCommon

Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Shortcut "
    ''' <summary>
    ''' Adds a shortcut without checking for duplicates and without saving it. An image index of -1
    ''' or 0 becomes image 0, and the root caption literal always gets image 2.
    ''' </summary>
    Private Sub FillShortCut(ByVal strCaption As String, ByVal strID As String, ByVal imgIndex As Integer)
        Try
            Dim itemShortcut As DevExpress.XtraNavBar.NavBarItem = NavBarControl1.Items.Add()
            If strCaption = "Melranex" Then
                itemShortcut.LargeImageIndex = 2
            Else
                If imgIndex = -1 Or imgIndex = 0 Then
                    itemShortcut.LargeImageIndex = 0
                Else
                    itemShortcut.LargeImageIndex = imgIndex
                End If
            End If
            itemShortcut.Caption = strCaption
            itemShortcut.Tag = strID
            NavBarControl1.ActiveGroup.ItemLinks.Add(itemShortcut)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds a shortcut the user chose and saves it. Unlike FillShortCut, an index of -1 is passed
    ''' on as it is. A Tag that is already in the active group shows message A1 and returns before
    ''' anything is linked or saved.
    ''' </summary>
    Private Sub AddShortCut(ByVal strCaption As String, ByVal strID As String, ByVal imgIndex As Integer)
        Try
            Dim itemShortcut As DevExpress.XtraNavBar.NavBarItem = NavBarControl1.Items.Add()
            If strCaption = "Melranex" Then
                itemShortcut.LargeImageIndex = 2
            Else
                If imgIndex = 0 Then
                    itemShortcut.LargeImageIndex = 0
                Else
                    itemShortcut.LargeImageIndex = imgIndex
                End If
            End If
            itemShortcut.Caption = strCaption
            itemShortcut.Tag = strID
            ' Duplicates are found by Tag, not by caption, so two folders with the same name but
            ' different IDs can both be added.
            For j As Short = NavBarControl1.ActiveGroup.ItemLinks.Count - 1 To 0 Step -1
                If CType(NavBarControl1.ActiveGroup.ItemLinks.Item(j).Item, DevExpress.XtraNavBar.NavElement).Tag.ToString = itemShortcut.Tag Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A1"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Next
            NavBarControl1.ActiveGroup.ItemLinks.Add(itemShortcut)
            'shortcut saving to editXml
            XMLFlags.editXml("shortcut", CStr(itemShortcut.Tag), True)
            'add shortcuts to the registry key shortcuts
            Dim strShortcutToAdd As String
            ' The saved value is a list of IDs, each preceded by "@", so appending keeps earlier
            ' entries: "@FD1" becomes "@FD1@FD2". If the subkey is missing, regKey is Nothing and
            ' the catch block logs the error after the XML has already been updated.
            Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\MELRANEX\DVSB", True)
            strShortcutToAdd = CStr(regKey.GetValue("shortcut"))
            regKey.SetValue("shortcut", strShortcutToAdd + "@" & itemShortcut.Tag)
            End Using
            Me.btnCreateLink.Enabled = False
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A right-click on a link records it in itemToRemove and opens the shortcut popup. The home
    ''' item is recorded too but returns before the menu opens. RemoveShortcut checks for "DV" as
    ''' well, so the home item is never removed.
    ''' </summary>
    Private Sub NavBarControl1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NavBarControl1.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim hit As DevExpress.XtraNavBar.NavBarHitInfo = NavBarControl1.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
                Select Case hit.HitTest
                    Case DevExpress.XtraNavBar.NavBarHitTest.LinkCaption, DevExpress.XtraNavBar.NavBarHitTest.LinkImage, DevExpress.XtraNavBar.NavBarHitTest.Link
                        If Not (hit.Link.Item Is Nothing) Then
                            itemToRemove = hit.Link.Item
                        End If
                        If CType(hit.Link.Item, DevExpress.XtraNavBar.NavBarItem).Tag = "DV" Then
                            Exit Sub
                        End If
                        Me.btnAdd.Enabled = False
                        Me.btnRemove.Enabled = True
                        Me.NavBarControl1.ActiveGroup.SelectedLink = hit.Link
                        Me.popMenuShortcut.ShowPopup(Control.MousePosition)
                End Select
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
        End Try
    End Sub

    Private Sub btnRemove_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnRemove.ItemClick
        Try
            RemoveShortcut()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The home item reloads the home view. Any other item rebuilds the tree through
    ''' FillDefaultData and then refreshes through trvdir_Click. If the folder can't be resolved,
    ''' the user is warned with A2 and the shortcut is removed.
    ''' </summary>
    Private Sub NavBarControl1_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles NavBarControl1.LinkClicked
        Try
            If CType(e.Link.Item, DevExpress.XtraNavBar.NavBarItem).Tag = "DV" Then
                LoadHome()
            Else
                If FillDefaultData(CType(e.Link.Item, DevExpress.XtraNavBar.NavBarItem).Tag, "CREATESHORTCUT") Then
                    trvdir_Click(sender, e)
                Else
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A2"), strDVTitleClient.ToString, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    itemToRemove = e.Link.Item
                    RemoveShortcut()
                End If
            End If
            Me.btnCreateLink.Enabled = False
            ' The item's string form is compared with the root caption literal. Outside the root,
            ' OK is enabled only when the button is in a create mode, and QSEARCH below turns it
            ' on in every case.
            If CType(e.Link.Item, DevExpress.XtraNavBar.NavBarItem).ToString.Trim <> "Melranex" Then
                If Me.btnOk.Text = My.Resources.Button_CreateHotkey Or Me.btnOk.Text = My.Resources.Button_Create Then
                    Me.btnOk.Enabled = True
                End If
            Else
                ' At the root, a first list item with a non-empty Tag is deselected so that the
                ' root itself can't be confirmed.
                If Len(lvdrfl.Items(0).Tag) > 0 Then
                    lvdrfl.Items(0).Selected = False
                    Me.btnOk.Enabled = False
                End If
                If Me.btnOk.Text = My.Resources.Button_CreateHotkey Or Me.btnOk.Text = My.Resources.Button_Create Then
                    Me.btnOk.Enabled = False
                End If
            End If
            If strOpenFor = "QSEARCH" Then
                Me.btnOk.Enabled = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region " Functions "

    ''' <summary>
    ''' GetPath(strID, "N") returns "ids&gt;names", each side split on backslashes. For example,
    ''' "F1\F2&gt;Root\Sub" gives the IDs {F1, F2} and the names {Root, Sub}. A first ID of "FALSE",
    ''' in any case, means the ID is unresolved: the function returns False without touching the
    ''' tree. Otherwise it refills trvDir and adds one node per segment. It returns True on success
    ''' and False on any exception.
    ''' </summary>
    Private Function FillDefaultData(ByVal strID As String, Optional ByVal callFrom As String = "") As Boolean
        Dim strNodeIdArray() As String
        Dim strPathArray() As String
        Dim strDisplayPath() As String
        Dim strCompletePath As String
        Dim i As Short
        Dim oNode As TreeListNode
        FillDefaultData = True
        Try
            strCompletePath = GetPath(strID, "N")
            strDisplayPath = strCompletePath.Split(CChar(">"))

            ' If the path has no ">", index 1 is out of range, and the catch block returns False.
            strPathArray = CStr(strDisplayPath(1)).Split(CChar("\"))
            strNodeIdArray = CStr(CStr(strDisplayPath(0))).Split(CChar("\"))
            If strNodeIdArray(0).ToUpper(Cl_En) = "FALSE" Then
                FillDefaultData = False
                Exit Function
            End If
            Me.trvDir.ClearNodes()
            FillDocsvauttOnTree()

            For i = 0 To strPathArray.Length - 1
                If i = 0 Then
                    ' The root's icon is found by looking up "AUM" plus ICONID from
                    ' FOLDERSTRUCTURE in IconArrayMain. The ID's quotes are doubled for the SQL
                    ' literal. An icon that isn't found gives -1.
                    nidx = IconArrayMain.IndexOf("AUM" & objDB.cmdExecuteScalar("SELECT ICONID  FROM FOLDERSTRUCTURE WHERE FOLDERID ='" + strNodeIdArray(i).Replace("'", "''") + "'", False))
                ElseIf callFrom = "" Then
                    nidx = 1
                ElseIf callFrom = "CREATESHORTCUT" Then
                    nidx = IconArrayMain.IndexOf("AUM" & objDB.cmdExecuteScalar("SELECT ICONID  FROM FOLDERSTRUCTURE WHERE FOLDERID ='" + strNodeIdArray(i).Replace("'", "''") + "'", False))
                End If
                ' The parent is the focused node. Each new node is focused at the end of its pass,
                ' so the segments nest into a single chain.
                oNode = Me.trvDir.AppendNode(New Object() {strPathArray(CShort(i))}, Me.trvDir.FocusedNode.Id, -1, -1, nidx)
                oNode.HasChildren = True
                oNode.Tag = strNodeIdArray(i)
                oNode(0) = strPathArray(CShort(i))
                If i = 0 Then
                    ' Column 1 builds the ID path and column 2 builds the display path, and
                    ' Replace collapses doubled backslashes. For example, the root gives "\F1",
                    ' then the child gives "\F1\F2". Column 3 is set only on the root.
                    oNode(1) = Replace("\" & strNodeIdArray(i), "\\", "\")
                    oNode(2) = "Melranex" & Replace("\" & strPathArray(i), "\\", "\")
                    oNode(3) = strNodeIdArray(i)
                Else
                    oNode(1) = Replace(trvDir.FocusedNode(1) & "\" & strNodeIdArray(i), "\\", "\")
                    oNode(2) = Replace(Me.trvDir.FocusedNode(2) & "\" & strPathArray(i), "\\", "\")
                End If
                Me.trvDir.SetFocusedNode(oNode)
            Next
            ' The combo's second entry is replaced by the deepest node and selected. With fewer
            ' than two entries, RemoveAt throws and the function returns False.
            imgcmbDir.Properties.Items.RemoveAt(1)
            imgcmbDir.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(CType(trvDir.FocusedNode.GetValue(0), String), trvDir.FocusedNode.GetValue(0), Me.trvDir.FocusedNode.StateImageIndex)})
            imgcmbDir.SelectedIndex = 1

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
            FillDefaultData = False
        End Try
    End Function

    ''' <summary>
    ''' Expands node and focuses the first child whose column-0 text matches strPath, ignoring case
    ''' under Cl_En. If no child matches, the focus doesn't change.
    ''' </summary>
    Private Sub SetNode(ByVal node As TreeListNode, ByVal strPath As String)
        Try
            Dim childNode As TreeListNode
            node.Expanded = True
            For Each childNode In node.Nodes
                If StrComp(childNode.GetDisplayText(0).ToString.ToUpper(Cl_En), strPath.ToUpper(Cl_En)) = 0 Then
                    trvDir.SetFocusedNode(childNode)
                    Exit For
                End If
            Next
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only a single selected folder (FD) can become a shortcut, and only after the READ right
    ''' check. Without that right, message A10 is shown and blnPath is cleared. Selecting a file
    ''' (FL) just disables the button.
    ''' </summary>
    Private Sub btnCreateLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateLink.Click
        Try
            If Me.lvdrfl.SelectedItems.Count = 1 Then
                If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FD") Then
                    If lvdrfl.SelectedItems(0).Selected Then
                        If Not FileFolderRight(CStr(lvdrfl.SelectedItems(0).Tag), modOpenvault.RIGHT.READ, Nothing) Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            blnPath = False
                            Exit Sub
                        End If
                        Me.btnCreateLink.Enabled = True
                        AddShortCut(lvdrfl.SelectedItems(0).Text, lvdrfl.SelectedItems(0).Tag, lvdrfl.SelectedItems(0).ImageIndex)
                        Me.btnCreateLink.Enabled = False
                    End If
                ElseIf lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                    Me.btnCreateLink.Enabled = False
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the chosen item, then rewrites both stores with the IDs from the links still in the
    ''' active group. Storing the full list replaces the old value instead of editing it.
    ''' </summary>
    Private Sub RemoveShortcut()
        Try
            If Not itemToRemove Is Nothing Then
                If CType(itemToRemove, DevExpress.XtraNavBar.NavBarItem).Tag = "DV" Then
                    Exit Sub
                End If
                itemToRemove.Dispose()
                Dim strShortcutToremove As String = ""
                ' Walking backwards and prepending keeps the link order: links A, B give "A@B@".
                For j As Short = NavBarControl1.ActiveGroup.ItemLinks.Count - 1 To 0 Step -1
                    strShortcutToremove = CType(NavBarControl1.ActiveGroup.ItemLinks.Item(j).Item, DevExpress.XtraNavBar.NavElement).Tag.ToString + "@" + strShortcutToremove
                Next
                ' Drops the trailing "@", so "A@B@" becomes "A@B". Unlike the append in
                ' AddShortCut, this list has no leading separator. With no links left, Substring
                ' throws and the catch block leaves the registry unchanged.
                strShortcutToremove = strShortcutToremove.Substring(0, strShortcutToremove.Length - 1)
                editXml("shortcut", strShortcutToremove, False)
                Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\MELRANEX\DVSB", True)
                    regKey.SetValue("shortcut", strShortcutToremove)
                End Using
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The button is enabled only when the first list item is selected and its Tag starts with FD
    ''' or DR. Any other selected item disables it. A selected first item with another prefix leaves
    ''' it as it was.
    ''' </summary>
    Private Sub lvdrfl_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseDown
        Try
            If lvdrfl.SelectedItems.Count = 0 Then
                Exit Sub
            End If
            If lvdrfl.Items(0).Selected Then
                '................FOLDER PANEL MAIN FOLDER DV.....
                If Convert.ToString(lvdrfl.Items(0).Tag).StartsWith("FD") OrElse Convert.ToString(lvdrfl.Items(0).Tag).StartsWith("DR") Then
                    Me.btnCreateLink.Enabled = True
                End If
            Else
                Me.btnCreateLink.Enabled = False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' After an arrow key, the first selected item decides: FD or DR enables the button, FL
    ''' disables it, and any other prefix leaves it unchanged. With nothing selected,
    ''' SelectedItems(0) throws and the error is logged.
    ''' </summary>
    Private Sub lvdrfl_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyUp
        Try
            If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                If lvdrfl.Items(lvdrfl.SelectedItems(0).Index).Selected Then
                    If (lvdrfl.Items(lvdrfl.SelectedItems(0).Index).Tag.ToString.StartsWith("FD") Or lvdrfl.Items(lvdrfl.SelectedItems(0).Index).Tag.ToString.StartsWith("DR")) Then
                        Me.btnCreateLink.Enabled = True
                    ElseIf lvdrfl.Items(lvdrfl.SelectedItems(0).Index).Tag.ToString.StartsWith("FL") Then
                        Me.btnCreateLink.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Puts the tree's focus back on myNode, when it is set, and then returns keyboard focus to the
    ''' list.
    ''' </summary>
    Private Sub lvdrfl_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvdrfl.MouseHover
        Try
            If Not myNode Is Nothing Then
                Me.trvDir.FocusedNode = myNode
                Me.trvDir.Select()
            End If
            Me.lvdrfl.Select()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The tooltip shows the full name path, once strnamepath has been set.
    ''' </summary>
    Private Sub txtPath_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPath.MouseMove
        Try
            If Not strnamepath Is Nothing Then
                txtPath.ToolTip = strnamepath
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

End Class
