' Runs the vault browsing dialog. The Load handler decides admin rights, applies the skin and
' builds the shared image list, icon combo and key list through Filling_ImageCombo. It then fills
' the drawer list and the root tree node, and switches controls and the file type filter according
' to strOpenFor. FillDrawer and lvdrfl_Click share IconArrayMain, strnamepath and the item Tag
' prefixes ("FL" for files, "FD" for folders). FilterExtension tests names against StrFilterExt.
' Filling_ImageCombo must run before FillDrawer, because drawer icons are found by their position
' in IconArrayMain.
Imports System.IO
Imports DVCommon

Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm


    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Single quotes in the user id are doubled so the id stays inside the quoted literal.
            ' Any scalar result other than "-1" counts as membership of group GR0001 and marks the
            ' user as admin.
            If CStr(objDB.cmdExecuteScalar("SELECT USERID FROM USERGROUP WHERE " & _
                                      "USERID='" & Replace(strUserId, "'", "''") & "' AND GROUPID='GR0001'", False)) <> "-1" Then
                blnIsAdmin = True
            End If

            createRegistry()
            ' Client modes read the skin from the current user's registry hive and server modes
            ' from the local machine hive. Any other caller keeps the default skin.
            If IntCallFrom = OpenVaultCallFrom.Client OrElse IntCallFrom = OpenVaultCallFrom.Retention_Client Then
                modOpenvault.SkinSettings(Me, Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("Skin"))

            ElseIf IntCallFrom = OpenVaultCallFrom.Server OrElse IntCallFrom = OpenVaultCallFrom.Retention_Server Then
                modOpenvault.SkinSettings(Me, Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("Skin"))

            End If
            btnCreateLink.Enabled = False
            LoadApplicationIcon(Me)
            btnList.Enabled = False
            btnDetails.Enabled = True

            ' IconArrayMain must exist before Filling_ImageCombo, which appends one key per image
            ' so that a key's position equals its image index.
            IconArrayMain = New ArrayList
            Filling_ImageCombo()
            imgcmbDir.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
            imgcmbDir.SelectedIndex = 1
            txtPath.Properties.ReadOnly = True
            FillDefaultFilterType()
            GetShortcut()
            trvDir.Visible = False
            trvDir.Columns(0).Width = 200
            lvdrfl.View = System.Windows.Forms.View.List
            FillDrawer()
            FillDocsvauttOnTree()
            ' node1 keeps the root node that FillDocsvauttOnTree just focused.
            node1 = trvDir.FocusedNode
            ' Select only takes focus while the tree is visible, so the tree is shown for the call
            ' and hidden again.
            trvDir.Visible = True
            trvDir.Select()
            trvDir.Visible = False
            lkupFileType.Enabled = True

            Select Case strOpenFor

                Case "SCAN"
                    lvdrfl.MultiSelect = False
                    blnIsNewFile = False
                    btnOk.Text = My.Resources.Button_OpenHotkey
                    ' EnableDisableTextbox clears lkupFileType.EditValue, so the filter value must
                    ' be set after this call and not before it.
                    EnableDisableTextbox(False)
                    lkupFileType.EditValue = "*.*"
                    StrFilterExt = "*.*"
                    ' Only the retention callers lose the New button in scan mode. Other scan
                    ' callers keep it.
                    If IntCallFrom = OpenVaultCallFrom.Retention_Client OrElse IntCallFrom = OpenVaultCallFrom.Retention_Server Then
                        btnNew.Enabled = False
                    End If
                Case "SEARCH"
                    lvdrfl.MultiSelect = False
                    blnIsNewFile = False
                    btnOk.Text = My.Resources.Button_OpenHotkey
                    EnableDisableTextbox(False)
                    lkupFileType.EditValue = "*.*"
                    StrFilterExt = "*.*"

                Case "QSEARCH"
                    lvdrfl.MultiSelect = False
                    blnIsNewFile = False
                    btnOk.Text = My.Resources.Button_OpenHotkey
                    EnableDisableTextbox(False)
                    btnNew.Enabled = False
                    lkupFileType.EditValue = "*.*"
                    StrFilterExt = "*.*"

                Case "RELATION"
                    ' Relation and task modes allow several items to be picked at once. Most other
                    ' modes limit the list to one item.
                    lvdrfl.MultiSelect = True
                    btnOk.Text = My.Resources.Button_CreateHotkey
                    txtPath.Properties.ReadOnly = True
                    txtFileName.Visible = False
                    lkupFileType.EditValue = "*.*"
                    StrFilterExt = "*.*"

                Case "TASK"
                    lvdrfl.MultiSelect = True
                    btnOk.Text = My.Resources.Button_Add
                    txtPath.Properties.ReadOnly = True
                    txtFileName.Visible = False
                    btnNew.Enabled = False
                    lkupFileType.Enabled = False
                    lblType.Enabled = False
                    lkupFileType.EditValue = "*.*"
                    StrFilterExt = "*.*"

                Case "ADDINS_O"
                    lvdrfl.MultiSelect = False
                    btnOk.Text = My.Resources.Button_Save
                    txtPath.Properties.ReadOnly = True
                    ' With several files being saved, the single name box is locked so one name
                    ' isn't applied to all of them.
                    If blnMultiple = True Then
                        txtFileName.Properties.ReadOnly = True
                    End If
                    ' The name box takes the place and size of the hidden path box.
                    txtFileName.Location = txtPath.Location
                    txtFileName.Size = txtPath.Size
                    txtFileName.Visible = True
                    txtPath.Visible = False
                    ' The name is split for editing. For example "report.docx" gives Text "report"
                    ' and Tag ".docx", and strFileName becomes "report".
                    txtFileName.Text = Path.GetFileNameWithoutExtension(strFileName)
                    txtFileName.Tag = Path.GetExtension(strFileName)
                    strFileName = Path.GetFileNameWithoutExtension(strFileName)
                    lkupFileType.EditValue = "*.*"
                    lkupFileType.Enabled = False
                    btnNew.Visible = True
                Case "ADDINS"
                    lvdrfl.MultiSelect = False
                    btnOk.Text = My.Resources.Button_Save
                    txtPath.Properties.ReadOnly = True
                    If blnMultiple = True Then
                        txtFileName.Properties.ReadOnly = True
                    End If
                    txtFileName.Location = txtPath.Location
                    txtFileName.Size = txtPath.Size
                    txtFileName.Visible = True
                    txtPath.Visible = False
                    txtFileName.Text = Path.GetFileNameWithoutExtension(strFileName)
                    txtFileName.Tag = Path.GetExtension(strFileName)
                    strFileName = Path.GetFileNameWithoutExtension(strFileName)
                    lkupFileType.EditValue = "*.*"
                    lkupFileType.Enabled = False
                    lblType.Enabled = False
                    btnNew.Visible = True

                Case "ADDINSVIEW"
                    lvdrfl.MultiSelect = False
                    btnOk.Text = My.Resources.Button_OpenHotkey
                    txtPath.Properties.ReadOnly = True
                    ' The filter shown and the filter used both come from strOutlookFilter.
                    lkupFileType.EditValue = strOutlookFilter
                    StrFilterExt = strOutlookFilter
                    txtFileName.Visible = False

                Case "APPEND_PDF_VISAGE"
                    lvdrfl.MultiSelect = False
                    btnOk.Text = My.Resources.Button_OpenHotkey
                    txtPath.Properties.ReadOnly = True
                    txtFileName.Visible = False
                    lkupFileType.EditValue = "*.pdf"
                    ' The casing differs from the shown value, but FilterExtension compares in
                    ' upper case, so both match ".pdf" files.
                    StrFilterExt = "*.Pdf"
                    txtFileName.Text = strFileName
                Case "MERGE_PDF"
                    lvdrfl.MultiSelect = True
                    btnNew.Enabled = False
                    btnOk.Text = My.Resources.Button_OpenHotkey
                    txtPath.Properties.ReadOnly = True
                    txtFileName.Visible = False
                    lkupFileType.EditValue = "*.pdf"
                    StrFilterExt = "*.Pdf"
            End Select

            ' "DV" means start at the root. Any other value is tried as a start location, and if
            ' FillDefaultData fails the dialog falls back to the root label with Up disabled.
            If DefaultLocation <> "DV" Then
                If FillDefaultData(DefaultLocation, "") Then
                    trvdir_Click(sender, e)
                Else
                    strnamepath = "Melranex"
                    txtPath.Text = "Melranex"
                    btnUp.Enabled = False

                End If
            Else
                strnamepath = "Melranex"
                txtPath.Text = "Melranex"
                btnUp.Enabled = False


            End If


        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub EnableDisableTextbox(ByVal blnStatus As Boolean)
        Try
            ' Passing True makes the path editable and shows the name and type controls. Passing
            ' False hides and locks them. The type value is cleared in both cases.
            txtPath.Properties.ReadOnly = Not blnStatus
            txtFileName.Visible = blnStatus
            lkupFileType.Enabled = blnStatus
            lkupFileType.EditValue = ""
            lblType.Enabled = blnStatus
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub Filling_ImageCombo()
        Try
            '***********Icon Filling************
            trvDir.StateImageList = imgMainList
            Dim I_pos As Integer
            Dim dsTemp As DataSet
            ' I_pos is the number of images already in the list, which is also the index the
            ' embedded icon will get.
            I_pos = imgMainList.Images.Count
            iconCombo.SmallImages = imgMainList
            NavBarControl1.LargeImages = imgMainList
            lvdrfl.SmallImageList = imgMainList
            lvdrfl.LargeImageList = imgMainList
            imgcmbDir.Properties.SmallImages = imgMainList
            imgcmbDir.Properties.LargeImages = imgMainList

            iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, 0)})
            ' Index 0 gets the key 0 and the other existing images get "" keys. IconArrayMain
            ' therefore stays in step with the image indexes.
            IconArrayMain.Add(0)


            ' The loop runs Count - 1 times for images 1 to Count - 1. For example, with 3 images
            ' it adds combo items 1 and 2.
            For countIcons As Int16 = 0 To imgMainList.Images.Count - 2
                iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", countIcons + 1, countIcons + 1)})
                IconArrayMain.Add("")
            Next countIcons
            Dim img As Icon
            Dim ResourcesName As String

            ResourcesName = System.Reflection.Assembly.GetExecutingAssembly().GetName.Name.ToString
            Dim IconName As String = "rtn.ico"
            ' The embedded icon is looked up in the namespace of the modOpenvault type and then
            ' appended at index I_pos under the key "DVRTN".
            Dim strm = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(modOpenvault), IconName)
            img = New Icon(strm)
            imgMainList.Images.Add(img)
            iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", I_pos, I_pos)})
            IconArrayMain.Add("DVRTN")
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Clear()
            arrValue.Clear()

            dsTemp = New DataSet
            ' ICONLIST takes no parameters, which is why both lists are cleared just before the
            ' call.
            dsTemp = objDB.storeProcedureDataset("ICONLIST", arrParam, arrValue, Nothing, Nothing, Nothing, Nothing)
            Dim msIcon As MemoryStream
            For I As Int16 = 0 To dsTemp.Tables(0).Rows.Count - 1
                If Not IsDBNull(dsTemp.Tables(0).Rows(I).Item("ICON")) Then
                    ' Each icon is loaded in its own Try, so one unreadable image is logged and
                    ' the rest still load.
                    Try
                        Dim FolderImage() As Byte = DirectCast(dsTemp.Tables(0).Rows(I).Item("ICON"), Byte())
                        msIcon = New MemoryStream(FolderImage)
                        imgMainList.Images.Add(Image.FromStream(msIcon))
                        ' The expected index is I_pos + 1 + I. For example, with I_pos = 3 the
                        ' first database icon is at 4 with the key "AUM" plus its ICONID.
                        iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", I_pos + 1 + I, I_pos + 1 + I)})
                        IconArrayMain.Add("AUM" & dsTemp.Tables(0).Rows(I).Item("ICONID"))
                    Catch ex As Exception
                        WriteLog(ex.ToString)
                        If show_error Then MessageBox.Show(ex.ToString)
                    End Try
                End If


            Next

            '***********Icon filling Ends
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try


    End Sub

    ' This sub will fills the Root Node(Melranex in Tree) when the form called 
    Private Sub FillDocsvauttOnTree()
        Try
            Dim nd1 As DevExpress.XtraTreeList.Nodes.TreeListNode
            ' Parent -1 makes this a top-level node. State image 2 matches the image used for the
            ' root in the directory combo.
            nd1 = trvDir.AppendNode(New Object() {"Melranex"}, -1, -1, -1, 2)
            ' Tag and column 1 hold the root id "0" and column 2 holds its display path.
            nd1.Tag = "0"
            nd1(1) = "0"
            nd1(2) = "Melranex"
            ' Focusing the node lets the Load handler read it back as node1.
            trvDir.SetFocusedNode(nd1)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ' Filters the files based on the file type
    Private Function FilterExtension(ByVal fname As String) As Boolean
        Try

            Dim strExt As String
            strExt = Path.GetExtension(fname)
            ' When the text after the last dot of the filter is "*", the extension is replaced by
            ' "*". Any file then matches, even one with no extension.
            If StrFilterExt.Substring(StrFilterExt.LastIndexOf(".") + 1).ToUpper(Cl_En) = "*" Then
                strExt = "*"
            End If
            ' Without a wildcard filter, a file with no extension never matches.
            If strExt = "" Then
                Return False
            End If
            ' This is a substring test on the upper-cased filter. For example "*.PDF" contains
            ' ".PDF", so "a.pdf" returns True.
            If InStr(StrFilterExt.ToUpper(Cl_En), strExt.ToUpper(Cl_En)) > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' After an exception the function ends without a Return and so yields False, the
            ' Boolean default.
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ' Fills the drawers in the list view
    Private Sub FillDrawer()
        Try
            Dim dsDrawer As DataSet
            Dim ListItem As System.Windows.Forms.ListViewItem
            ' ListView.Clear removes the columns as well as the items, which is why
            ' AddListviewColumns rebuilds them further down.
            lvdrfl.Clear()
            arrParam = New ArrayList
            arrParam.Add("INTID")
            arrParam.Add("FLID")
            arrParam.Add("UID")
            arrValue = New ArrayList
            ' INTID 1 and FLID 0 are sent with the current user id to fetch the top-level drawers.
            arrValue.Add(1)
            arrValue.Add(0)
            arrValue.Add(strUserId)
            dsDrawer = objDB.storeProcedureDataset("SELECTDRFL", arrParam, arrValue, Nothing, Nothing, Nothing, Nothing)
            ' The shared parameter lists are released so the next stored procedure call starts
            ' from new lists.
            arrValue = Nothing
            arrParam = Nothing

            ' BeginUpdate and the single AddRange keep the list from redrawing once per row.
            lvdrfl.BeginUpdate()
            Dim itmList As New List(Of System.Windows.Forms.ListViewItem)
            For i As Int32 = 0 To dsDrawer.Tables(0).Rows.Count - 1
                ' Drawers the user lacks the LIST right for are skipped.
                If FileFolderRight(dsDrawer.Tables(0).Rows(i).Item("FOLDERID").ToString, modOpenvault.RIGHT.LIST, Nothing) Then
                    ListItem = New System.Windows.Forms.ListViewItem(dsDrawer.Tables(0).Rows(i).Item("DFNAME").ToString)
                    'adding icon images
                    ListItem.ImageIndex = IconArrayMain.IndexOf("AUM" & dsDrawer.Tables(0).Rows(i).Item("ICONID"))
                    ' The Tag holds the folder id, and lvdrfl_Click reads it back by its prefix.
                    ListItem.Tag = dsDrawer.Tables(0).Rows(i).Item("FOLDERID").ToString
                    ListItem.ToolTipText = dsDrawer.Tables(0).Rows(i).Item("DFNAME").ToString
                    ' Adding the Subitems 
                    ListItem.SubItems.Add(dsDrawer.Tables(0).Rows(i).Item("DFDESC").ToString)

                    ' The size column stays empty for drawers. SEID and OWNERID are stored past
                    ' the four visible columns.
                    ListItem.SubItems.Add("")
                    ListItem.SubItems.Add(dsDrawer.Tables(0).Rows(i).Item("CRDATE").ToString)
                    ListItem.SubItems.Add(dsDrawer.Tables(0).Rows(i).Item("SEID").ToString)
                    ListItem.SubItems.Add(dsDrawer.Tables(0).Rows(i).Item("OWNERID").ToString)
                    itmList.Add(ListItem)
                End If
            Next
            Call AddListviewColumns()
            lvdrfl.Items.AddRange(itmList.ToArray)
            lvdrfl.EndUpdate()
            dsDrawer.Dispose()
            objDB.sqlcmd.Dispose()
            ' Create modes and quick search may confirm with only a drawer selected, so OK is
            ' enabled for them.
            If btnOk.Text = My.Resources.Button_CreateHotkey Or btnOk.Text = My.Resources.Button_Create Then
                btnOk.Enabled = True

            End If
            If strOpenFor = "QSEARCH" Then
                btnOk.Enabled = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Adds listview header for the list view 
    Public Sub AddListviewColumns()
        Try
            ' Columns that already exist are kept, so repeated calls don't add duplicate headers.
            If lvdrfl.Columns.Count > 0 Then
                Exit Sub
            End If
            lvdrfl.Columns.Clear()
            lvdrfl.Columns.Add(My.Resources.Cap_Name, 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add(My.Resources.Cap_Description, 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add(My.Resources.Cap_Size, 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add(My.Resources.Cap_Created, 150, HorizontalAlignment.Left)


        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub frmOpenVault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Try
            ' Any click on the form itself hides the folder tree.
            trvDir.Visible = False

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    Private Sub lvdrfl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.Click
        trvDir.Visible = False
        Try
            If lvdrfl.Items.Count = 0 Then
                btnCreateLink.Enabled = False

            End If
            ' The selected file id is recorded only when exactly one "FL" item is selected.
            If lvdrfl.SelectedItems.Count = 1 Then
                If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                    strFileIdSelected = lvdrfl.SelectedItems(0).Tag.ToString
                End If
            End If

            If lvdrfl.SelectedItems.Count > 0 Then
                ' Links can be created from a folder ("FD") and not from a file ("FL"). The state
                ' is decided by the first selected item.
                If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FD") Then
                    btnCreateLink.Enabled = True
                ElseIf lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                    btnCreateLink.Enabled = False
                End If
                Dim strPID As String = lvdrfl.SelectedItems(0).Tag
                Dim strPD As String = lvdrfl.SelectedItems(0).Text
                ' The path shown joins the current location with the clicked item's text,
                ' separated by a backslash.
                txtPath.Text = strnamepath & "\" & lvdrfl.SelectedItems(0).Text
            End If

            If lvdrfl.SelectedItems.Count > 0 Then
                If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                    ' When several files are being saved under ADDINS_O, the name box keeps its
                    ' given name and is not overwritten by the clicked file.
                    If strOpenFor <> "ADDINS_O" OrElse (strOpenFor = "ADDINS_O" AndAlso blnMultiple = False) Then
                        txtFileName.Text = Path.GetFileNameWithoutExtension(lvdrfl.SelectedItems(0).Text)
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
