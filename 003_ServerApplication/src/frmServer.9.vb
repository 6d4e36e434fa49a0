' Drives the server console form: it restarts single Windows services picked in the service grid,
' handles the tray menu, hides the window to the tray instead of closing, and loads each settings
' tab's data when that tab is selected. Database reads go through objDB; the restart handler
' rebuilds objDB from connectionString after a service has been bounced. The flags blnExit and
' blnSilent are shared with code outside this file. The activate, open and closing handlers set
' and read these flags to decide whether the window shows or hides and whether a close is
' cancelled. The watch-folder section builds its own DataTable, folds several joined security rows
' into one row per folder, and binds it to the gvSWF grid.
Option Strict Off
Imports System
Imports System.IO.File
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Rectangle
Imports System.ServiceProcess
Imports System.ServiceProcess.ServiceController
Imports System.Management
Imports System.Security.AccessControl
Imports System.ComponentModel
Imports System.String
Imports DevExpress
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports OpenVault
Imports Microsoft
Imports DevExpress.XtraBars
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Resources
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Built once by createTableWF and then reused. Later refreshes only clear its rows, so the
    ''' grid stays bound to the same table object.
    ''' </summary>
    Dim dtWatchFolder As DataTable
    ''' <summary>
    ''' Filled by FillProfile and disposed in its Finally block.
    ''' </summary>
    Dim dsProfile As DataSet

    ''' <summary>
    ''' Maps the focused row of gvServices to a service by position: rows 0 to 3 are FileServer,
    ''' OCRService, Misc_Service and DocsAlert, and row 4 is SQL_Server. Row 4 asks with message SR1
    ''' instead of SR12. Answering No exits before any refresh. Any other row handle restarts
    ''' nothing but still runs the refresh steps below.
    ''' </summary>
    Private Sub btnRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Select Case gvServices.FocusedRowHandle
                Case 0
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        WaitCursor()
                        Stop_Service(Service.FileServer, False)
                        Start_Service(Service.FileServer)
                    Else
                        Exit Sub
                    End If
                Case 1
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        WaitCursor()
                        Stop_Service(Service.OCRService, False)
                        Start_Service(Service.OCRService)
                    Else
                        Exit Sub
                    End If
                Case 2
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        WaitCursor()
                        Stop_Service(Service.Misc_Service, False)
                        Start_Service(Service.Misc_Service)
                    Else
                        Exit Sub
                    End If
                Case 3
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        WaitCursor()
                        Stop_Service(Service.DocsAlert, False)
                        Start_Service(Service.DocsAlert)
                    Else
                        Exit Sub
                    End If
                Case 4
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("SR1"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        WaitCursor()
                        Stop_Service(Service.SQL_Server, False)
                        Start_Service(Service.SQL_Server)
                    Else
                        Exit Sub
                    End If
            End Select

            ' The database connection object is created anew after the restart rather than reusing
            ' the one that existed while the service was down.
            objDB = New DBOperation.clsSQLDBOperation(connectionString)

            RefreshIcon()
            DefaultCursorSB()

            ' Connect mode 3 is the same mode in which frmServer_Activated disables logout. Here
            ' it passes False to showtab_change, and every other mode passes True.
            If strConnectMode = 3 Then
                showtab_change(False, 0)

            Else
                showtab_change(True, 0)
            End If
            ' Status, user count and tray icon are re-read so the grid reflects the service's new
            ' state.
            service_status()
            lblusercount.Text = userLoggedInCount()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub frmServer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' Clearing blnExit means the next ordinary close is treated as a hide-to-tray again.
            blnExit = False
            ' blnSilent is consumed on one activation only. It hides the form that one time and is
            ' then reset, so every later activation shows the window.
            If blnSilent Then
                Me.Visible = False
                blnSilent = False
            Else
                Me.Visible = True
            End If

            ' In connect mode 3 the tray tooltip switches to the logged-off text and tab 4 is
            ' shown. Logout is disabled and Exit enabled. Nodes(1) requires the left tree to hold
            ' at least two root nodes, or the index throws and is logged.
            If strConnectMode = 3 Then
                dvpNotifyIcon.Visible = True
                dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                showtab_change(False, 4)
                trvleft.Nodes(1).ExpandAll()
                btnLogout.Enabled = False
                btnExit.Enabled = True
            Else
                btnLogout.Enabled = True
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub popOpen_ItemClick_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popOpen.ItemClick
        Try
            ' A hidden or minimized window is restored, centred and given a fresh tray icon. An
            ' already visible one is only brought to the front.
            If Me.Visible = False Or Me.WindowState = FormWindowState.Minimized Then
                blnExit = False
                RefreshIcon()
                Me.Visible = True
                Me.WindowState = FormWindowState.Normal
                Me.StartPosition = FormStartPosition.CenterScreen
            Else
                Me.Activate()
            End If
            ' Runs after both branches, so memory trimming happens on every Open click.
            optimizeMemory()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub popStartSer_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popStartSer.ItemClick
        Try
            ' Each tray service command delegates to a bulk routine, and only logs or shows
            ' exceptions that escape it.
            StartAllServices()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub popStopSer_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popStopSer.ItemClick
        Try
            StopAllServices()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub popRestartSer_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popRestartSer.ItemClick
        Try
            RestartAllServices()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' End terminates the process at once without closing forms, so the tray icon is cleared and
    ''' disposed here first. That happens before the registry write. If OpenSubKey returns Nothing
    ''' or the write is refused, the exception is logged and the app still ends after the Try
    ''' block.
    ''' </summary>
    Private Sub popExit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popExit.ItemClick
        Try
            dvpNotifyIcon.Icon = Nothing
            dvpNotifyIcon.Dispose()
            blnExit = True
            ' The key is opened writable so the current skin name can be saved for the next start.
            Dim objParamReg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            objParamReg.SetValue("skin", strskinname)
            End
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        End
    End Sub

    ''' <summary>
    ''' Closing completes when Windows ends the session, or when blnExit is True and the runtime is
    ''' shutting down. Every other close
    ''' hides the form, keeps the tray icon and cancels. Quitting otherwise goes through popExit,
    ''' whose End statement stops the process without raising this event.
    ''' </summary>
    Private Sub frmServiceGuard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' The handler is typed for CancelEventArgs. TryCast yields Nothing for any other
            ' argument type, and then the Windows-shutdown test is skipped.
            Dim fce As FormClosingEventArgs = TryCast(e, FormClosingEventArgs)
            ' On Windows shutdown the icon is removed from the tray and e.Cancel is left False, so
            ' the close goes ahead.
            If fce IsNot Nothing AndAlso fce.CloseReason = CloseReason.WindowsShutDown Then
                dvpNotifyIcon.Visible = False
                dvpNotifyIcon.Icon = Nothing
                Exit Sub
            End If
            If blnExit = True Then
                ' A set blnExit lets the close complete only while the runtime is shutting down.
                ' Otherwise it falls into the same hide-and-cancel path as an unset flag.
                If (Environment.HasShutdownStarted) Then
                    dvpNotifyIcon.Visible = False
                    dvpNotifyIcon.Icon = Nothing
                Else
                    Me.Visible = False

                    ' Not applies to the whole comparison here, so the icon is re-shown and
                    ' refreshed only if it is currently hidden.
                    If Not dvpNotifyIcon.Visible = True Then
                        dvpNotifyIcon.Visible = True
                        RefreshIcon()
                        dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                    End If

                    ' Cancelling keeps the form and its tray icon alive. The window is merely
                    ' hidden.
                    e.Cancel = True
                    optimizeMemory()
                    blnExit = True
                End If
            Else
                Me.Visible = False

                If Not dvpNotifyIcon.Visible = True Then
                    dvpNotifyIcon.Visible = True
                    RefreshIcon()
                    dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                End If

                e.Cancel = True
                optimizeMemory()
                blnExit = True
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the new page's Tag string, so a renamed tag silently stops its loader. Tags
    ''' HP, RT, CF, FY and EMAILALERT match but do nothing. Most data tabs call CheckService before
    ''' loading.
    ''' </summary>
    Private Sub tcServer_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles tcServer.SelectedPageChanged
        Try
            Select Case e.Page.Tag
                Case "SERVICE"
                    service_status()
                    lblusercount.Text = userLoggedInCount()
                    RefreshIcon()
                Case "REPOSITORY"
                    Repository()
                    DefaultSetting()
                Case "USER"
                    CheckService()
                    Load_Users()
                Case "PROFILE"
                    CheckService()
                    FillProfile()
                    FillProperties()
                Case "CLIENT"
                    CheckService()
                    UserList()
                Case "LICENCE"
                    Keys_Display()
                    Licensekey("S")

                Case "OTHER"
                    CheckService()
                    getVersionDelInfo()

                Case "WF"
                    GetServerWFdata()

                Case "OCR"
                    Display_OCR()
                Case "BR"
                    defaultSettingBackup()
                Case "RESTORE"
                    defaultSettingRestore()
                Case "ABOUT"
                    Dim culture As String
                    ' If the Server key or the LNCULTURE value is missing, the Nothing result
                    ' throws here. The exception is logged and the panel keeps its previous
                    ' visibility.
                    Using objParamReg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
                        culture = objParamReg.GetValue("LNCULTURE").ToString
                    End Using
                    ' The distributor panel is shown only for the exact culture string tr-TR.
                    If culture = "tr-TR" Then
                        pnlDistributor.Visible = True
                    Else
                        pnlDistributor.Visible = False
                    End If
                Case "EMAILALERT"

                Case "AUDITTRAIL"
                    lblATNote.Text = Message("AT1")
                    FillUser()
                Case "GROUPS"
                    CheckService()
                    Load_Groups()

                Case "AD"
                    Load_ADSettings()
                Case "HP"
                Case "FS"
                    Load_Fulltext()
                    FTSDefaultSetting()
                Case "RT"
                Case "CF"
                Case "FY"
                Case "EX"
                    defaultExportSetting()
                Case "Reports"
                    ' The Reports tab uses the overloads below, which fill the given report
                    ' controls instead of the audit-trail lists.
                    FillUser(chkCheckedOutOwner)
                    FillProfile(chkAssignProfile)
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Overloads Sub FillUser(ByRef chkUsercontrol As CheckedComboBoxEdit)
        Dim ds As New DataSet
        Try
            ' Only users with DELFLAG '1' are listed, sorted by name.
            objDB.cmdDataset("SELECT USERNAME,USERID FROM USERMASTER WHERE DELFLAG = '1' ORDER BY USERNAME", ds, "FILLUSERNAME")
            chkUsercontrol.Properties.DataSource = ds.Tables("FILLUSERNAME")
            chkUsercontrol.Properties.DisplayMember = "USERNAME"
            ' ValueMember is USERNAME, not USERID, so the checked values this control returns are
            ' user names.
            chkUsercontrol.Properties.ValueMember = "USERNAME"
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ds.Dispose()
        End Try
    End Sub

    Private Overloads Sub FillProfile(ByRef chkProfileControl As ComboBoxEdit)

        dsProfile = New DataSet()
        Try
            dsProfile = objDB.cmdDataset("SELECT PROFILENAME FROM PROFILE")
            ' The list is cleared before the emptiness check, so a query with no rows leaves the
            ' combo empty rather than stale.
            chkProfileControl.Properties.Items.Clear()
            If ((dsProfile.Tables.Count > 0) AndAlso (dsProfile.Tables(0).Rows.Count > 0)) Then

                Dim intApp As Integer
                For intApp = 0 To dsProfile.Tables(0).Rows.Count - 1
                    chkProfileControl.Properties.Items.Add((dsProfile.Tables(0).Rows(intApp)("PROFILENAME")))
                Next
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            dsProfile.Dispose()
        End Try
    End Sub

