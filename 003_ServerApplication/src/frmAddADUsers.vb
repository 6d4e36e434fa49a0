Imports System.DirectoryServices
Imports DevExpress.XtraEditors
Imports DVCommon.ModMain

''' <summary>
''' Lists the users of the Active Directory set up in the registry and adds the selected ones as
''' directory users (AUTHENTICATION 1) to the chosen groups. OK when at least one user was added.
''' </summary>
Public Class frmAddADUsers

    Private Sub frmAddADUsers_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Cursor = Cursors.WaitCursor
            Dim dtGroups As DataTable = objDB.cmdDataTable("SELECT GROUPID,GROUPNAME FROM GROUPMASTER ORDER BY GROUPNAME")
            For Each dr As DataRow In dtGroups.Rows
                clbGroups.Items.Add(New DevExpress.XtraEditors.Controls.CheckedListBoxItem(dr("GROUPID").ToString, dr("GROUPNAME").ToString))
            Next

            Dim dtUsers As New DataTable("ADUSER")
            dtUsers.Columns.Add("USERNAME", GetType(String))
            dtUsers.Columns.Add("FULLNAME", GetType(String))
            dtUsers.Columns.Add("EMAIL", GetType(String))
            Dim ad() As String = frmActivedirectoySetting.RegistrySettings()
            ' Users already in the repository are not offered again.
            Dim existing As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each dr As DataRow In objDB.cmdDataTable("SELECT USERNAME FROM USERMASTER WHERE DELFLAG='1'").Rows
                existing.Add(dr("USERNAME").ToString)
            Next
            Try
                Using entry As New DirectoryEntry(frmActivedirectoySetting.LdapPath(ad(0), ad(1), ad(2)), frmActivedirectoySetting.LdapUser(ad(3), ad(0)), ad(4), AuthenticationTypes.Secure)
                    Using searcher As New DirectorySearcher(entry, "(&(objectCategory=person)(objectClass=user))", New String() {"sAMAccountName", "displayName", "mail"})
                        searcher.PageSize = 500
                        For Each res As SearchResult In searcher.FindAll()
                            Dim acc As String = PropertyText(res, "sAMAccountName")
                            If acc = "" OrElse existing.Contains(acc) Then Continue For
                            dtUsers.Rows.Add(acc, PropertyText(res, "displayName"), PropertyText(res, "mail"))
                        Next
                    End Using
                End Using
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                Me.Cursor = Cursors.Default
                XtraMessageBox.Show(Me, Message("GU29"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            dtUsers.DefaultView.Sort = "USERNAME"
            gdADUsers.DataSource = dtUsers.DefaultView
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Shared Function PropertyText(ByVal res As SearchResult, ByVal name As String) As String
        Dim values As ResultPropertyValueCollection = res.Properties(name)
        If values Is Nothing OrElse values.Count = 0 Then Return ""
        Return CStr(values(0))
    End Function

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim rows() As Integer = gvADUsers.GetSelectedRows()
            If rows.Length = 0 Then
                XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The licence limit counts the users there are and the ones being added.
            Dim intUsers As Integer = CInt(objDB.cmdExecuteScalar("SELECT COUNT(USERID) FROM USERMASTER WHERE DELFLAG='1'", False))
            If intUsers + rows.Length > strNoOfUsers Then
                XtraMessageBox.Show(Me, Message("GU18"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            For Each h As Integer In rows
                Dim uid As String = GETMAXNO("USERMASTER", "UR", 6)
                If uid Is Nothing Then Exit Sub
                Dim arrP As New ArrayList, arrV As New ArrayList
                arrP.Add("USERID") : arrV.Add(uid)
                arrP.Add("USERNAME") : arrV.Add(CStr(gvADUsers.GetRowCellValue(h, "USERNAME")))
                arrP.Add("FULLNAME") : arrV.Add(CStr(gvADUsers.GetRowCellValue(h, "FULLNAME")))
                arrP.Add("EMAIL") : arrV.Add(CStr(gvADUsers.GetRowCellValue(h, "EMAIL")))
                objDB.cmdExecuteNonQuery("INSERT INTO USERMASTER (USERID,USERNAME,FULLNAME,EMAIL,AUTHENTICATION,ACTIVE,DELFLAG,LOGIN,CREATEDDATE) " & _
                                         "VALUES (@USERID,@USERNAME,@FULLNAME,@EMAIL,1,1,'1','0',GETDATE())", arrP, arrV)
                frmUser.SaveGroups(uid, clbGroups)
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
