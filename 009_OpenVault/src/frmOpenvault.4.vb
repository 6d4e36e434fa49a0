' Drives the confirm step of a DevExpress dialog that browses a tree (trvDir) and a list (lvdrfl)
' whose items carry Tag prefixes such as FL and FD. Double-click and Enter on the list either step
' into the item through OnEnterDrawerFolder or, for FL items, call btnOk_Click directly, so mouse,
' keyboard and button share one confirmation path. btnOk_Click checks rights through
' FileFolderRight. Then, according to strOpenFor, it appends ID and name paths to arrIDPath and
' arrNamePath, fills SecurityID and OwnerID, and sets DialogResult to OK. blnPath, cleared after a
' failed rights check, makes the next OK press write a registry marker and disable OK instead of
' choosing.
Imports DVCommon.ModMain
Imports System.Windows.Forms
Imports System.Drawing
Imports DevExpress.XtraEditors
Imports System.IO

Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Steps into the double-clicked item after a LIST rights check. A refusal shows A10 and clears
    ''' blnPath, so the next OK press takes the marker path in btnOk_Click. Tag is read only after
    ''' the check passes, so a refused item never reaches the FL test at the end.
    ''' </summary>
    Private Sub lvdrfl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.DoubleClick
        Dim Tag As String = ""
        Try
            If Me.lvdrfl.SelectedItems.Count = 0 Then Exit Sub
            If Me.lvdrfl.SelectedItems(0).Selected = True Then
                Dim strIDPath As String = ""
                If strIDPath.Length <> 0 AndAlso strIDPath.ToString <> "-1" Then
                    If Not FileFolderRight(strIDPath, modOpenvault.RIGHT.LIST, Nothing) Then
                        XtraMessageBox.Show(Me, Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        blnPath = False
                        Exit Sub
                    End If
                Else
                    If Not FileFolderRight(Me.lvdrfl.SelectedItems(0).Tag, modOpenvault.RIGHT.LIST, Nothing) Then
                        XtraMessageBox.Show(Me, Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        blnPath = False
                        Exit Sub
                    End If
                End If

                Tag = Me.lvdrfl.SelectedItems(0).Tag
            End If
            ' Create-link is turned off on entering, and the check below also keeps it off when
            ' the entered item has no contents.
            btnCreateLink.Enabled = False
            OnEnterDrawerFolder()
            ' Puts tree focus back on myNode when it is not already focused, because btnOk_Click
            ' falls back to trvDir.FocusedNode when no list item is selected.
            If Not myNode Is Nothing Then
                If myNode.Focused = False Then
                    Me.trvDir.FocusedNode = myNode
                    Me.trvDir.Focus()
                End If
            End If


            If Me.lvdrfl.Items.Count = 0 Then
                Me.btnCreateLink.Enabled = False
            End If
            ' OK is re-enabled only when its text is one of the create or open captions, hotkey
            ' variants included. Any other caption leaves OK as it is here.
            If Me.btnOk.Text = My.Resources.Button_CreateHotkey Or Me.btnOk.Text = My.Resources.Button_Create Or Me.btnOk.Text = My.Resources.Button_OpenHotkey Or Me.btnOk.Text = My.Resources.Button_Open Then
                Me.btnOk.Enabled = True
            End If

            ' ADDINS and QSEARCH always allow OK after entering an item, and TASK and QSEARCH turn
            ' btnNew off.
            If strOpenFor = "ADDINS" Then
                Me.btnOk.Enabled = True
            End If

            If strOpenFor = "TASK" Then
                Me.btnNew.Enabled = False
            End If

            If strOpenFor = "QSEARCH" Then
                Me.btnOk.Enabled = True
                Me.btnNew.Enabled = False
            End If
            ' Set before an FL item is confirmed through btnOk_Click with Nothing for sender and
            ' e. The handler shown uses neither argument.
            Me.blnDoubleClick = True
            If Tag.ToString.StartsWith("FL") Then
                btnOk_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
            ' Exceptions are logged and only shown when show_error is True, and the form stays
            ' open.
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

    Private Sub lvdrfl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.Enter
        Me.trvDir.Visible = False
    End Sub

    Private Sub lvdrfl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyDown
        Try
            ' Enter mirrors double-click: an FL item is confirmed through btnOk_Click, and any
            ' other item is entered.
            If e.KeyCode = Keys.Enter AndAlso Me.lvdrfl.SelectedItems.Count > 0 Then
                If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                    btnOk_Click(sender, e)
                Else
                    OnEnterDrawerFolder()
                End If
            End If
            ' And binds more loosely than =, so this tests Control together with KeyCode being A.
            ' Ctrl+A therefore selects every item.
            If e.Control And e.KeyCode = Keys.A Then
                For i As Int16 = 0 To Me.lvdrfl.Items.Count - 1
                    Me.lvdrfl.Items.Item(i).Selected = True
                Next
            End If
            ' Backspace acts as btnUp, and only while that button is enabled.
            If e.KeyCode = Keys.Back Then
                If Me.btnUp.Enabled Then
                    btnUp.PerformClick()
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim blnKeyAllow As Boolean = False
        Try
            ' Strips one leading zero from strfolid, for example "0X" becomes "X". Only the first
            ' character is removed.
            If strfolid.StartsWith("0") Then strfolid = strfolid.Substring(1).ToString
            ' While blnPath is False, this press only sets blnPath back, writes a fixed marker to
            ' the OpenVault registry value and disables OK. The following press then proceeds
            ' normally.
            If blnPath = False Then
                blnPath = True
                Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", True)
                reg.SetValue("OpenVault", "MelraNex")
                Me.btnOk.Enabled = False
                Exit Sub
            End If
            ' Otherwise the OpenVault value records strfolid as it stands, before the per-mode
            ' code below appends to it.
            Dim reg1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", True)
            reg1.SetValue("OpenVault", strfolid)

            If Me.btnOk.Text = My.Resources.Button_SaveHotkey Then

                ' At the "Melranex" root, NEWFILE is checked on the selected list item. With
                ' nothing selected, blnKeyAllow stays False and the name checks below are skipped.
                If trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                    'No need to check for Save rights as image can be saved to drawer level independent of right
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Not FileFolderRight(Me.lvdrfl.SelectedItems(0).Tag.ToString, modOpenvault.RIGHT.NEWFILE, Nothing) Then
                            XtraMessageBox.Show(Me, Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            blnKeyAllow = True
                        End If
                    End If
                ElseIf (trvDir.FocusedNode.Tag).ToString.StartsWith("FD") Then
                    If Not FileFolderRight(trvDir.FocusedNode.Tag.ToString, modOpenvault.RIGHT.NEWFILE, Nothing) Then
                        XtraMessageBox.Show(Me, Message("A10"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        blnKeyAllow = True

                    End If
                End If
            End If
            ' The name checks run only when a NEWFILE check passed above and blnAddins_Att is
            ' False. An empty name gives A5, and a name starting with a dot, such as ".pdf", gives
            ' A11.
            If blnKeyAllow Then
                blnKeyAllow = False
                If Not blnAddins_Att Then
                    If Len(txtFileName.Text.Trim) = 0 Then
                        XtraMessageBox.Show(Me, Message("A5"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf Len(txtFileName.Text.Trim) > 0 AndAlso txtFileName.Text.Trim.StartsWith(".") Then
                        XtraMessageBox.Show(Me, Message("A11"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If

            ' Each mode adds to arrIDPath and arrNamePath as a pair. An Exit Sub that leaves
            ' DialogResult unset keeps the form open.
            Select Case strOpenFor
                Case "SCAN"
                    ' SCAN needs a non-FL item or a current folder. An FL item gives A4, and a
                    ' press at the root with nothing selected is ignored.
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                            XtraMessageBox.Show(Me, Message("A4"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            ' The item's Tag and Text are appended to the running paths, for
                            ' example strfolid "P" with Tag "B" becomes "P\B".
                            strfolid = strfolid & "\" & Me.lvdrfl.SelectedItems(0).Tag
                            strnamepath = strnamepath & "\" & Me.lvdrfl.SelectedItems(0).Text
                        End If
                    ElseIf trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                        Exit Sub
                    End If
                    arrIDPath.Add(strfolid)
                    arrNamePath.Add(strnamepath)
                    ' LastID is the ten characters after the last backslash, for example
                    ' "P\0123456789" gives "0123456789".
                    LastID = strfolid.Substring(strfolid.LastIndexOf("\") + 1, 10)
                Case "SEARCH"
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                            XtraMessageBox.Show(Me, Message("A4"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            strfolid = strfolid & "\" & Me.lvdrfl.SelectedItems(0).Tag
                            strnamepath = strnamepath & "\" & Me.lvdrfl.SelectedItems(0).Text
                        End If
                    ElseIf trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                        Exit Sub
                    End If
                    ' SEARCH stores strfolid without its first character, whereas SCAN stores it
                    ' whole.
                    arrIDPath.Add(strfolid.Substring(1))
                    arrNamePath.Add(strnamepath)
                Case "QSEARCH"
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                            XtraMessageBox.Show(Me, Message("A4"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            strfolid = strfolid & "\" & Me.lvdrfl.SelectedItems(0).Tag
                            strnamepath = strnamepath & "\" & Me.lvdrfl.SelectedItems(0).Text
                        End If
                    ElseIf trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                        ' At the root with nothing selected, QSEARCH returns the pair "DV" with
                        ' empty SecurityID and OwnerID and closes at once, skipping the ID lookup
                        ' further down.
                        arrIDPath.Add("DV")
                        arrNamePath.Add("DV")
                        SecurityID = ""
                        OwnerID = ""
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Exit Sub
                    End If
                    arrIDPath.Add(strfolid.Substring(1))
                    arrNamePath.Add(strnamepath)
                Case "TASK"
                    ' TASK accepts only FL items and adds each one with the current folder prefix.
                    ' Any other item stops with A7.
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        For i As Int16 = 0 To Me.lvdrfl.SelectedItems.Count - 1
                            If Not Me.lvdrfl.SelectedItems(i).Tag.ToString.StartsWith("FL") Then
                                XtraMessageBox.Show(Me, Message("A7"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            Else
                                arrIDPath.Add(strfolid & "\" & Me.lvdrfl.SelectedItems(i).Tag)
                                arrNamePath.Add(strnamepath & "\" & Me.lvdrfl.SelectedItems(i).Text)
                            End If
                        Next
                    ElseIf Len(txtPath.Text) <> 0 Then
                        ' With nothing selected, a typed path counts only if it has an extension.
                        ' "a.txt" gives ".txt" and is added with strFileIdSelected, while "a"
                        ' gives "" and A12.
                        Dim strEx As String = Path.GetExtension(txtPath.Text)
                        If strEx <> "" Then
                            arrIDPath.Add(strfolid & "\" & strFileIdSelected)
                            arrNamePath.Add(txtPath.Text)
                        Else
                            XtraMessageBox.Show(Me, Message("A12"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Case "RELATION"
                    ' RELATION adds selected items without any tag check. With none selected, a
                    ' typed path is paired with strfolid itself.
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        For i As Int16 = 0 To Me.lvdrfl.SelectedItems.Count - 1
                            arrIDPath.Add(strfolid & "\" & Me.lvdrfl.SelectedItems(i).Tag)
                            arrNamePath.Add(strnamepath & "\" & Me.lvdrfl.SelectedItems(i).Text)
                        Next
                    ElseIf Len(txtPath.Text) <> 0 Then
                        arrIDPath.Add(strfolid)
                        arrNamePath.Add(txtPath.Text)
                    End If
                ' ADDINS modes need a name free of the characters passed to Checkstring. The
                ' reserved characters are listed at the start of message A3.
                Case "ADDINS", "ADDINS_O"
                    If txtFileName.Text = "" Then
                        XtraMessageBox.Show(Me, Message("A5"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtFileName.Focus()
                        Exit Sub
                    ElseIf Checkstring(txtFileName.Text, "/\:|<>?*" & Chr(34)) Then
                        XtraMessageBox.Show(Me, "\/:*?<>|" & Chr(34) & " " & Message("A3"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtFileName.Focus()
                        Exit Sub
                    End If
                    strFileName = txtFileName.Text.Trim & txtFileName.Tag.trim
                    ' The name plus the temp path plus 18 must stay under 255. A 40-character temp
                    ' path and a 200-character name give 258, which is refused with A6.
                    Dim length As Integer = Path.GetTempPath.Length + 18 + strFileName.Length
                    If length >= 255 Then
                        XtraMessageBox.Show(Me, Message("A6"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.txtFileName.Focus()
                        Exit Sub
                    End If

                    ' An FL selection keeps both paths at the current folder, and a folder
                    ' selection descends into it.
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                            strfolid = strfolid
                            strnamepath = strnamepath
                        Else
                            strfolid = strfolid & "\" & Me.lvdrfl.SelectedItems(0).Tag
                            strnamepath = strnamepath & "\" & Me.lvdrfl.SelectedItems(0).Text
                        End If
                    ElseIf trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                        Exit Sub
                    End If
                    arrIDPath.Add(strfolid)
                    arrNamePath.Add(strnamepath)
                Case "ADDINSVIEW"
                    ' ADDINSVIEW needs a selected non-FD item. strfolid becomes that item's Tag
                    ' alone rather than being appended to, and strFileName takes the item's
                    ' display text.
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FD") Then
                            XtraMessageBox.Show(Me, Message("A8"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            strfolid = Me.lvdrfl.SelectedItems(0).Tag
                            strnamepath = strnamepath & "\" & Me.lvdrfl.SelectedItems(0).Text
                            arrIDPath.Add(strfolid)
                            arrNamePath.Add(strnamepath)
                            strFileName = Me.lvdrfl.SelectedItems(0).Text
                        End If
                    ElseIf Me.lvdrfl.SelectedItems.Count = 0 Or trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                        XtraMessageBox.Show(Me, Message("A8"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Case "APPEND_PDF_VISAGE"
                    ' APPEND_PDF_VISAGE works like ADDINSVIEW, except that the item's Tag is
                    ' appended to strfolid.
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        If Me.lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FD") Then
                            XtraMessageBox.Show(Me, Message("A8"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            strfolid = strfolid & "\" & Me.lvdrfl.SelectedItems(0).Tag
                            strnamepath = strnamepath & "\" & Me.lvdrfl.SelectedItems(0).Text
                            arrIDPath.Add(strfolid)
                            arrNamePath.Add(strnamepath)
                        End If
                    ElseIf Me.lvdrfl.SelectedItems.Count = 0 Or trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                        XtraMessageBox.Show(Me, Message("A8"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                Case "MERGE_PDF"
                    ' Every selected item is checked before any is added, so an FD anywhere in the
                    ' selection leaves both lists unchanged.
                    For i As Int16 = 0 To Me.lvdrfl.SelectedItems.Count - 1
                        If Me.lvdrfl.SelectedItems(i).Tag.ToString.StartsWith("FD") Then
                            XtraMessageBox.Show(Me, Message("A8"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Next i
                    If Me.lvdrfl.SelectedItems.Count > 0 Then
                        For i As Int16 = 0 To Me.lvdrfl.SelectedItems.Count - 1
                            arrIDPath.Add(strfolid & "\" & Me.lvdrfl.SelectedItems(i).Tag)
                            arrNamePath.Add(strnamepath & "\" & Me.lvdrfl.SelectedItems(i).Text)
                        Next
                    Else
                        ' With nothing selected, A8 is shown.
                        If Me.lvdrfl.SelectedItems.Count = 0 Or trvDir.FocusedNode.Item(0).ToString = "Melranex" Then
                            XtraMessageBox.Show(Me, Message("A8"), strDVTitleClient, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            If Len(txtPath.Text) <> 0 Then
                                arrIDPath.Add(strfolid)
                                arrNamePath.Add(txtPath.Text)
                            End If
                        End If
                    End If

            End Select
            ' With nothing selected, SecurityID and OwnerID come from columns 4 and 5 of the
            ' focused tree node, or are both empty when column 4 has no value. Otherwise they come
            ' from sub-items 4 and 5 of the first selected list item.
            If Me.lvdrfl.SelectedItems.Count <= 0 Then
                If trvDir.FocusedNode.Item(4) Is Nothing Then
                    SecurityID = ""
                    OwnerID = ""
                Else
                    SecurityID = trvDir.FocusedNode.Item(4)
                    OwnerID = trvDir.FocusedNode.Item(5)
                End If
            Else
                SecurityID = Me.lvdrfl.SelectedItems(0).SubItems(4).Text
                OwnerID = Me.lvdrfl.SelectedItems(0).SubItems(5).Text
            End If
            ' When the name path is still exactly the root name, DialogResult stays unset and the
            ' dialog remains open.
            If strnamepath = "Melranex" Then
                Exit Sub
            End If

            ' Setting DialogResult closes the modal form with OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)

        End Try
    End Sub


    ''' <summary>
    ''' Filled by btnOk_Click just before it sets DialogResult, so the value can be read once the
    ''' dialog has returned.
    ''' </summary>
    Public Property SecurityID() As String
        Get
            Return Me._SecurityID
        End Get
        Set(ByVal Value As String)
            Me._SecurityID = Value
        End Set
    End Property
    ''' <summary>
    ''' Set alongside SecurityID from the same tree node or list item.
    ''' </summary>
    Public Property OwnerID() As String
        Get
            Return Me._OwnerID
        End Get
        Set(ByVal Value As String)
            Me._OwnerID = Value
        End Set
    End Property

    Private Sub trvdir_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvDir.MouseMove
        Try
            ' Only a drag with the left button moves FocusedNode. btnOk_Click reads FocusedNode
            ' when nothing in the list is selected, so passing over nodes on the way to OK must not.
            If e.Button = MouseButtons.Left AndAlso Not Me.trvDir.CalcHitInfo(New Point(e.X, e.Y)).Node Is Nothing Then
                ' CalcHitInfo maps the mouse position to the node under it.
                Me.trvDir.FocusedNode = Me.trvDir.CalcHitInfo(New Point(e.X, e.Y)).Node
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

End Class