#Region "WATCHFOLDER"
    ''' <summary>
    ''' Column names must match columns of the WATCHFOLDER query in GetServerWFdata, because every
    ''' column except FILLERS and LASTMODIFYDATETIME is copied by name. A column added here that the
    ''' query lacks makes that copy throw. If anything throws, the error is logged and the function
    ''' returns Nothing.
    ''' </summary>
    Private Function createTableWF() As DataTable
        Dim dtTable As New DataTable
        Try
            Dim dcols(15) As DataColumn
            dcols(0) = New DataColumn("WFID", Type.GetType("System.Int32"))
            dcols(1) = New DataColumn("LOCAL_GLOBALWATCHFOLDER", Type.GetType("System.Boolean"))
            dcols(2) = New DataColumn("USERID", Type.GetType("System.String"))
            dcols(3) = New DataColumn("PRESERVEFOL", Type.GetType("System.Boolean"))
            dcols(4) = New DataColumn("KEEPORIGINALDATE", Type.GetType("System.Boolean"))
            dcols(5) = New DataColumn("DELETEFROMSOURCE", Type.GetType("System.Boolean"))
            dcols(6) = New DataColumn("LASTMODIFYDATETIME", Type.GetType("System.DateTime"))
            dcols(7) = New DataColumn("DESCRIPTION", Type.GetType("System.String"))
            dcols(8) = New DataColumn("KEEPORIGINALOBJ", Type.GetType("System.Boolean"))
            dcols(9) = New DataColumn("FOLDERNAME", Type.GetType("System.String"))
            dcols(10) = New DataColumn("FOLDERPATH", Type.GetType("System.String"))
            ' FILLERS has no source column. It is built from the joined NAME values.
            dcols(11) = New DataColumn("FILLERS", Type.GetType("System.String"))
            dcols(12) = New DataColumn("INCLUDESUBFOL", Type.GetType("System.Boolean"))
            dcols(13) = New DataColumn("CHECKMINUTES", Type.GetType("System.Int32"))

            dtTable.Columns.AddRange(dcols)
            Return dtTable
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads global watch folders that are not marked deleted and shows one grid row per folder.
    ''' The left joins produce one result row per folder and permitted user or group, so the rows
    ''' are grouped by WFID.
    ''' </summary>
    Private Sub GetServerWFdata()
        Dim ds As New DataSet
        Try
            ' WFP.USERID is matched against both user and group IDs. ISNULL prefers the group name
            ' and falls back to the user name. A folder with no security rows still returns one
            ' row, with NAME null.
            objDB.cmdDataset("SELECT WF.* ,ISNULL(G.GROUPNAME,U.USERNAME) NAME FROM WATCHFOLDER WF LEFT OUTER JOIN WATCHFOLDERSECURITY WFP ON WF.WFID=WFP.WFID LEFT OUTER JOIN USERMASTER U ON WFP.USERID=U.USERID LEFT OUTER JOIN GROUPMASTER G ON WFP.USERID=G.GROUPID WHERE  LOCAL_GLOBALWATCHFOLDER=1 AND WF_DELETED_MARKED='FALSE' ORDER BY FOLDERNAME", ds, "WF")

            If dtWatchFolder Is Nothing Then
                dtWatchFolder = createTableWF()
            Else
                dtWatchFolder.Rows.Clear()
            End If
            Dim wfid
            ' Distinct WFIDs drive the loop, so each folder appears once however many security
            ' rows it has.
            wfid = (From p1 In ds.Tables("WF") Select p1.Item("WFID")).Distinct

            If Not wfid Is Nothing Then
                For Each idd In wfid
                    Dim drNewWatchFolder As DataRow
                    ' First cannot fail here, because idd was taken from this same table. The
                    ' folder's own fields are identical on every joined row, so any row serves.
                    Dim drWatchFolder As DataRow = (From p2 In ds.Tables("WF") Where p2.Item("WFID") = idd).First
                    If Not drWatchFolder Is Nothing Then
                        drNewWatchFolder = dtWatchFolder.NewRow
                        For Each datacolwatchfolder As DataColumn In dtWatchFolder.Columns
                            If Not datacolwatchfolder.ColumnName = "FILLERS" And Not datacolwatchfolder.ColumnName = "LASTMODIFYDATETIME" Then
                                drNewWatchFolder.Item(datacolwatchfolder.ColumnName) = drWatchFolder.Item(datacolwatchfolder.ColumnName)
                            ElseIf datacolwatchfolder.ColumnName = "LASTMODIFYDATETIME" Then
                                ' A null modification time is not copied, and the new row's cell
                                ' is left at its default.
                                If Not drWatchFolder.Item(datacolwatchfolder.ColumnName) Is System.DBNull.Value Then
                                    drNewWatchFolder.Item(datacolwatchfolder.ColumnName) = drWatchFolder.Item(datacolwatchfolder.ColumnName)
                                End If

                            End If
                        Next

                        Dim strfillers As String = ""
                        ' Every name joined to this folder is collected, including the one on the
                        ' row copied above.
                        Dim denoCol = From p In ds.Tables("WF") Where p.Item("WFID") = idd Select p.Item("NAME")
                        If Not denoCol.Equals(Nothing) Then
                            ' Non-null names are joined with " , ". For example, rows for WFID 7
                            ' with NAME Group A, null and User B give "Group A , User B". A folder
                            ' with only null names gets an empty string.
                            For Each rr In denoCol
                                If Not rr Is DBNull.Value Then
                                    If strfillers = "" Then
                                        strfillers = rr.ToString
                                    Else
                                        strfillers = strfillers & " , " & rr.ToString
                                    End If

                                End If
                            Next
                            drNewWatchFolder.Item("FILLERS") = strfillers
                            dtWatchFolder.Rows.Add(drNewWatchFolder)
                            ' Accepting changes after each add leaves the table with no pending
                            ' row states.
                            dtWatchFolder.AcceptChanges()

                        End If
                    End If

                Next

            End If

            ' Binding happens even when there are no rows, so the column setup below always finds
            ' its columns.
            gdSWF.DataSource = dtWatchFolder
            gvSWF.Columns("WFID").Visible = False
            gvSWF.Columns("LOCAL_GLOBALWATCHFOLDER").Visible = False
            gvSWF.Columns("USERID").Visible = False
            gvSWF.Columns("PRESERVEFOL").Visible = False
            gvSWF.Columns("KEEPORIGINALDATE").Visible = False
            gvSWF.Columns("DELETEFROMSOURCE").Visible = False
            gvSWF.Columns("LASTMODIFYDATETIME").Visible = False
            gvSWF.Columns("DESCRIPTION").Visible = False
            gvSWF.Columns("KEEPORIGINALOBJ").Visible = False
            gvSWF.Columns("FOLDERNAME").Caption = My.Resources.Cap_Name
            gvSWF.Columns("FOLDERPATH").Caption = My.Resources.Cap_Location
            gvSWF.Columns("INCLUDESUBFOL").Caption = My.Resources.Cap_IncSubfldr
            gvSWF.Columns("CHECKMINUTES").Caption = My.Resources.Cap_Chkmins
            gvSWF.Columns("FILLERS").Caption = My.Resources.Cap_Filling
            ' FILLERS and CHECKMINUTES are moved to fixed display positions after the internal
            ' columns are hidden.
            gvSWF.Columns("FILLERS").VisibleIndex = 4
            gvSWF.Columns("CHECKMINUTES").VisibleIndex = 3
            ' A plain TextEdit replaces the default check box, so the column can show the Yes/No
            ' resource strings through the BooleanFormatter.
            gvSWF.Columns("INCLUDESUBFOL").ColumnEdit = Me.gvSWF.Columns("INCLUDESUBFOL").View.GridControl.RepositoryItems.Add("TextEdit")
            gvSWF.Columns("INCLUDESUBFOL").DisplayFormat.FormatType = FormatType.Custom
            gvSWF.Columns("INCLUDESUBFOL").DisplayFormat.Format = (New BooleanFormatter(My.Resources.App_Yes, My.Resources.App_No))
            ' Edit and Delete are enabled only while the grid has at least one row.
            If gvSWF.RowCount = 0 Then
                cmdEditWatchFolder.Enabled = False
                cmdDelWatchFolder.Enabled = False
            ElseIf gvSWF.RowCount > 0 Then
                cmdEditWatchFolder.Enabled = True
                cmdDelWatchFolder.Enabled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

End Class
