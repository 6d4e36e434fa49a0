Imports DevExpress.XtraEditors
Imports DVCommon.ModMain

''' <summary>
''' Adds (mode 1) or edits (mode 2, with the user's id) a user: name, full name, e-mail, password,
''' active flag and groups. After OK the properties hold the values the users grid shows.
''' </summary>
Public Class frmUser
    Private intMode As Integer
    Private strUID As String
    Private intAuthentication As Integer

    Public UserID As String = ""
    Public UserName As String = ""
    Public FullName As String = ""
    Public Email As String = ""
    Public Authentication As String = "Melranex"
    Public Groups As String = ""
    Public Active As String = ""

    Public Sub New(ByVal mode As Integer, ByVal userId As String)
        InitializeComponent()
        intMode = mode
        strUID = userId
    End Sub

    Private Sub frmUser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Dim dtGroups As DataTable = objDB.cmdDataTable("SELECT GROUPID,GROUPNAME FROM GROUPMASTER ORDER BY GROUPNAME")
            For Each dr As DataRow In dtGroups.Rows
                clbGroups.Items.Add(New DevExpress.XtraEditors.Controls.CheckedListBoxItem(dr("GROUPID").ToString, dr("GROUPNAME").ToString))
            Next
            If intMode = 2 Then
                Dim dtUser As DataTable = objDB.cmdDataTable("SELECT USERNAME,FULLNAME,EMAIL,AUTHENTICATION,ACTIVE FROM USERMASTER WHERE USERID=@USERID", New ArrayList From {"USERID"}, New ArrayList From {strUID})
                If dtUser.Rows.Count = 0 Then Exit Sub
                txtUserName.Text = dtUser.Rows(0)("USERNAME").ToString
                txtFullName.Text = dtUser.Rows(0)("FULLNAME").ToString
                txtEmail.Text = dtUser.Rows(0)("EMAIL").ToString
                intAuthentication = CInt(dtUser.Rows(0)("AUTHENTICATION"))
                chkActive.Checked = CBool(dtUser.Rows(0)("ACTIVE"))
                Dim dtMember As DataTable = objDB.cmdDataTable("SELECT GROUPID FROM USERGROUP WHERE USERID=@USERID", New ArrayList From {"USERID"}, New ArrayList From {strUID})
                For Each dr As DataRow In dtMember.Rows
                    For i As Integer = 0 To clbGroups.ItemCount - 1
                        If clbGroups.GetItemValue(i).ToString = dr("GROUPID").ToString Then clbGroups.SetItemChecked(i, True)
                    Next
                Next
                ' A directory user keeps the name and password of the directory. The administrator
                ' UR0001 stays active and in its group.
                If intAuthentication = 1 Then
                    txtUserName.Properties.ReadOnly = True
                    txtPassword.Enabled = False
                    txtConfirm.Enabled = False
                End If
                If strUID = "UR0001" Then chkActive.Enabled = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If txtUserName.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtUserName.Focus()
                Exit Sub
            End If
            If CInt(objDB.cmdExecuteScalar("SELECT COUNT(USERID) FROM USERMASTER WHERE DELFLAG='1' AND UPPER(USERNAME)=@USERNAME AND USERID<>@USERID", False, New ArrayList From {"USERNAME", "USERID"}, New ArrayList From {txtUserName.Text.Trim.ToUpper, If(strUID, "")})) > 0 Then
                XtraMessageBox.Show(Me, txtUserName.Text.Trim & " " & Message("A7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtUserName.Focus()
                Exit Sub
            End If
            If txtEmail.Text.Trim <> "" AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(txtEmail.Text.Trim, "^[^@\s]+@[^@\s]+\.[^@\s]+$") Then
                XtraMessageBox.Show(Me, Message("LC7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtEmail.Focus()
                Exit Sub
            End If
            ' A new user needs a password; on edit an empty password keeps the stored one.
            If intAuthentication = 0 Then
                If intMode = 1 AndAlso txtPassword.Text = "" Then
                    XtraMessageBox.Show(Me, Message("ER19"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtPassword.Focus()
                    Exit Sub
                End If
                If txtPassword.Text <> txtConfirm.Text Then
                    XtraMessageBox.Show(Me, Message("SE4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtConfirm.Focus()
                    Exit Sub
                End If
            End If

            Dim arrP As New ArrayList, arrV As New ArrayList
            arrP.Add("USERNAME") : arrV.Add(txtUserName.Text.Trim)
            arrP.Add("FULLNAME") : arrV.Add(txtFullName.Text.Trim)
            arrP.Add("EMAIL") : arrV.Add(txtEmail.Text.Trim)
            arrP.Add("ACTIVE") : arrV.Add(If(chkActive.Checked, 1, 0))
            If intMode = 1 Then
                strUID = GETMAXNO("USERMASTER", "UR", 6)
                If strUID Is Nothing Then Exit Sub
                arrP.Add("USERID") : arrV.Add(strUID)
                arrP.Add("PWD") : arrV.Add(Encrypt(txtPassword.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
                objDB.cmdExecuteNonQuery("INSERT INTO USERMASTER (USERID,USERNAME,FULLNAME,EMAIL,AUTHENTICATION,ACTIVE,DELFLAG,LOGIN,PASSWARD,CREATEDDATE) " & _
                                         "VALUES (@USERID,@USERNAME,@FULLNAME,@EMAIL,0,@ACTIVE,'1','0',@PWD,GETDATE())", arrP, arrV)
            Else
                arrP.Add("USERID") : arrV.Add(strUID)
                objDB.cmdExecuteNonQuery("UPDATE USERMASTER SET USERNAME=@USERNAME,FULLNAME=@FULLNAME,EMAIL=@EMAIL,ACTIVE=@ACTIVE WHERE USERID=@USERID", arrP, arrV)
                If intAuthentication = 0 AndAlso txtPassword.Text <> "" Then
                    arrP.Clear() : arrV.Clear()
                    arrP.Add("USERID") : arrV.Add(strUID)
                    arrP.Add("PWD") : arrV.Add(Encrypt(txtPassword.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
                    objDB.cmdExecuteNonQuery("UPDATE USERMASTER SET PASSWARD=@PWD WHERE USERID=@USERID", arrP, arrV)
                End If
            End If

            ' Group membership is written again from the checked groups.
            SaveGroups(strUID, clbGroups)

            UserID = strUID
            UserName = txtUserName.Text.Trim
            FullName = txtFullName.Text.Trim
            Email = txtEmail.Text.Trim
            Authentication = If(intAuthentication = 1, "Active Dir", "Melranex")
            Active = If(chkActive.Checked, My.Resources.App_Yes, My.Resources.App_No)
            Groups = String.Join(", ", (From i In Enumerable.Range(0, clbGroups.ItemCount) Where clbGroups.GetItemChecked(i) Select clbGroups.GetItemText(i)).ToArray)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the USERGROUP rows of a user by the groups checked in the list (values are group ids).
    ''' </summary>
    Friend Shared Sub SaveGroups(ByVal uid As String, ByVal clb As DevExpress.XtraEditors.CheckedListBoxControl)
        Dim arrP As New ArrayList, arrV As New ArrayList
        arrP.Add("USERID") : arrV.Add(uid)
        objDB.cmdExecuteNonQuery("DELETE FROM USERGROUP WHERE USERID=@USERID", arrP, arrV)
        For i As Integer = 0 To clb.ItemCount - 1
            If clb.GetItemChecked(i) Then
                arrP.Clear() : arrV.Clear()
                arrP.Add("USERID") : arrV.Add(uid)
                arrP.Add("GROUPID") : arrV.Add(clb.GetItemValue(i).ToString)
                objDB.cmdExecuteNonQuery("INSERT INTO USERGROUP (USERID,GROUPID) VALUES (@USERID,@GROUPID)", arrP, arrV)
            End If
        Next
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
