' Sets up the server's main window and keeps its user list. On load the form hooks session ending
' and shows the tray icon. In connect mode 3 it switches to a hidden, logged-off repository
' layout. It also builds the About text from the registry edition and version, writes the
' decrypted registered-to name into SETTING, and fills the theme picker from the installed
' DevExpress skins. Load_Users fills dsUsers, which both user grids share, and the add and edit
' handlers keep that table in step with what frmUser returns. Each method logs its errors with
' WriteLogServer and shows them only when Show_Error is set.
Imports System.Net.Mail
Imports System.ServiceProcess
Imports System.IO.IsolatedStorage
Imports System.Xml.Xsl
Imports Microsoft.Win32
Imports System.Environment
Imports System.Security.AccessControl
Imports MelraNexApp
Imports UnRARNET
Imports TaskScheduler
Imports RecordManagement
Imports DVCommon


Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Tray icon. In connect mode 3 it is made visible with the logged-off text and gets its menu
    ''' from NotifyIconMenu.
    ''' </summary>
    Friend WithEvents dvpNotifyIcon As New System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' Holds the USER table that Load_Users builds and both user grids bind to. Until Load_Users
    ''' runs it is Nothing, so the add handler's count check throws and the error is logged.
    ''' </summary>
    Private dsUsers As DataSet
    ''' <summary>
    ''' Set to True only by SessionEnd in this file.
    ''' </summary>
    Private blnExit As Boolean
    ''' <summary>
    ''' Created at the very end of frmServer_Load, so it stays Nothing if any earlier load step
    ''' throws.
    ''' </summary>
    Public frmRecords As ClsRecordMgt


#Region "frmServer Properties"


    ''' <summary>
    ''' Every step sits in one Try, so the first exception skips all later steps; the error is
    ''' logged and shown only when Show_Error is set. For example, a missing server registry key
    ''' ends the load before the skins, user count and frmRecords are set up.
    ''' </summary>
    Private Sub frmServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strRegistryKey As String
        Dim strRegisteredTo As String
        Dim strVersion As String
        Dim strVersionName As String
        Try
            LoadApplicationIcon(Me) 'Asign icon to form.
            Me.Text = strDVTitleLongServer ' Server Long Title
            ' The handler is added on each load and never removed here, so SessionEnd runs once
            ' per Load that happened.
            AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf SessionEnd
            showNotifyIcon()

            If blnSilent = True Then
                Me.Visible = False
            End If

            btnLogout.Enabled = True
            ' In this mode the form is hidden, Logout is disabled and Exit stays usable. trvleft
            ' must have at least two root nodes, because Nodes(1) is the second one.
            If strConnectMode = 3 Then ' DVC failed to open DVS
                dvpNotifyIcon.Visible = True
                dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                NotifyIconMenu()

                showtab_change(False, 4)
                selectTab("REPOSITORY")

                Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode
                node = trvleft.Nodes(1) 'DOCUMENT root node
                node.ExpandAll()

                Me.Visible = False
                btnLogout.Enabled = False
                btnExit.Enabled = True
            End If
            ' ShowExport chooses exactly one of the export group and the export tab page to be
            ' visible.
            gcExport.Visible = Not ShowExport
            tcExportTo.PageVisible = ShowExport
            chkExportXML.Visible = False

            ' OpenSubKey returns Nothing when the key is absent, so GetValue would throw here and
            ' end the load.
            strVersion = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version"), String)

            ' Writes this window's handle as DVHandle under a CurrentUser key, creating the key if
            ' needed. Any failure is swallowed so it never stops the load.
            Try
                Dim key As RegistryKey
                key = Registry.CurrentUser
                key = key.CreateSubKey("Software\Melranex\Server")
                key.SetValue("DVHandle", Me.Handle)
            Catch ex As Exception
            End Try


            If blnEnterpriseEdition = True Then
                strVersionName = "Melranex Enterprise Edition"
            Else
                strVersionName = "Melranex Small Business Edition"
            End If

            ' In the resource format, {0} is the edition name, {1} is the version, and {2} to {4}
            ' are each a double line break.
            lblAbout.Text = String.Format(My.Resources.frmServer_lblAbout_Text, strVersionName, strVersion _
                                        , vbNewLine & vbNewLine, vbNewLine & vbNewLine, vbNewLine & vbNewLine)
            strRegistryKey = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBREG"), String)
            ' blnDecrypt is cleared before the Decrypt call and tested after it; the company name
            ' is written only while it is still False.
            blnDecrypt = False
            ' A missing DVSBREG value reads as Nothing, which VB compares equal to an empty
            ' string, so it also takes the Else branch and nothing is written.
            If strRegistryKey <> "" Then
                strRegisteredTo = Decrypt(strRegistryKey, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "INIT_VECTOR_PLACEHOLDER", 192) ' decrypte the stored value for company name
            Else
                strRegisteredTo = ""
            End If
            If blnDecrypt = False Then 'decrypt the stored value for company name
                If strRegisteredTo <> "" Then
                    ' Single quotes are doubled so the name fits inside the SQL literal, e.g. A'B
                    ' becomes A''B. There is no WHERE, so every SETTING row gets the name.
                    objDB.cmdExecuteNonQuery("UPDATE SETTING SET COMPANYNAME='" & strRegisteredTo.Replace("'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                End If
            End If

            lblServer.Text = System.Environment.MachineName
            ' Puts peInfo right after the machine name label and 3 pixels higher, so it moves with
            ' the label's width for any machine name.
            peInfo.Location = New Point(lblServer.Location.X + lblServer.Width, lblServer.Location.Y - 3)


            RefreshEmailAlertFlags()
            LoadEmailAlertSettings()

            ' Adding a column name that already exists throws, so these Add calls, like the dtskin
            ' ones below, rely on the load running once per form.
            dtPathLong.Columns.Add("FILEFOLDER")
            dtPathLong.Columns.Add("FILEFOLDERPATH")
            ServiceControll()
            lblusercount.Text = Me.userLoggedInCount ' show current user count LogIn
            'SKINCONTROL
            Dim strSkinName As DataColumn = New DataColumn("SkinName", Type.GetType("System.String"))
            ' SkinImg is typed Object so it can hold the Bitmap from GetSkinImage. Both columns
            ' must exist before InitSkins adds rows.
            Dim dcSkinImg As DataColumn = New DataColumn("SkinImg", Type.GetType("System.Object"))
            dtskin.Columns.AddRange(New DataColumn() {strSkinName, dcSkinImg})
            InitSkins()

            RefreshIcon()

            ' When blnSQLhandleByUS is False, the document location group is hidden, the export
            ' group moves to (10, 194) and the backup warning link is never shown.
            If Not blnSQLhandleByUS Then
                gcDocLoc.Visible = False
                gcExport.Location = New Point(10, 194)
                hypLnkBackupWarning.Visible = False
            Else
                ' With bkWarning False the link is hidden. Otherwise it is hidden only when
                ' chkBackupWarning returns True, and it keeps its designer visibility when that
                ' returns False.
                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkWarning") = False Then
                    hypLnkBackupWarning.Visible = False
                Else
                    If chkBackupWarning() = True Then
                        hypLnkBackupWarning.Visible = False
                    End If

                End If

            End If

            frmRecords = New ClsRecordMgt(Server_Application.FORMTYPE.Server, strUserId)

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one dtskin row per registered skin, holding its display name and a 32x17 preview. A
    ''' single off-screen button is restyled with each skin in turn and reused as the painter source
    ''' for GetSkinImage.
    ''' </summary>
    Private Sub InitSkins()
        Try
            Dim button As New DevExpress.XtraEditors.SimpleButton()
            Dim rPic As New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
            For Each skin As DevExpress.Skins.SkinContainer In DevExpress.Skins.SkinManager.Default.Skins
                button.LookAndFeel.SetSkinStyle(skin.SkinName)
                Dim dRow As DataRow = dtskin.NewRow()
                Dim strSkinNameTemp As String = skin.SkinName
                ' The test ignores case, but Replace is case-sensitive, so only the exact spelling
                ' DevExpress is renamed: "DevExpress Style" becomes "Default Style".
                If strSkinNameTemp.ToUpper(Cl_En).StartsWith("DEVEXPRESS") Then
                    strSkinNameTemp = strSkinNameTemp.Replace("DevExpress", "Default")
                End If
                dRow("SkinName") = strSkinNameTemp 'skin.SkinName
                dRow("SkinImg") = GetSkinImage(button, 32, 17, 2)
                dtskin.Rows.Add(dRow)
            Next skin

            gdThemes.DataSource = dtskin
            gvThemes.Columns("SkinImg").ColumnEdit = rPic
            gvThemes.Columns("SkinImg").VisibleIndex = 0
            gvThemes.Columns("SkinName").VisibleIndex = 1

            gvThemes.Columns("SkinImg").Width = 32
            gvThemes.Columns("SkinImg").AppearanceCell.BackColor = Color.Gainsboro
            gvThemes.Columns("SkinName").Width = 100
            ' The current skin name is renamed the same way, so the popup's value matches the
            ' SkinName text in its row.
            If strskinname.ToUpper(Cl_En).StartsWith("DEVEXPRESS") Then 'Check for default theme.
                popUpConThemes.EditValue = strskinname.Replace("DevExpress", "Default")
            Else
                popUpConThemes.EditValue = strskinname
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the group panel background and border over the whole bitmap, then a button inset by
    ''' indent on every side. With 32x17 and indent 2, the button fills a 28x13 rectangle at (2,2).
    ''' After a caught error the function returns Nothing, and that row gets no image.
    ''' </summary>
    Private Function GetSkinImage(ByVal button As DevExpress.XtraEditors.SimpleButton, ByVal width As Integer, ByVal height As Integer, ByVal indent As Integer) As Bitmap
        Try
            Dim bmp As New Bitmap(width, height)
            ' Using disposes the Graphics before the bitmap is returned; the bitmap itself passes
            ' to the caller.
            Using g As Graphics = Graphics.FromImage(bmp)
                Dim args As New DevExpress.Utils.Drawing.StyleObjectInfoArgs(New DevExpress.Utils.Drawing.GraphicsCache(g))
                args.Bounds = New Rectangle(0, 0, width, height)
                button.LookAndFeel.Painter.GroupPanel.DrawObject(args)
                button.LookAndFeel.Painter.Border.DrawObject(args)
                args.Bounds = New Rectangle(indent, indent, width - indent * 2, height - indent * 2)
                button.LookAndFeel.Painter.Button.DrawObject(args)
            End Using
            Return bmp
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

#End Region

#Region "Functions"

    Public Sub AssignButtonImage()
        Try

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the SessionEnding event hooked in frmServer_Load. It only records the ending in
    ''' blnExit and does not cancel it.
    ''' </summary>
    Public Sub SessionEnd(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        Try
            blnExit = True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dsUsers on every call. One query reads group memberships and another reads users,
    ''' and each user's group names are joined into GROUPS. Both grids then bind to the same USER
    ''' table, and the selected tab picks the row filter.
    ''' </summary>
    Private Sub Load_Users()
        Try

            Dim dsTMP As DataSet
            Dim drTMP() As DataRow
            Dim iLoopU As Integer
            Dim strGroupName As String
            Dim iLoopG As Integer

            'Load users
            dsUsers = New DataSet
            If dsUsers.Tables.Count = 0 Then
                dsUsers.Tables.Add("USER")
                dsUsers.Tables.Add("ADUSER")

            End If
            ' The tables added just above are removed again, so dsUsers is empty before the USER
            ' fill.
            dsUsers.Tables.Clear()
            dsTMP = New DataSet
            dsTMP = objDB.cmdDataset("SELECT U.GROUPID,U.USERID,G.GROUPNAME FROM USERGROUP U, GROUPMASTER G WHERE U.GROUPID=G.GROUPID")
            ' The CASE texts 'Melranex' and 'Active Dir' are matched exactly by the row filters
            ' and by the edit check, so changing them here means changing them there too. Any
            ' other AUTHENTICATION value gives NULL, and the Users-tab filter then hides that row.
            ' Only rows with DELFLAG = '1' are loaded.
            objDB.cmdDataset("SELECT USERID,USERNAME,FULLNAME,EMAIL, CASE AUTHENTICATION WHEN 0 THEN 'Melranex' WHEN 1 THEN 'Active Dir' END AUTHENTICATION, CASE ACTIVE WHEN 1 THEN '" _
                                        & My.Resources.App_Yes & _
                                        "' WHEN 0 THEN '" & My.Resources.App_No & "' END ACTIVE FROM USERMASTER WHERE DELFLAG='1'  ORDER BY USERNAME", dsUsers, "USER")
            ' GROUPS is not in the query; the loop below fills it, and users without a group keep
            ' DBNull.
            dsUsers.Tables("USER").Columns.Add("GROUPS", Type.GetType("System.String"))
            For iLoopU = 0 To dsUsers.Tables("USER").Rows.Count - 1
                ' The membership rows are matched in memory by USERID, so the loop issues no query
                ' per user.
                drTMP = dsTMP.Tables(0).Select("USERID='" & dsUsers.Tables("USER").Rows(iLoopU)("USERID") & "'")
                strGroupName = ""
                For iLoopG = 0 To drTMP.Length - 1
                    strGroupName = strGroupName & drTMP(iLoopG)("GROUPNAME") & ", "
                Next
                ' Groups A and B build "A, B, "; dropping the last two characters gives "A, B".
                ' Length over 2 means at least one group matched.
                If strGroupName.Length > 2 Then
                    dsUsers.Tables("USER").Rows(iLoopU)("GROUPS") = strGroupName.Substring(0, strGroupName.Length - 2)
                End If
            Next
            gdUsers.DataSource = dsUsers.Tables("USER")
            ' VisibleIndex -1 hides the column but keeps its value, which the edit handler reads
            ' from the focused row.
            gvUsers.Columns("USERID").VisibleIndex = -1

            gvUsers.OptionsSelection.EnableAppearanceFocusedCell = False

            gvUsers.Columns("USERNAME").Caption = My.Resources.frmServer_gvUsers_Col_USERNAME_Cap
            gvUsers.Columns("FULLNAME").Caption = My.Resources.frmServer_gvUsers_Col_FULLNAME_Cap
            gvUsers.Columns("EMAIL").Caption = My.Resources.frmServer_gvUsers_Col_EMAIL_Cap
            gvUsers.Columns("AUTHENTICATION").Caption = My.Resources.frmServer_gvUsers_Col_AUTHENTICATION_Cap
            gvUsers.Columns("GROUPS").Caption = My.Resources.frmServer_gvUsers_Col_GROUPS_Cap
            gvUsers.Columns("ACTIVE").Caption = My.Resources.frmServer_gvUsers_Col_ACTIVE_Cap


            gvUsers.Columns("GROUPS").VisibleIndex = 5
            gvUsers.Columns("ACTIVE").VisibleIndex = 6
            gvUsers.Columns("USERNAME").Width = 65
            gvUsers.Columns("FULLNAME").Width = 100
            gvUsers.Columns("EMAIL").Width = 90
            gvUsers.Columns("AUTHENTICATION").Width = 60
            gvUsers.Columns("GROUPS").Width = 110
            gvUsers.Columns("ACTIVE").Width = 40
            gvUsers.Columns("USERNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

            'LoadAD
            gdADUsers.DataSource = dsUsers.Tables("USER")
            gvADUsers.Columns("USERID").VisibleIndex = -1
            gvADUsers.Columns("AUTHENTICATION").VisibleIndex = -1

            gvADUsers.OptionsSelection.EnableAppearanceFocusedCell = False
            gvADUsers.Columns("USERNAME").Caption = My.Resources.frmServer_gvUsers_Col_USERNAME_Cap
            gvADUsers.Columns("FULLNAME").Caption = My.Resources.frmServer_gvUsers_Col_FULLNAME_Cap
            gvADUsers.Columns("EMAIL").Caption = My.Resources.frmServer_gvUsers_Col_EMAIL_Cap

            gvADUsers.Columns("GROUPS").Caption = My.Resources.frmServer_gvUsers_Col_GROUPS_Cap
            gvADUsers.Columns("ACTIVE").Caption = My.Resources.frmServer_gvUsers_Col_ACTIVE_Cap

            gvADUsers.Columns("GROUPS").VisibleIndex = 4
            gvADUsers.Columns("ACTIVE").VisibleIndex = 5
            gvADUsers.Columns("USERNAME").Width = 65
            gvADUsers.Columns("FULLNAME").Width = 100
            gvADUsers.Columns("EMAIL").Width = 120
            gvADUsers.Columns("GROUPS").Width = 140
            gvADUsers.Columns("ACTIVE").Width = 40
            gvADUsers.Columns("USERNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

            ' The Users tab shows both authentication types; any other tab shows only Active Dir
            ' rows.
            If tcUsers.SelectedTabPage.Tag = "Users" Then
                dsUsers.Tables("USER").DefaultView.RowFilter = "AUTHENTICATION = 'Melranex' OR AUTHENTICATION = 'Active Dir'"
                gdUsers.DataSource = dsUsers.Tables("User").DefaultView
            Else

                dsUsers.Tables("USER").DefaultView.RowFilter = "AUTHENTICATION = 'Active Dir'"
                gdADUsers.DataSource = dsUsers.Tables("USER").DefaultView

            End If

            cmdAddUser.Focus()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Rows.Count counts every loaded row whatever the filter. With a limit of 5 and 5 rows, GU18
    ''' is shown and no dialog opens.
    ''' </summary>
    Private Sub cmdAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddUser.Click
        Dim dRowNew As DataRow
        ' Created before the Try so the Finally can dispose it on every path, including the early
        ' Exit Sub.
        Dim frm As New frmUser(1, "")
        Try
            If dsUsers.Tables("USER").Rows.Count >= strNoOfUsers Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("GU18"), strDVTitleServer, _
                                                       MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' Only OK adds a row, built from the dialog's values, so the grids update without
            ' reloading from the database.
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                dRowNew = dsUsers.Tables("USER").NewRow
                dRowNew("USERID") = frm.UserID
                dRowNew("USERNAME") = frm.UserName
                dRowNew("FULLNAME") = frm.FullName
                dRowNew("EMAIL") = frm.Email
                dRowNew("AUTHENTICATION") = frm.Authentication
                dRowNew("GROUPS") = frm.Groups
                dRowNew("ACTIVE") = frm.Active

                dsUsers.Tables("USER").Rows.Add(dRowNew)
            End If
            frm.Close()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            frm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Acts on the focused row, even though the guard checks SelectedRowsCount.
    ''' </summary>
    Private Sub cmdEditUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditUser.Click
        Dim frm As frmUser
        Try
            If gvUsers.SelectedRowsCount > 0 Then

                ' Only the user whose id is UR0001 may edit the UR0001 account; anyone else gets
                ' GU17 and the edit stops.
                If gvUsers.GetFocusedRowCellValue(gvUsers.Columns("USERID")) = "UR0001" AndAlso strUserId <> "UR0001" Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("GU17"), strDVTitleServer, _
                                                           MessageBoxButtons.OK, MessageBoxIcon.Warning)


                    Exit Sub
                End If

                If gvUsers.GetFocusedRowCellValue(gvUsers.Columns("AUTHENTICATION")) = "Active Dir" Then
                    Dim srtAddGroups_AD As String
                    ' For Active Dir users, when the named file server service logs on as
                    ' LocalSystem, the UL8 question is shown and No cancels the edit.
                    If getServiceLogon("MelranexFileServer") = "LocalSystem" Then
                        srtAddGroups_AD = Message("UL8")
                        ' UL8 takes three single line breaks and then a double one as its
                        ' placeholders.
                        If DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(srtAddGroups_AD, vbNewLine, vbNewLine, vbNewLine, vbNewLine & vbNewLine), _
                                                            strDVTitleServer, _
                                        MessageBoxButtons.YesNo, _
                                         MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                End If

                frm = New frmUser(2, gvUsers.GetFocusedRowCellValue("USERID"))
                frm.Text = My.Resources.Title_EditUser
                ' AUTHENTICATION is not written back. Setting cells through the view updates the
                ' bound DataRow.
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    gvUsers.SetFocusedRowCellValue(gvUsers.Columns("USERNAME"), frm.UserName)
                    gvUsers.SetFocusedRowCellValue(gvUsers.Columns("FULLNAME"), frm.FullName)
                    gvUsers.SetFocusedRowCellValue(gvUsers.Columns("EMAIL"), frm.Email)
                    gvUsers.SetFocusedRowCellValue(gvUsers.Columns("GROUPS"), frm.Groups)
                    gvUsers.SetFocusedRowCellValue(gvUsers.Columns("ACTIVE"), frm.Active)

                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            ' frm is only created after the checks pass, so it can still be Nothing here.
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub

#End Region


End Class
