' Form code for server-side management of users, groups and Active Directory settings. Grids are
' bound to the shared datasets dsUsers and dsGroups. Database changes go through objDB, and the
' grids are then updated in place rather than reloaded, except after adding AD users. Active
' Directory values live under one HKLM registry key, and the labels on the settings page are
' always refilled from that key after the settings dialog closes with OK. The blnFirstAD flag must
' be set while the checkbox is changed by code, so the change handler does not treat it as a user
' action.
#Region "Imports"

Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTab
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.IO
Imports Microsoft.Win32
Imports DVCommon.ModMain
Imports DBOperation

#End Region

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

#Region "User Creation "

    ''' <summary>
    ''' Deletes the focused user after confirmation. It then ends that user's open database sessions
    ''' if they come from a machine other than this server.
    ''' </summary>
    Private Sub cmdDeleteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteUser.Click
        Dim strUID As String
        Dim drArray() As DataRow
        Dim strCompName As String
        Dim strServerName As String
        Try
            ' UR0001 cannot be deleted. StrComp with no method argument uses the default binary
            ' comparison, so the ID must match exactly.
            If gvUsers.SelectedRowsCount > 0 Then
                If StrComp(CStr(gvUsers.GetFocusedRowCellValue(gvUsers.Columns("USERID"))), "UR0001") = 0 Then
                    XtraMessageBox.Show(Me, Message("GU16"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' Button2 is the default, so pressing Enter answers No.
                If XtraMessageBox.Show(Message("GU2") & vbNewLine & Message("GU3"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    strUID = gvUsers.GetFocusedRowCellValue("USERID")
                    arrParam = New ArrayList
                    arrValue = New ArrayList
                    arrParam.Add("UID")
                    arrValue.Add(strUID)
                    objDB.storeProcedureNonQuery("DELUSER", arrParam, arrValue)
                    ' Single quotes are doubled so the ID stays a literal inside the DataTable
                    ' filter expression. The local row is then removed and AcceptChanges commits
                    ' the removal, so the table has no pending delete left.
                    drArray = dsUsers.Tables("USER").Select("USERID = '" & Replace(strUID, "'", "''") & "'")
                    drArray(0).Delete()
                    dsUsers.AcceptChanges()

                    ' The user's computer name is compared case-insensitively with this machine's
                    ' name. Sessions from the server machine itself, which include this
                    ' application's own connections, are never killed.
                    strCompName = objDB.cmdExecuteScalar("SELECT COMPUTERNAME FROM USERMASTER WHERE USERID='" & Replace(strUID, "'", "''") & "'", False)
                    strServerName = My.Computer.Name.ToString()
                    Try
                        If String.Compare(strServerName, strCompName, True) <> 0 Then
                            ' Builds one batch of KILL statements for every session in this
                            ' database opened from the user's host. For example, sessions 53 and
                            ' 61 give "KILL 53; KILL 61; ", which EXEC then runs. The LOGIN flag
                            ' is then reset to '0'.
                            objDB.cmdExecuteNonQuery("DECLARE @SQL VARCHAR(8000) SELECT @SQL=COALESCE(@SQL,'')+'KILL '+CAST(SPID AS VARCHAR(10))+ '; ' FROM SYS.SYSPROCESSES WHERE DBID=DB_ID('" & Replace(DBName, "'", "''") & "') AND HOSTNAME='" & Replace(strCompName, "'", "''") & "' EXEC(@SQL)  ", Nothing, Nothing, Nothing, Nothing)
                            objDB.cmdExecuteNonQuery("UPDATE USERMASTER SET LOGIN='0' WHERE USERID='" & Replace(strUID, "'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the edit dialog on a left double-click over a row cell or row indicator. It does this
    ''' by raising the Edit button's click.
    ''' </summary>
    Private Sub gdUser_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gdUsers.DoubleClick
        Dim info As GridHitInfo = New GridHitInfo
        Try
            ' The plain EventArgs is cast to MouseEventArgs to get the button and position. A
            ' right-button double-click does nothing.
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).Button = MouseButtons.Right Then Exit Sub
            info = gvUsers.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).Y))
            ' The hit-test result is compared by the enum's name. Clicks on headers, empty space
            ' or group rows are ignored.
            If info.HitTest.ToString() = "RowCell" OrElse info.HitTest.ToString() = "RowIndicator" Then
                cmdEditUser.PerformClick()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds Active Directory users through a separate dialog, guarded by three checks in order: AD
    ''' must be enabled, the user limit must not be reached, and the user must confirm the
    ''' LocalSystem warning.
    ''' </summary>
    Private Sub cmdAddADUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddADUsers.Click
        Dim frmADUsers As frmAddADUsers
        Dim strMsg As String
        Try
            ' A late-bound comparison against False. SetValue with a Boolean stores its text form,
            ' so "False" compares equal here.
            If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADEnabled") = False Then
                XtraMessageBox.Show(Me, Message("GU27"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Counts every row in the USER table, whatever tab filter is set, against the licensed
            ' limit held in strNoOfUsers.
            If dsUsers.Tables("USER").Rows.Count >= strNoOfUsers Then
                XtraMessageBox.Show(Me, Message("GU18"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Warns when the file-server Windows service reports LocalSystem as its logon account.
            ' Four newline arguments fill the placeholders in the UL8 text, and answering No
            ' cancels the add.
            If getServiceLogon("MelranexFileServer") = "LocalSystem" Then

                strMsg = String.Format(Message("UL8"), vbNewLine, vbNewLine, vbNewLine, vbNewLine & vbNewLine)

                If XtraMessageBox.Show(strMsg, strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If

            frmADUsers = New frmAddADUsers
            If frmADUsers.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Users are reloaded only when the dialog returns OK, because the added rows come
                ' from the database.
                Load_Users()
            End If
            frmADUsers.Dispose()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Switches the row filter by the Tag of the selected tab page. Both grids bind to the same
    ''' DefaultView, so the filter set for one tab also applies to the other grid.
    ''' </summary>
    Private Sub tcUsers_SelectedPageChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles tcUsers.SelectedPageChanged
        Try
            Select Case e.Page.Tag
                Case "Users"
                    ' The Users tab shows both local and Active Directory accounts, while the AD
                    ' Users tab shows only the latter.
                    dsUsers.Tables("USER").DefaultView.RowFilter = "AUTHENTICATION = 'Melranex' OR AUTHENTICATION = 'Active Dir'"
                    gdUsers.DataSource = dsUsers.Tables("User").DefaultView
                Case "AD Users"
                    dsUsers.Tables("USER").DefaultView.RowFilter = "AUTHENTICATION = 'Active Dir'"
                    gdADUsers.DataSource = dsUsers.Tables("User").DefaultView
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "Group Creation"

    ''' <summary>
    ''' Reloads all groups into a new dataset ordered by name, binds the grid and sets its columns.
    ''' Edit and Delete are enabled only when a row is selected.
    ''' </summary>
    Private Sub Load_Groups()
        Try
            dsGroups = New DataSet
            If dsGroups.Tables.Count = 0 Then dsGroups.Tables.Add("GROUP")
            dsGroups.Tables.Clear()
            objDB.cmdDataset("SELECT GROUPID,GROUPNAME,GROUPDESC FROM GROUPMASTER ORDER BY GROUPNAME", dsGroups, "GROUP")

            gdGroup.DataSource = dsGroups.Tables("GROUP")

            ' GROUPID stays in the bound table for lookups but is hidden from view. Captions are
            ' set by position, and positions 1 and 2 follow the SELECT column order, name then
            ' description.
            gvGroup.Columns("GROUPID").VisibleIndex = -1
            gvGroup.Columns(1).Caption = My.Resources.Cap_Name
            gvGroup.Columns(2).Caption = My.Resources.Cap_Desc

            gvGroup.OptionsSelection.EnableAppearanceFocusedCell = False
            gvGroup.Columns("GROUPNAME").Width = 100
            gvGroup.Columns("GROUPNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            gvGroup.Columns("GROUPDESC").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            If gvGroup.SelectedRowsCount > 0 Then
                cmdEditGroup.Enabled = True
                cmdDeleteGroup.Enabled = True
            Else
                cmdEditGroup.Enabled = False
                cmdDeleteGroup.Enabled = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the group dialog in mode 1 with an empty ID. On OK it appends the returned ID, name
    ''' and description to the bound table, so the new group shows without a reload.
    ''' </summary>
    Private Sub cmdAddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddGroup.Click
        Dim frmGR As New frmGroup(1, "")
        Dim dr As DataRow
        Try
            If frmGR.ShowDialog() = Windows.Forms.DialogResult.OK Then
                dr = dsGroups.Tables("GROUP").NewRow()
                dr("GROUPID") = frmGR.grId
                dr("GROUPNAME") = frmGR.grName
                dr("GROUPDESC") = frmGR.grDesc
                dsGroups.Tables("GROUP").Rows.Add(dr)
            End If
            frmGR.Close()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Dispose runs in Finally, so the dialog is released even if adding the row fails.
            frmGR.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the group dialog in mode 2 for the focused group's ID. On OK only the focused grid
    ''' row's name and description are updated; the row is not re-read.
    ''' </summary>
    Private Sub cmdEditGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditGroup.Click
        Try
            If gvGroup.SelectedRowsCount > 0 Then
                Dim frmGR As New frmGroup(2, CStr(gvGroup.GetFocusedRowCellValue("GROUPID")))
                frmGR.Text = My.Resources.Title_EditGroup
                If frmGR.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    gvGroup.SetFocusedRowCellValue(gvGroup.Columns("GROUPNAME"), frmGR.grName)
                    gvGroup.SetFocusedRowCellValue(gvGroup.Columns("GROUPDESC"), frmGR.grDesc)
                End If
                frmGR.Close()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the focused group after confirmation. GR0001 is refused through a case-sensitive
    ''' binary comparison.
    ''' </summary>
    Private Sub cmdDeleteGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteGroup.Click

        Dim strGRID As String

        Try
            If gvGroup.SelectedRowsCount > 0 Then
                strGRID = gvGroup.GetFocusedRowCellValue(gvGroup.Columns("GROUPID"))
                If StrComp(strGRID, "GR0001", CompareMethod.Binary) = 0 Then
                    XtraMessageBox.Show(Me, Message("GU1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                If XtraMessageBox.Show(Message("GU33"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' The database row is deleted first, so the grid row is removed only when the
                    ' delete does not throw.
                    objDB.cmdExecuteNonQuery("DELETE FROM GROUPMASTER WHERE GROUPID='" + Replace(strGRID, "'", "''") + "'", Nothing, Nothing, Nothing, Nothing)
                    gvGroup.DeleteSelectedRows()
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            arrParam = Nothing
            arrValue = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same double-click rule as the user grid: a left double-click on a row cell or indicator
    ''' raises the Edit Group button.
    ''' </summary>
    Private Sub gdGroup_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gdGroup.DoubleClick
        Dim info As GridHitInfo = New GridHitInfo
        Try
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).Button = MouseButtons.Right Then Exit Sub
            info = gvGroup.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).Y))
            If info.HitTest.ToString() = "RowCell" OrElse info.HitTest.ToString() = "RowIndicator" Then
                cmdEditGroup.PerformClick()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "Active Directory Settings"

    ''' <summary>
    ''' Fills the Active Directory settings page from the registry key. The checkbox is set while
    ''' blnFirstAD is True, so chkEnableAD_CheckedChanged returns at once instead of opening a
    ''' dialog or asking for confirmation.
    ''' </summary>
    Private Sub Load_ADSettings()
        Try
            blnFirstAD = True
            Dim bEnabled As Boolean = CBool(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADEnabled"))
            If bEnabled = True Then
                chkEnableAD.CheckState = CheckState.Checked
                ADSettingGroupEnable(True)
            Else
                chkEnableAD.CheckState = CheckState.Unchecked
                ADSettingGroupEnable(False)
            End If
            blnFirstAD = False
            ' Each value is converted with CStr, so a missing value shows as an empty label.
            lblADDomaintxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADDomain"))
            lblADServertxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADServer"))
            lblADPorttxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADPort"))
            lblADUsertxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADuser"))
            ' The stored password is never shown, only a fixed mask. A missing value compares
            ' equal to "" and leaves the label empty.
            If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADpwd") <> "" Then
                lblADpwdtxt.Text = "********"
            Else
                lblADpwdtxt.Text = ""
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles user changes to the Enable AD checkbox. Checking it needs all five setting labels to
    ''' be filled; if any is empty, the settings dialog opens. Unchecking it, after confirmation,
    ''' disables AD and clears every stored AD value.
    ''' </summary>
    Private Sub chkEnableAD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableAD.CheckedChanged
        Dim fromAdset As frmActivedirectoySetting
        Try
            If blnFirstAD = True Then Exit Sub
            If chkEnableAD.CheckState = CheckState.Checked Then
                ' Trimmed label text is the test, so a label holding only spaces counts as empty.
                If lblADDomaintxt.Text.Trim <> "" AndAlso lblADServertxt.Text.Trim <> "" AndAlso lblADPorttxt.Text.Trim <> "" AndAlso lblADUsertxt.Text.Trim <> "" AndAlso lblADpwdtxt.Text.Trim <> "" Then
                    ADSettingGroupEnable(True)
                Else
                    fromAdset = New frmActivedirectoySetting(False)
                    If fromAdset.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' The dialog is expected to have written the values, so the labels are
                        ' refilled from the registry rather than from the dialog.
                        lblADDomaintxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADDomain"))
                        lblADServertxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADServer"))
                        lblADPorttxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADPort"))
                        lblADUsertxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADuser"))

                        If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADpwd") <> "" Then
                            lblADpwdtxt.Text = "********"
                        Else
                            lblADpwdtxt.Text = ""
                        End If
                        ' The key is reopened writable (second argument True) for each SetValue.
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADEnabled", True)
                    Else
                        ' If the dialog is cancelled, the checkbox goes back to unchecked and
                        ' ADEnabled is stored as False.
                        chkEnableAD.CheckState = CheckState.Unchecked
                        Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADEnabled", False)
                    End If
                    fromAdset.Dispose()
                End If
            Else
                ' OKCancel confirmation. On OK the group is disabled and all six AD registry
                ' values are overwritten, with ADEnabled set to False and the rest to empty
                ' strings.
                If XtraMessageBox.Show(Me, Message("GU44"), strDVTitleServer, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                    ADSettingGroupEnable(False)
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADEnabled", False)
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADDomain", "")
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADServer", "")
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADPort", "")
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADuser", "")
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ADpwd", "")
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables all caption labels, value labels and the Edit button together, so the
    ''' page never shows a mix of states.
    ''' </summary>
    Private Sub ADSettingGroupEnable(blnValue As Boolean)
        Try
            lblADDomain.Enabled = blnValue
            lblADServerName.Enabled = blnValue
            lblADPort.Enabled = blnValue
            lblADUser.Enabled = blnValue
            lblADPwd.Enabled = blnValue
            lblADDomaintxt.Enabled = blnValue
            lblADServertxt.Enabled = blnValue
            lblADPorttxt.Enabled = blnValue
            lblADUsertxt.Enabled = blnValue
            lblADpwdtxt.Enabled = blnValue
            cmdEditADSetting.Enabled = blnValue
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the settings dialog. On OK the labels are refilled from the registry and the group
    ''' is enabled. On Cancel nothing on the page changes.
    ''' </summary>
    Private Sub cmdEditADSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditADSetting.Click
        Dim fromAdset As frmActivedirectoySetting
        Try
            fromAdset = New frmActivedirectoySetting(False)
            If fromAdset.ShowDialog() = Windows.Forms.DialogResult.OK Then
                lblADDomaintxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADDomain"))
                lblADServertxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADServer"))
                lblADPorttxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADPort"))
                lblADUsertxt.Text = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADuser"))
                If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ADpwd") <> "" Then
                    lblADpwdtxt.Text = "********"
                Else
                    lblADpwdtxt.Text = ""
                End If
                ADSettingGroupEnable(True)
            End If
            fromAdset.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
