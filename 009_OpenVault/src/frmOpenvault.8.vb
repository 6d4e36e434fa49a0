' Builds the vault form's folder tree from a backslash-separated path of folder IDs. Each ID's row
' is read from FOLDERSTRUCTURE and appended as a child of the previous node, while the running ID
' path and name path are kept in strfolid and strnamepath. The last folder's contents are then
' loaded through FillDrawerFolders. GetPathFromRegistry cuts a stored path back to its longest run
' of existing, non-deleted folders, and the form opens the database connection on activation and
' closes it on close. A nested comparer sorts list view items so that folders stay grouped apart
' from files, and the size column is compared as numbers.
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports DevExpress.XtraEditors.Controls
Imports System.Data
Imports System.Data.SqlClient
Imports DBOperation.DataBaseOperation
Imports DVCommon


Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm

    Public Delegate Sub NewCabinetFolderEventHandler(ByVal blnIsFolder As Boolean, ByVal strpath As String)


    ''' <summary>
    ''' Tells where the form was opened from; setPath disables the New button for both Retention
    ''' values.
    ''' </summary>
    Enum OpenVaultCallFrom
        Client = 0
        Server = 1
        Retention_Client = 2
        Retention_Server = 3
    End Enum

    ''' <summary>
    ''' Walks the path one segment at a time and focuses the deepest node, leaving myNode on it so
    ''' later hovers can restore focus there.
    ''' </summary>
    Public Sub setPath(ByVal strpath As String)
        Dim dtrroot As DataSet = New DataSet
        Dim strCreoid As String
        Dim str As String
        Dim strCroid As String
        Dim strSecid As String
        Dim dtrchild As DataSet
        Dim intstart As Short
        Dim intcount As Short
        Dim strpresname As String
        Dim strpowid As String
        Dim node2 As TreeListNode

        Dim strnewfolid As String
        Dim strnewsecid As String


        Dim stroid As String
        Dim faroid As String
        Try
            trvDir.Visible = False
            faroid = ""
            stroid = "Melranex"
            btnOk.Enabled = True
            ' One or two leading backslashes are stripped so that Split yields bare IDs, e.g.
            ' "\\FD00000001\FD00000002" becomes {"FD00000001","FD00000002"}.
            If strpath.StartsWith("\\") Then
                strpath = strpath.Substring(2)
            ElseIf strpath.StartsWith("\") Then
                strpath = strpath.Substring(1)
            End If

            Dim myStrings() As String = strpath.Split("\")
            ' A 10-character path is a single ID; the method returns silently when the database
            ' function reports "F" for it.
            If Len(strpath) = 10 Then
                If objDB.cmdExecuteScalar("SELECT DBO.ISFILEFOLDEREXIST('" & myStrings(0).Replace("'", "''") & "')", False) = "F" Then
                    Exit Sub
                End If
            End If
            ' The first segment's row supplies the root name, SECURITYID and OWNERID; if no row
            ' comes back, Rows(0) throws and the Catch below logs it.
            dtrroot = FolderDetails(myStrings(0))
            strCreoid = dtrroot.Tables(0).Rows(0).Item("FOLDERNAME")
            strCroid = dtrroot.Tables(0).Rows(0).Item("SECURITYID")
            strSecid = dtrroot.Tables(0).Rows(0).Item("OWNERID")

            ' Node columns hold the ID path (1), name path (2), security ID (4) and owner ID (5),
            ' each extending the focused node's values. The icon index comes from looking up "AUM"
            ' plus ICONID in IconArrayMain.
            If strCreoid <> "MelraNex" Then
                Dim intimg As Short
                intimg = IconArrayMain.IndexOf("AUM" & dtrroot.Tables(0).Rows(0).Item("ICONID"))
                node2 = trvDir.AppendNode(New Object() {strCreoid}, node1)
                node2.Tag = myStrings(0)
                node2.Item(1) = trvDir.FocusedNode.Item(1) & "\" & node2.Tag
                node2.Item(2) = trvDir.FocusedNode.Item(2) & "\" & strCreoid
                node2.Item(4) = strCroid
                node2.Item(5) = strSecid
                node2.StateImageIndex = intimg
                node2.SelectImageIndex = intimg
                imgcmbDir.Properties.Items.RemoveAt(1)
                imgcmbDir.Properties.Items.AddRange(New Object() {New ImageComboBoxItem(faroid, faroid, intimg)})
                imgcmbDir.SelectedIndex = 1
            End If
            ' With a single segment, the root itself is focused and filled. Otherwise strfolid and
            ' strnamepath are seeded with the root so the loop can extend them.
            If Not IsNothing(myStrings) AndAlso myStrings.Length = 1 Then
                If Not IsNothing(node2) Then
                    trvDir.FocusedNode = node2
                    myNode = node2
                End If
                strnewfolid = myStrings(0)
                faroid = strCreoid
                Dim iimgg As Short
                iimgg = IconArrayMain.IndexOf("AUM" & dtrroot.Tables(0).Rows(0).Item("ICONID"))
                imgcmbDir.Properties.Items.RemoveAt(1)
                imgcmbDir.Properties.Items.AddRange(New Object() {New ImageComboBoxItem(faroid, faroid, iimgg)})
                imgcmbDir.SelectedIndex = 1

                FillDrawerFolders(strnewfolid, faroid, strnewfolid, strCroid, strSecid)
            Else
                strfolid = "\" & myStrings(0)
                strnamepath = strnamepath & "\" & strCreoid
            End If
            str = ""
            strpresname = ""
            strnewsecid = ""
            strpowid = ""
            ' Starts at index 1 because index 0 was handled above. Each segment is appended under
            ' the node created by the previous pass.
            For intcount = 1 To myStrings.Length - 1
                str = myStrings(intcount)
                dtrchild = New DataSet
                dtrchild = FolderDetails(myStrings(intcount))
                strpresname = dtrchild.Tables(0).Rows(0).Item("FOLDERNAME")
                strnewsecid = dtrchild.Tables(0).Rows(0).Item("SECURITYID")
                strpowid = dtrchild.Tables(0).Rows(0).Item("OWNERID")
                intstart = 0
                ' BeginUnboundLoad/EndUnboundLoad batch the node changes so the TreeList updates
                ' once per appended node.
                trvDir.BeginUnboundLoad()
                trvDir.FocusedNode = node2
                myNode = node2
                node2 = trvDir.AppendNode(New Object() {strpresname}, trvDir.FocusedNode)
                node2.Tag = myStrings(intcount)
                ' A parent tagged "0" is the vault root, so paths restart from "\" and "Melranex"
                ' instead of extending the parent's.
                If StrComp(trvDir.FocusedNode.Tag, "0", CompareMethod.Text) <> 0 Then
                    node2.Item(1) = trvDir.FocusedNode.Item(1) & "\" & node2.Tag
                    node2.Item(2) = trvDir.FocusedNode.Item(2) & "\" & strpresname
                    node2.StateImageIndex = 0
                    node2.SelectImageIndex = 0
                    node2.Item(4) = strnewsecid
                    node2.Item(5) = strpowid
                Else
                    node2.Item(1) = "\" & node2.Tag
                    node2.Item(2) = "Melranex" & "\" & strpresname
                    node2.Item(3) = strCreoid
                    node2.StateImageIndex = 0
                    node2.SelectImageIndex = 0
                    node2.Item(4) = strnewsecid
                    node2.Item(5) = strpowid
                End If
                trvDir.EndUnboundLoad()
                trvDir.SetFocusedNode(node2)
                myNode = node2
                ' txtPath shows the path before the current name is appended; the final value is
                ' written after the loop.
                txtPath.Text = strnamepath
                strnamepath = strnamepath & "\" & strpresname


                strfolid = strfolid & "\" & myStrings(intcount)

            Next

            ' str still holds the last segment. A length over 1 means the loop ran at least once,
            ' so the combo switches to the last folder's name.
            If Len(str) > 1 Then
                If Len(strpresname) >= 1 Then
                    imgcmbDir.Properties.Items.RemoveAt(1)
                    imgcmbDir.Properties.Items.AddRange(New Object() {New ImageComboBoxItem(strpresname, strpresname, 0)})
                    imgcmbDir.SelectedIndex = 1
                    ' The last name and ID are trimmed off so both paths point to the parent while
                    ' FillDrawerFolders loads the last folder. For example, "...\Root\A\B" becomes
                    ' "...\Root\A".
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    FillDrawerFolders(str, strpresname, str, strnewsecid, strpowid)
                End If
            End If
            blndra = True
            ' The New button is disabled when the form is opened for "TASK" or from either
            ' Retention caller, and enabled otherwise.
            If strOpenFor = "TASK" Then
                btnNew.Enabled = False
            Else
                If IntCallFrom = OpenVaultCallFrom.Retention_Client OrElse IntCallFrom = OpenVaultCallFrom.Retention_Server Then
                    btnNew.Enabled = False
                Else
                    btnNew.Enabled = True
                End If
            End If
            txtPath.Text = strnamepath
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Queries only IDs that start with "FD" and doubles single quotes inside the literal. For any
    ''' other ID, dtr is never assigned and Nothing is returned, so callers that read Tables(0)
    ''' throw and land in their own Catch.
    ''' </summary>
    Public Function FolderDetails(ByVal strFolderID As String) As DataSet
        Dim dtr As DataSet

        Try
            If strFolderID.StartsWith("FD") Then
                dtr = objDB.cmdDataset("SELECT * FROM FOLDERSTRUCTURE WHERE FOLDERID = '" & strFolderID.Replace("'", "''") & "'")
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        Return dtr
    End Function
    ''' <summary>
    ''' Puts focus back on the node setPath last opened whenever the pointer hovers over the tree.
    ''' </summary>
    Private Sub trvDir_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvDir.MouseHover
        Try
            If Not IsNothing(myNode) Then
                trvDir.FocusedNode = myNode
                trvDir.Select()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored path if every segment still exists and is not flagged deleted. Otherwise
    ''' it returns the longest valid leading run, or "Melranex" as the root.
    ''' </summary>
    Public Function GetPathFromRegistry(ByVal strOrignalPath As String) As String

        Dim strValidPath As String = ""
        Dim strSplitPath1 As String()
        Dim strMain As String = ""

        Dim blnCheckForPath As Boolean

        blnCheckForPath = False

        Try
            ' The "0\" prefix is stripped as well, so a root-tagged path splits into plain folder
            ' IDs.
            If strOrignalPath.StartsWith("\\") Then
                strMain = strOrignalPath.Substring(2)
            ElseIf strOrignalPath.StartsWith("\") Then
                strMain = strOrignalPath.Substring(1)
            ElseIf strOrignalPath.StartsWith("0\") Then
                strMain = strOrignalPath.Substring(2)
            Else
                strMain = strOrignalPath
            End If

            strSplitPath1 = strMain.Split("\")

            ' Only the last segment is checked for the LIST right. Without it, the root is
            ' returned and no segment is checked for existence.
            If FileFolderRight(strSplitPath1(strSplitPath1.Length - 1), modOpenvault.RIGHT.LIST, Nothing) = False Then
                GetPathFromRegistry = "Melranex"
                Exit Function
            End If

            For c As Integer = 0 To strSplitPath1.Length - 1

                ' A count of exactly 1 means the folder exists and is not flagged deleted.
                ' Accepted IDs are joined with "\", and the first failure ends the loop with the
                ' flag cleared.
                If objDB.cmdExecuteScalar("SELECT COUNT(FOLDERID) FROM FOLDERSTRUCTURE WHERE FOLDERID ='" & strSplitPath1(c).ToString.Replace("'", "''") & "' AND FOLDERDELETEFLAG <> 'Y'", False) = 1 Then
                    If c <> strSplitPath1.Length - 1 Then
                        strValidPath = strValidPath & strSplitPath1(c) & "\"
                    ElseIf c = strSplitPath1.Length - 1 Then
                        strValidPath = strValidPath & strSplitPath1(c)
                    End If
                    blnCheckForPath = True
                Else
                    blnCheckForPath = False
                    Exit For
                End If

            Next
            ' On full success the original string is returned unchanged, prefixes included. A
            ' trimmed result carries no leading backslash.
            If blnCheckForPath = True Then
                Return strOrignalPath
            ElseIf Len(strValidPath) >= 10 Then
                If strValidPath.EndsWith("\") Then
                    strValidPath = strValidPath.Substring(0, strValidPath.LastIndexOf("\"))
                End If
                Return strValidPath
            End If

            Return "Melranex"

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
            Return "Melranex"
        End Try
    End Function
    ''' <summary>
    ''' The connection is closed when the form closes and reopened on each activation, so it is open
    ''' while the form is in use.
    ''' </summary>
    Private Sub frmOpenvault_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            objDB.closeConnection()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub frmOpenvault_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            objDB.OpenConnection()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Compares two ListViewItems on one column for a ListView sort. Items whose Tag starts with
    ''' "FD" are treated as folders.
    ''' </summary>
    Public Class ListViewComparer
        Implements IComparer
        Private m_ColumnNumber As Integer
        Private m_SortOrder As System.Windows.Forms.SortOrder

        Dim fltag As String
        Dim fdtag As String

        Public Sub New(ByVal column_number As Integer, _
            ByVal sort_order As System.Windows.Forms.SortOrder)

            m_ColumnNumber = column_number
            m_SortOrder = sort_order


            ' The prefixes sort folders before files. In descending order the prefixes swap and
            ' the comparison is reversed, so folders still come first:
            ' Compare("b_file","c_folder") is negative, which keeps the folder ahead.
            If (m_SortOrder = System.Windows.Forms.SortOrder.Ascending) Then
                fdtag = "b_"
                fltag = "c_"
            Else
                fdtag = "c_"
                fltag = "b_"
            End If


        End Sub

        Public Function Compare(ByVal x As Object, _
            ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare
            Dim item_x As ListViewItem = DirectCast(x, _
                ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, _
                ListViewItem)


            Dim string_x As String
            ' An item with fewer subitems than the column index is compared as an empty string.
            If item_x.SubItems.Count <= m_ColumnNumber Then
                string_x = ""
            Else
                string_x = item_x.SubItems(m_ColumnNumber).Text
            End If

            Dim string_y As String
            If item_y.SubItems.Count <= m_ColumnNumber Then
                string_y = ""
            Else
                string_y = item_y.SubItems(m_ColumnNumber).Text
            End If

            ' Sizes in column 2 lose their last three characters when they contain "KB", e.g. "120
            ' KB" becomes "120".
            If m_ColumnNumber = 2 AndAlso InStr(string_x, "KB") > 0 Then
                string_x = item_x.SubItems(m_ColumnNumber).Text.Substring(0, item_x.SubItems(m_ColumnNumber).Text.Length - 3)
            End If

            If m_ColumnNumber = 2 AndAlso InStr(string_y, "KB") > 0 Then
                string_y = item_y.SubItems(m_ColumnNumber).Text.Substring(0, item_y.SubItems(m_ColumnNumber).Text.Length - 3)
            End If


            If item_x.Tag.ToString.StartsWith("FD") Then
                string_x = fdtag & string_x
            Else
                string_x = fltag & string_x
            End If

            If item_y.Tag.ToString.StartsWith("FD") Then
                string_y = fdtag & string_y
            Else
                string_y = fltag & string_y
            End If


            If m_SortOrder = System.Windows.Forms.SortOrder.Ascending Then
                If m_ColumnNumber = 2 Then
                    ' For the size column the prefixes are removed again, so items are compared
                    ' only by the numeric value of Val, with "" counting as 0.
                    string_x = string_x.Replace(fltag, "").Replace(fdtag, "")
                    string_y = string_y.Replace(fltag, "").Replace(fdtag, "")

                    Return Comparer.Default.Compare(Val(string_x), Val(string_y))
                Else
                    Return String.Compare(string_x, string_y)
                End If

            Else

                If m_ColumnNumber = 2 Then
                    string_x = string_x.Replace(fltag, "").Replace(fdtag, "")
                    string_y = string_y.Replace(fltag, "").Replace(fdtag, "")
                    ' Zero or blank sizes become 9999999999 in descending order, so they sort
                    ' ahead of every real size, just as they do in ascending order.
                    If Val(string_x) = 0 Then string_x = 9999999999
                    If Val(string_y) = 0 Then string_y = 9999999999
                    Return Comparer.Default.Compare(Val(string_y), Val(string_x))
                Else
                    Return String.Compare(string_y, string_x)
                End If
            End If
        End Function
    End Class

End Class
