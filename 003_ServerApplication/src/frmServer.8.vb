' Drives the service-control part of the server console form. It starts and stops the Windows
' services listed in the gvServices grid and writes each action into the grid's Status, Start and
' Stopped cells. After acting, each button handler runs the same chain: RefreshIcon reads the
' ServiceController fields to set the start/stop buttons, the popup items and the tray icon;
' showtab_change hides or reveals tab pages and tree nodes; service_status runs last. Grid row
' handles 0 to 4 are tied by position to specific services, so reordering the grid rows changes
' which service a click controls. ShowTab is a simpler switch for the tab pages and the logout
' link alone.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' RefreshIcon reads these public controllers but does not create them, so they must be
    ''' assigned before it runs; otherwise its Status reads throw into its Catch.
    ''' </summary>
    Public docsFileServer As ServiceController
    Public docsSQL As ServiceController
    Public docsOCRSB As ServiceController

    ''' <summary>
    ''' Sets the enabled state and image of the start-all and stop-all buttons and of the matching
    ''' popup items from the current service states. It swaps the tray icon only when every watched
    ''' service is up or every one is down. The SQL controller counts only when blnSQLhandleByUS is
    ''' True; otherwise three services decide.
    ''' </summary>
    Public Sub RefreshIcon()
        ' Each flag is 0 while its service is in any state other than Stopped or StopPending, and
        ' 1 once it is stopped or stopping, so ORing the flags tells whether at least one watched
        ' service is down.
        Dim serverstart As Integer
        Dim miscstart As Integer
        Dim OCRstart As Integer
        Dim sqlstart As Integer
        Try
            ' The Status reads below come after Refresh_Service; a ServiceController keeps its
            ' Status cached until it is refreshed.
            Refresh_Service()

            If blnSQLhandleByUS = True Then
                If docsFileServer.Status <> ServiceControllerStatus.Stopped AndAlso docsFileServer.Status <> ServiceControllerStatus.StopPending Then
                    serverstart = 0
                Else
                    serverstart = 1
                End If

                If docsMISC.Status <> ServiceControllerStatus.Stopped AndAlso docsMISC.Status <> ServiceControllerStatus.StopPending Then
                    miscstart = 0
                Else
                    miscstart = 1
                End If

                If docsOCRSB.Status <> ServiceControllerStatus.Stopped AndAlso docsOCRSB.Status <> ServiceControllerStatus.StopPending Then
                    OCRstart = 0
                Else
                    OCRstart = 1
                End If

                If docsSQL.Status <> ServiceControllerStatus.Stopped AndAlso docsSQL.Status <> ServiceControllerStatus.StopPending Then
                    sqlstart = 0
                Else
                    sqlstart = 1
                End If

                ' Example: file server running, misc stopped, OCR and SQL running gives 0 Or 1 Or
                ' 0 Or 0 = 1, which is nonzero; since not all four are down, the mixed branch
                ' below enables both actions.
                If (serverstart Or miscstart Or OCRstart Or sqlstart) <> 0 Then
                    ' Reached when at least one service is down. It repeats the status tests to
                    ' separate all-down (only start allowed, tray icon from image 53) from a mix
                    ' (both allowed); the non-short-circuit And evaluates every Status read.
                    If (docsFileServer.Status = ServiceControllerStatus.Stopped OrElse docsFileServer.Status = ServiceControllerStatus.StopPending) And (docsMISC.Status = ServiceControllerStatus.Stopped OrElse docsMISC.Status = ServiceControllerStatus.StopPending) And (docsOCRSB.Status = ServiceControllerStatus.Stopped OrElse docsOCRSB.Status = ServiceControllerStatus.StopPending) And (docsSQL.Status = ServiceControllerStatus.Stopped OrElse docsSQL.Status = ServiceControllerStatus.StopPending) Then
                        popStartSer.Enabled = True
                        popStopSer.Enabled = False
                        popStopSer.ImageIndex = 41
                        popStartSer.ImageIndex = 38
                        btnStopAll.Enabled = False
                        btnStartAll.Enabled = True
                        btnStopAll.ImageIndex = 41
                        btnStartAll.ImageIndex = 38
                        dvpNotifyIcon.Icon = Icon.FromHandle(New Bitmap(imgFolder.Images.Item(53)).GetHicon)
                    Else
                        ' Mixed state: both actions stay enabled and the tray icon is left as it
                        ' was.
                        popStartSer.Enabled = True
                        popStopSer.Enabled = True
                        popStartSer.ImageIndex = 38
                        popStopSer.ImageIndex = 39
                        btnStopAll.Enabled = True
                        btnStartAll.Enabled = True
                        btnStartAll.ImageIndex = 38
                        btnStopAll.ImageIndex = 39
                    End If
                Else
                    ' All flags 0 means every watched service is up, so start is disabled and the
                    ' tray icon takes image 0. Across branches, Start pairs image 38 with enabled
                    ' and 40 with disabled, and Stop pairs 39 with enabled and 41 with disabled.
                    popStartSer.Enabled = False
                    popStopSer.Enabled = True
                    popStartSer.ImageIndex = 40
                    popStopSer.ImageIndex = 39
                    btnStartAll.Enabled = False
                    btnStopAll.Enabled = True
                    btnStartAll.ImageIndex = 40
                    btnStopAll.ImageIndex = 39
                    dvpNotifyIcon.Icon = Icon.FromHandle(New Bitmap(imgFolder.Images.Item(0)).GetHicon)
                End If
            Else

                ' Same three-way decision as above, but without the SQL controller, for when
                ' blnSQLhandleByUS is False; the SQL service state then never affects the buttons
                ' or the icon.
                If docsFileServer.Status <> ServiceControllerStatus.Stopped AndAlso docsFileServer.Status <> ServiceControllerStatus.StopPending Then
                    serverstart = 0
                Else
                    serverstart = 1
                End If

                If docsMISC.Status <> ServiceControllerStatus.Stopped AndAlso docsMISC.Status <> ServiceControllerStatus.StopPending Then
                    miscstart = 0
                Else
                    miscstart = 1
                End If


                If docsOCRSB.Status <> ServiceControllerStatus.Stopped AndAlso docsOCRSB.Status <> ServiceControllerStatus.StopPending Then
                    OCRstart = 0
                Else
                    OCRstart = 1
                End If

                If (serverstart Or miscstart Or OCRstart) <> 0 Then

                    If (docsFileServer.Status = ServiceControllerStatus.Stopped OrElse docsFileServer.Status = ServiceControllerStatus.StopPending) And (docsMISC.Status = ServiceControllerStatus.Stopped OrElse docsMISC.Status = ServiceControllerStatus.StopPending) And (docsOCRSB.Status = ServiceControllerStatus.Stopped OrElse docsOCRSB.Status = ServiceControllerStatus.StopPending) Then
                        popStartSer.Enabled = True
                        popStopSer.Enabled = False
                        popStopSer.ImageIndex = 41
                        popStartSer.ImageIndex = 38
                        btnStopAll.Enabled = False
                        btnStartAll.Enabled = True
                        btnStopAll.ImageIndex = 41
                        btnStartAll.ImageIndex = 38
                        dvpNotifyIcon.Icon = Icon.FromHandle(New Bitmap(imgFolder.Images.Item(53)).GetHicon)
                    Else
                        popStartSer.Enabled = True
                        popStopSer.Enabled = True
                        popStartSer.ImageIndex = 38
                        popStopSer.ImageIndex = 39
                        btnStopAll.Enabled = True
                        btnStartAll.Enabled = True
                        btnStartAll.ImageIndex = 38
                        btnStopAll.ImageIndex = 39
                    End If
                Else
                    popStartSer.Enabled = False
                    popStopSer.Enabled = True
                    popStartSer.ImageIndex = 40
                    popStopSer.ImageIndex = 39
                    btnStartAll.Enabled = False
                    btnStopAll.Enabled = True
                    btnStartAll.ImageIndex = 40
                    btnStopAll.ImageIndex = 39
                    dvpNotifyIcon.Icon = Icon.FromHandle(New Bitmap(imgFolder.Images.Item(0)).GetHicon)
                End If
            End If
        Catch ex As Exception
            ' Failures are logged and shown only when Show_Error is set; buttons and icon keep
            ' whatever was applied before the exception.
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the service or services behind the focused grid row, writes running values into the
    ''' grid, then refreshes buttons, tab visibility and service status. For row 1 and row 2,
    ''' Start_Service is called for SQL Server before the OCR service or the misc service
    ''' respectively.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            WaitCursor()
            ' If no row is focused, GetFocusedRowCellValue returns Nothing and ToString throws
            ' into the Catch, so nothing starts. The Finally restores the cursor on every path.
            If gvServices.GetFocusedRowCellValue("Status").ToString = My.Resources.ServiceStatus_Running Then
                ' An already-running row is left alone; this Exit Sub inside the Try still passes
                ' through the Finally, so focus is cleared too.
                Exit Sub
            Else
                ' Row handles map to services by position: 0 file server, 1 SQL plus OCR, 2 SQL
                ' plus misc, 3 DocsAlert, 4 SQL Server. Any other handle exits before any refresh.
                Select Case gvServices.FocusedRowHandle
                    Case 0
                        Start_Service(Service.FileServer)
                        ' The grid cells are set directly rather than re-read from the services,
                        ' so the Status text becomes the running resource string as soon as
                        ' Start_Service returns, and the next click compares against that text.
                        gvServices.SetRowCellValue(0, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(0, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(0, "Stopped", ImageService.Images(7))
                    Case 1
                        Start_Service(Service.SQL_Server)
                        Start_Service(Service.OCRService)
                        ' When the stored OCRService value compares equal to False, it is
                        ' rewritten as the string True and Enable_OCRService runs. OpenSubKey
                        ' returns Nothing for an absent key, in which case this line throws into
                        ' the Catch after both services were started but before the grid is
                        ' updated.
                        If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = False Then
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRService", "True")
                            Call Enable_OCRService()
                        End If

                        gvServices.SetRowCellValue(1, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(1, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(1, "Stopped", ImageService.Images(7))

                        ' Row 3's cells are set to the running values as well when row 1 is
                        ' started.
                        gvServices.SetRowCellValue(3, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(3, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(3, "Stopped", ImageService.Images(7))
                    Case 2
                        Start_Service(Service.SQL_Server)
                        Start_Service(Service.Misc_Service)
                        gvServices.SetRowCellValue(2, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(2, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(2, "Stopped", ImageService.Images(7))

                        ' Row 3's cells are likewise set to running when row 2 is started.
                        gvServices.SetRowCellValue(3, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(3, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(3, "Stopped", ImageService.Images(7))
                    Case 3
                        Start_Service(Service.DocsAlert)
                        gvServices.SetRowCellValue(3, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(3, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(3, "Stopped", ImageService.Images(7))
                    Case 4
                        Start_Service(Service.SQL_Server)
                        gvServices.SetRowCellValue(4, "Status", My.Resources.ServiceStatus_Running)
                        gvServices.SetRowCellValue(4, "Start", ImageService.Images(10))
                        gvServices.SetRowCellValue(4, "Stopped", ImageService.Images(7))
                    Case Else
                        Exit Sub
                End Select
            End If
            ' RefreshIcon and showtab_change still see the focused row here, because the Finally
            ' clears FocusedRowHandle only after service_status has run.
            RefreshIcon()
            ' Connection mode 3 always drops to the reduced view for row 0, whatever was started.
            If strConnectMode = 3 Then
                showtab_change(False, 0)
            Else
                ' Whether the full view opens depends on another check: starting row 0 needs
                ' chkServices("sqlservices"), starting row 4 needs chkServices("fileserver"), and
                ' rows 1 to 3 need both. On failure, showtab_change(False, 0) leaves only tab
                ' pages 1 and 10 and tree nodes 0 and 1.
                If gvServices.FocusedRowHandle = 0 Then
                    If chkServices("sqlservices") Then
                        showtab_change(True, gvServices.FocusedRowHandle)
                    Else
                        showtab_change(False, 0)
                    End If
                ElseIf gvServices.FocusedRowHandle = 4 Then
                    If chkServices("fileserver") Then
                        showtab_change(True, gvServices.FocusedRowHandle)
                    Else
                        showtab_change(False, 0)
                    End If
                Else
                    If chkServices("sqlservices") = False Or chkServices("fileserver") = False Then
                        showtab_change(False, 0)
                    Else
                        showtab_change(True, gvServices.FocusedRowHandle)
                    End If
                End If
            End If

            service_status()
            ' The database operation object is rebuilt from connectionString after every start
            ' that gets this far.
            objDB = New DBOperation.clsSQLDBOperation(connectionString)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            ' Clearing focus means the next click finds no focused row, so its status lookup
            ' throws and nothing is started or stopped until a row is picked again.
            gvServices.FocusedRowHandle = -1
            DefaultCursorSB()
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the tab pages from index 1 up, the left tree's top nodes and the logout link;
    ''' tab page 0 is never touched. True reveals everything, subject to the edition gates. False
    ''' picks a reduced view from rowhandle: 0 or 4 keep tab pages 1 and 10 plus nodes 0 and 1 with
    ''' only their children 0 and 2; 1 to 3 show all tabs and nodes but hide the logout link; any
    ''' other value hides every tab from 1 and every node.
    ''' </summary>
    Public Sub showtab_change(ByVal blnStatus As Boolean, ByVal rowhandle As Integer)
        Dim i As Integer
        Dim j As Integer
        Try
            If blnStatus Then
                For i = 1 To tcServer.TabPages.Count - 1
                    tcServer.TabPages(i).PageVisible = True
                Next
                For i = 0 To trvleft.Nodes.Count - 1
                    trvleft.Nodes(i).Visible = True
                    ' Outside the enterprise edition, three top nodes, recognised by the text in
                    ' their first column, follow the ShowRetetion, ShowExport and ShowReport flags
                    ' instead of staying visible.
                    If blnEnterpriseEdition = False Then
                        If trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node21 Then
                            trvleft.Nodes(i).Visible = ShowRetetion
                        ElseIf trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node32 Then
                            trvleft.Nodes(i).Visible = ShowExport
                        ElseIf trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node33 Then
                            trvleft.Nodes(i).Visible = ShowReport
                        End If
                    End If

                    ' Only the first two top nodes get their children forced visible; children of
                    ' other top nodes are never changed by this method.
                    If i = 1 Or i = 0 Then
                        For j = 0 To trvleft.Nodes(i).Nodes.Count - 1
                            trvleft.Nodes(i).Nodes(j).Visible = True
                        Next
                    End If
                Next

                hlnkLogOut.Visible = True
            Else
                For i = 1 To tcServer.TabPages.Count - 1
                    ' The rowhandle test sits inside the per-page loop; for rows 1 to 3 the inner
                    ' loop re-shows every page on each pass, which ends in the same state as doing
                    ' it once. Index 10 is simply not reached when there are fewer than 11 pages.
                    If rowhandle = 0 Or rowhandle = 4 Then
                        If i = 1 Or i = 10 Then
                            tcServer.TabPages(i).PageVisible = True
                        Else
                            tcServer.TabPages(i).PageVisible = False
                        End If
                    ElseIf rowhandle = 1 Or rowhandle = 2 Or rowhandle = 3 Then
                        For j = 1 To tcServer.TabPages.Count - 1
                            tcServer.TabPages(j).PageVisible = True
                        Next

                    Else
                        tcServer.TabPages(i).PageVisible = False
                    End If
                Next
                For i = 0 To trvleft.Nodes.Count - 1
                    If rowhandle = 0 Or rowhandle = 4 Then
                        If i = 1 Or i = 0 Then
                            trvleft.Nodes(i).Visible = True
                            For j = 0 To trvleft.Nodes(i).Nodes.Count - 1
                                ' Under nodes 0 and 1 only children 0 and 2 stay visible; the rest
                                ' remain hidden until a True call shows them again.
                                If (j = 0 Or j = 2) Then
                                    trvleft.Nodes(i).Nodes(j).Visible = True
                                Else
                                    trvleft.Nodes(i).Nodes(j).Visible = False
                                End If
                            Next

                        Else
                            trvleft.Nodes(i).Visible = False
                        End If
                    ElseIf rowhandle = 1 Or rowhandle = 2 Or rowhandle = 3 Then
                        If blnEnterpriseEdition = False Then
                            If trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node21 Then
                                trvleft.Nodes(i).Visible = ShowRetetion
                            ElseIf trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node32 Then
                                trvleft.Nodes(i).Visible = ShowExport
                            ElseIf trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node33 Then
                                trvleft.Nodes(i).Visible = ShowReport
                            Else
                                trvleft.Nodes(i).Visible = True
                            End If
                        Else
                            trvleft.Nodes(i).Visible = True
                        End If
                    Else
                        trvleft.Nodes(i).Visible = False
                    End If
                    ' This gate runs after the rowhandle choice for every node. Outside the
                    ' enterprise edition, the three gated nodes therefore follow their flags even
                    ' in views where the branch above hid them; for example, rowhandle 0 with
                    ' ShowExport True leaves the export node visible.
                    If blnEnterpriseEdition = False Then
                        If trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node21 Then
                            trvleft.Nodes(i).Visible = ShowRetetion
                        ElseIf trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node32 Then
                            trvleft.Nodes(i).Visible = ShowExport
                        ElseIf trvleft.Nodes(i).Item(0).ToString = My.Resources.frmServer_trvLeft_Node33 Then
                            trvleft.Nodes(i).Visible = ShowReport
                        End If
                    End If
                Next

                ' The logout link is hidden in every False view, including rows 1 to 3 where all
                ' tabs are shown.
                hlnkLogOut.Visible = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the same tab pages from index 1 and the logout link as showtab_change, without
    ''' touching the tree.
    ''' </summary>
    Public Sub ShowTab(ByVal blnStatus As Boolean)
        Dim i As Integer
        Try
            If blnStatus Then
                For i = 1 To tcServer.TabPages.Count - 1
                    tcServer.TabPages(i).PageVisible = True
                Next
                hlnkLogOut.Visible = True
            Else
                For i = 1 To tcServer.TabPages.Count - 1
                    tcServer.TabPages(i).PageVisible = False
                Next
                hlnkLogOut.Visible = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the service of the focused row after a Yes/No confirmation, marks the row stopped in
    ''' the grid, then refreshes buttons, tab visibility and service status. Each row stops only its
    ''' own service. Row 4 is stopped only when blnSQLhandleByUS is True, and it uses message SR1
    ''' instead of SR12.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' With nothing focused, the cell value is Nothing and ToString throws into the Catch.
            If (gvServices.GetFocusedRowCellValue("Status").ToString = My.Resources.ServiceStatus_Stopped) Then
                Exit Sub
            Else
                Select Case gvServices.FocusedRowHandle
                    Case 0
                        ' Answering No exits before WaitCursor, so the cursor and all controls
                        ' stay as they were.
                        If XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            WaitCursor()
                            ' The second argument to Stop_Service is False for the file server and
                            ' DocsAlert rows and True for the OCR, misc and SQL rows.
                            Stop_Service(Service.FileServer, False)
                            gvServices.SetRowCellValue(0, "Status", My.Resources.ServiceStatus_Stopped)
                            gvServices.SetRowCellValue(0, "Start", ImageService.Images(6))
                            gvServices.SetRowCellValue(0, "Stopped", ImageService.Images(12))
                        Else
                            Exit Sub
                        End If
                    Case 1
                        If XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            WaitCursor()
                            Stop_Service(Service.OCRService, True)
                            gvServices.SetRowCellValue(1, "Status", My.Resources.ServiceStatus_Stopped)
                            gvServices.SetRowCellValue(1, "Start", ImageService.Images(6))
                            gvServices.SetRowCellValue(1, "Stopped", ImageService.Images(12))
                        Else
                            Exit Sub
                        End If
                    Case 2
                        If XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            WaitCursor()
                            Stop_Service(Service.Misc_Service, True)
                            gvServices.SetRowCellValue(2, "Status", My.Resources.ServiceStatus_Stopped)
                            gvServices.SetRowCellValue(2, "Start", ImageService.Images(6))
                            gvServices.SetRowCellValue(2, "Stopped", ImageService.Images(12))
                        Else
                            Exit Sub
                        End If
                    Case 3
                        If XtraMessageBox.Show(Message("SR12"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            WaitCursor()
                            Stop_Service(Service.DocsAlert, False)
                            gvServices.SetRowCellValue(3, "Status", My.Resources.ServiceStatus_Stopped)
                            gvServices.SetRowCellValue(3, "Start", ImageService.Images(6))
                            gvServices.SetRowCellValue(3, "Stopped", ImageService.Images(12))
                        Else
                            Exit Sub
                        End If
                    Case 4
                        ' When blnSQLhandleByUS is False, row 4 neither prompts nor stops
                        ' anything, yet control still falls through to the refresh below.
                        If blnSQLhandleByUS = True Then
                            If XtraMessageBox.Show(Message("SR1"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                                WaitCursor()
                                Stop_Service(Service.SQL_Server, True)
                                gvServices.SetRowCellValue(4, "Status", My.Resources.ServiceStatus_Stopped)
                                gvServices.SetRowCellValue(4, "Start", ImageService.Images(6))
                                gvServices.SetRowCellValue(4, "Stopped", ImageService.Images(12))
                            Else
                                Exit Sub
                            End If
                        End If
                End Select
            End If

            ' Every showtab_change call after a stop passes False, so the view always drops to a
            ' reduced one. Rows 0 and 4 keep tab pages 1 and 10; rows 1 to 3 keep all pages when
            ' both chkServices checks pass and otherwise fall back to the row 0 view.
            RefreshIcon()

            If strConnectMode = 3 Then
                showtab_change(False, 0)
            Else
                If gvServices.FocusedRowHandle = 0 Then
                    showtab_change(False, gvServices.FocusedRowHandle)
                ElseIf gvServices.FocusedRowHandle = 4 Then
                    showtab_change(False, gvServices.FocusedRowHandle)
                Else
                    If chkServices("sqlservices") = False Or chkServices("fileserver") = False Then
                        showtab_change(False, 0)
                    Else
                        showtab_change(False, gvServices.FocusedRowHandle)
                    End If
                End If
            End If

            ' Focus is not cleared here, so the stopped row stays focused, and a repeated Stop
            ' click on it exits at the status check.
            service_status()
            DefaultCursorSB()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
