' Builds and maintains a grid of Windows services and their logon accounts, and routes the grid's
' action cells to start, stop, restart and logon-change handlers. TableService queries each
' service through chkServices and getServiceLogon and builds a DataTable: four fixed rows, plus a
' fifth for the SQL Server instance when blnSQLhandleByUS is True. ServiceControll binds that
' table to gcServices and sets up the columns. service_status then rewrites the same cells in
' place by row index, so its indices 0 to 4 must match the row order TableService produced.
' gvServices_CustomRowCellEdit gives the four action columns picture editors wired to click
' handlers, and btnChangeLogon_Click opens a logon dialog and then refreshes the rows.
Imports System.Data
Imports System.Data.SqlClient
Imports OpenVault
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Repository
Imports System.ServiceProcess
Imports System.Configuration.Install
Imports System.Management
Imports Microsoft.SqlServer.Management.Smo
Imports DevExpress.XtraRichEdit
Imports UnRARNET
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Refreshes the existing rows without rebuilding the table, so the binding and column layout
    ''' from ServiceControll stay in place. Each block pairs a chkServices key with a service name
    ''' for getServiceLogon and writes to a fixed row index. These are the same pairs and the same
    ''' order TableService uses. Reordering either method alone would make the names and statuses
    ''' land on the wrong rows.
    ''' </summary>
    Public Sub service_status()
        Try
            ' chkServices gives the state for the key "fileserver", and getServiceLogon gives the
            ' account for the service "MelranexFileServer". Row 0 always describes this pair.
            Dim blnServices As Boolean = chkServices("fileserver")
            Dim servicelogin As String = getServiceLogon("MelranexFileServer")

            If blnServices = True Then

                ' In the running state Start shows image 10 and Stopped shows image 7. The stopped
                ' branch swaps these for 6 and 12. Restart and Change get 8 and 13 in both
                ' branches, so only the Start and Stopped cells and the status text reflect the
                ' state.
                gvServices.SetRowCellValue(0, "Name", "Melranex Server")
                gvServices.SetRowCellValue(0, "Status", My.Resources.ServiceStatus_Running)
                gvServices.SetRowCellValue(0, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(0, "Start", ImageService.Images.Item(10))
                gvServices.SetRowCellValue(0, "Stopped", ImageService.Images.Item(7))
                gvServices.SetRowCellValue(0, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(0, "Change", ImageService.Images.Item(13))

            ElseIf blnServices = False Then

                ' For a Boolean, this ElseIf covers every case the first test did not, so row 0 is
                ' always rewritten in full, including Name and logon.
                gvServices.SetRowCellValue(0, "Name", "Melranex Server")
                gvServices.SetRowCellValue(0, "Status", My.Resources.ServiceStatus_Stopped)
                gvServices.SetRowCellValue(0, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(0, "Start", ImageService.Images.Item(6))
                gvServices.SetRowCellValue(0, "Stopped", ImageService.Images.Item(12))
                gvServices.SetRowCellValue(0, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(0, "Change", ImageService.Images.Item(13))

            End If

            ' The same two variables are reused for each service, so every block must assign both
            ' before it writes its row, or it would show the previous service's logon.
            blnServices = chkServices("ocrservice")
            servicelogin = getServiceLogon("MelranexOCRSB")

            If blnServices = True Then

                gvServices.SetRowCellValue(1, "Name", "OCR Service")
                gvServices.SetRowCellValue(1, "Status", My.Resources.ServiceStatus_Running)
                gvServices.SetRowCellValue(1, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(1, "Start", ImageService.Images.Item(10))
                gvServices.SetRowCellValue(1, "Stopped", ImageService.Images.Item(7))
                gvServices.SetRowCellValue(1, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(1, "Change", ImageService.Images.Item(13))

            ElseIf blnServices = False Then

                gvServices.SetRowCellValue(1, "Name", "OCR Service")
                gvServices.SetRowCellValue(1, "Status", My.Resources.ServiceStatus_Stopped)
                gvServices.SetRowCellValue(1, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(1, "Start", ImageService.Images.Item(6))
                gvServices.SetRowCellValue(1, "Stopped", ImageService.Images.Item(12))
                gvServices.SetRowCellValue(1, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(1, "Change", ImageService.Images.Item(13))

            End If

            blnServices = chkServices("miscservice")
            servicelogin = getServiceLogon("MelranexJobs")

            If blnServices = True Then

                gvServices.SetRowCellValue(2, "Name", "Melranex Jobs")
                gvServices.SetRowCellValue(2, "Status", My.Resources.ServiceStatus_Running)
                gvServices.SetRowCellValue(2, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(2, "Start", ImageService.Images.Item(10))
                gvServices.SetRowCellValue(2, "Stopped", ImageService.Images.Item(7))
                gvServices.SetRowCellValue(2, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(2, "Change", ImageService.Images.Item(13))

            ElseIf blnServices = False Then

                gvServices.SetRowCellValue(2, "Name", "Melranex Jobs")
                gvServices.SetRowCellValue(2, "Status", My.Resources.ServiceStatus_Stopped)
                gvServices.SetRowCellValue(2, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(2, "Start", ImageService.Images.Item(6))
                gvServices.SetRowCellValue(2, "Stopped", ImageService.Images.Item(12))
                gvServices.SetRowCellValue(2, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(2, "Change", ImageService.Images.Item(13))

            End If

            ' Row 3 uses the key "alertservices" and the service "MelranexAlerts". These strings
            ' must match those in TableService and btnChangeLogon_Click.
            blnServices = chkServices("alertservices")
            servicelogin = getServiceLogon("MelranexAlerts")

            If blnServices = True Then

                gvServices.SetRowCellValue(3, "Name", "Melranex Alerts")
                gvServices.SetRowCellValue(3, "Status", My.Resources.ServiceStatus_Running)
                gvServices.SetRowCellValue(3, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(3, "Start", ImageService.Images.Item(10))
                gvServices.SetRowCellValue(3, "Stopped", ImageService.Images.Item(7))
                gvServices.SetRowCellValue(3, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(3, "Change", ImageService.Images.Item(13))

            ElseIf blnServices = False Then

                gvServices.SetRowCellValue(3, "Name", "Melranex Alerts")
                gvServices.SetRowCellValue(3, "Status", My.Resources.ServiceStatus_Stopped)
                gvServices.SetRowCellValue(3, "Logon As*", servicelogin)
                gvServices.SetRowCellValue(3, "Start", ImageService.Images.Item(6))
                gvServices.SetRowCellValue(3, "Stopped", ImageService.Images.Item(12))
                gvServices.SetRowCellValue(3, "Restart", ImageService.Images.Item(8))
                gvServices.SetRowCellValue(3, "Change", ImageService.Images.Item(13))

            End If

            ' Row 4 exists only when TableService added it under the same flag. When the flag is
            ' False, this block is skipped, so no write targets a row that is absent.
            If blnSQLhandleByUS = True Then
                blnServices = chkServices("sqlservices")
                ' MSSQL$MELRANEX follows the Windows naming for a named SQL Server instance
                ' service, MSSQL$ followed by the instance name.
                servicelogin = getServiceLogon("MSSQL$MELRANEX")

                ' Same running or stopped image choice as the rows above, applied to row 4.
                If blnServices = True Then

                    gvServices.SetRowCellValue(4, "Name", "MS SQL Server(Melranex)")
                    gvServices.SetRowCellValue(4, "Status", My.Resources.ServiceStatus_Running)
                    gvServices.SetRowCellValue(4, "Logon As*", servicelogin)
                    gvServices.SetRowCellValue(4, "Start", ImageService.Images.Item(10))
                    gvServices.SetRowCellValue(4, "Stopped", ImageService.Images.Item(7))
                    gvServices.SetRowCellValue(4, "Restart", ImageService.Images.Item(8))
                    gvServices.SetRowCellValue(4, "Change", ImageService.Images.Item(13))

                ElseIf blnServices = False Then

                    gvServices.SetRowCellValue(4, "Name", "MS SQL Server(Melranex)")
                    gvServices.SetRowCellValue(4, "Status", My.Resources.ServiceStatus_Stopped)
                    gvServices.SetRowCellValue(4, "Logon As*", servicelogin)
                    gvServices.SetRowCellValue(4, "Start", ImageService.Images.Item(6))
                    gvServices.SetRowCellValue(4, "Stopped", ImageService.Images.Item(12))
                    gvServices.SetRowCellValue(4, "Restart", ImageService.Images.Item(8))
                    gvServices.SetRowCellValue(4, "Change", ImageService.Images.Item(13))

                End If
            End If

        Catch ex As Exception
            ' All failures in this method go to the server log first; the full exception text is
            ' also shown in a dialog only when Show_Error is set. Every handler in this file
            ' follows the same pattern.
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Binds a freshly built service table to gcServices and sets how each column behaves and
    ''' looks. The column names used here must match those TableService creates, because
    ''' Columns("...") looks them up by field name.
    ''' </summary>
    Public Sub ServiceControll()
        Try
            ' If TableService fails, it returns Nothing, and the grid is bound to no data. The
            ' column lookups below would then find no columns and end in the Catch.
            gcServices.DataSource = TableService()
            ' These settings apply to whatever items the fields hold at this moment. Items created
            ' later in gvServices_CustomRowCellEdit set ShowMenu themselves.
            btnChangeLogon.ShowMenu = False
            btnStart.ShowMenu = False
            btnStop.ShowMenu = False
            btnRestart.ShowMenu = False
            ' The three text columns are read-only, while the four image columns stay editable.
            ' The picture editors, and the Click handlers attached in
            ' gvServices_CustomRowCellEdit, act only in cells that allow editing.
            gvServices.Columns("Name").OptionsColumn.AllowEdit = False
            gvServices.Columns("Status").OptionsColumn.AllowEdit = False
            gvServices.Columns("Logon As*").OptionsColumn.AllowEdit = False
            gvServices.Columns("Change").OptionsColumn.AllowEdit = True
            gvServices.Columns("Start").OptionsColumn.AllowEdit = True
            gvServices.Columns("Stopped").OptionsColumn.AllowEdit = True
            gvServices.Columns("Restart").OptionsColumn.AllowEdit = True
            gvServices.Columns("Name").Caption = My.Resources.frmServer_gvServices_ColName_Cap
            gvServices.Columns("Status").Width = 75
            gvServices.Columns("Status").Caption = My.Resources.Grid_Cap_Status
            ' BestFit sizes the logon column to its current contents, so it reflects the accounts
            ' present at bind time and does not change when service_status later writes longer
            ' names.
            gvServices.Columns("Logon As*").BestFit()
            gvServices.Columns("Logon As*").Caption = My.Resources.Grid_Cap_LogonAs
            ' The action columns are kept narrow, at 10 each, and captionless, so they show only
            ' their icons.
            gvServices.Columns("Change").Width = 10
            gvServices.Columns("Change").OptionsColumn.ShowCaption = False
            gvServices.Columns("Start").Width = 10
            gvServices.Columns("Start").OptionsColumn.ShowCaption = False
            gvServices.Columns("Stopped").Width = 10
            gvServices.Columns("Stopped").OptionsColumn.ShowCaption = False
            gvServices.Columns("Restart").Width = 10
            gvServices.Columns("Restart").OptionsColumn.ShowCaption = False
            ' Name takes the remaining width. For example, an 800-pixel grid gives Name 550. A
            ' grid narrower than 250 would produce a negative width.
            gvServices.Columns("Name").Width = gcServices.Width - 250
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Attached at run time to each Change picture editor rather than through Handles. It maps the
    ''' focused row's display name back to the service name and chkServices key that the other
    ''' methods use for that row.
    ''' </summary>
    Private Sub btnChangeLogon_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' If no row is focused and the cell value is Nothing, ToString throws, and the Catch
            ' logs it instead of opening a dialog.
            Dim ServiceName As String = gvServices.GetFocusedRowCellValue("Name").ToString

            If ServiceName = "Melranex Server" Then
                ' The first argument is the name passed to getServiceLogon and the second is the
                ' chkServices key, mirroring the pairs in TableService.
                Dim obj As New frmSrvChangeLogon("MelranexFileServer", "fileserver")
                ' ShowDialog blocks until the dialog closes, so the refresh below reads the
                ' services only after any logon change is applied. Dispose then releases the modal
                ' form, which closing alone does not do.
                obj.ShowDialog()
                obj.Dispose()
            ElseIf ServiceName = "OCR Service" Then
                Dim obj As New frmSrvChangeLogon("MelranexOCRSB", "ocrservice")
                obj.ShowDialog()
                obj.Dispose()
            ElseIf ServiceName = "Melranex Jobs" Then
                Dim obj As New frmSrvChangeLogon("MelranexJobs", "miscservice")
                obj.ShowDialog()
                obj.Dispose()
            ElseIf ServiceName = "MS SQL Server(Melranex)" Then
                Dim obj As New frmSrvChangeLogon("MSSQL$MELRANEX", "sqlservices")
                obj.ShowDialog()
                obj.Dispose()
            ElseIf ServiceName = "Melranex Alerts" Then
                Dim obj As New frmSrvChangeLogon("MelranexAlerts", "alertservices")
                obj.ShowDialog()
                obj.Dispose()
            End If
            ' This runs even when the name matched no branch, so the icons and every row's status
            ' and logon are re-read after each click.
            RefreshIcon()
            service_status()

            ' A new clsSQLDBOperation is built from connectionString and replaces objDB, so later
            ' database calls, such as userLoggedInCount, go through the new object.
            objDB = New DBOperation.clsSQLDBOperation(connectionString)

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the table that ServiceControll binds, one row per service, in the fixed order that
    ''' service_status relies on. On any failure it logs and returns Nothing rather than a partial
    ''' table.
    ''' </summary>
    Public Function TableService() As DataTable
        Try
            Dim blnServices As Boolean
            Dim Altered_Service As DataTable = New DataTable()
            ' In VB, an array bound of 6 gives seven elements, 0 through 6, one for each column
            ' added below.
            Dim columns(6) As DataColumn
            columns(0) = New DataColumn("Name", Type.GetType("System.String"))
            columns(1) = New DataColumn("Status", Type.GetType("System.String"))
            columns(2) = New DataColumn("Logon As*", Type.GetType("System.String"))
            ' The four action columns are typed Object so they can hold the image items taken from
            ' ImageService.Images.
            columns(3) = New DataColumn("Change", Type.GetType("System.Object"))
            columns(4) = New DataColumn("Start", Type.GetType("System.Object"))
            columns(5) = New DataColumn("Stopped", Type.GetType("System.Object"))
            columns(6) = New DataColumn("Restart", Type.GetType("System.Object"))
            Altered_Service.Columns.AddRange(columns)

            ' Each service contributes exactly one row, because the two branches below cover both
            ' Boolean values.
            blnServices = chkServices("fileserver")
            Dim servicelogin As String = getServiceLogon("MelranexFileServer")

            Dim row As DataRow
            ' When running, Start gets image 10 and Stopped gets image 7. The stopped branch uses
            ' 6 and 12 instead. These must stay in step with service_status, which rewrites the
            ' same cells later.
            If blnServices = True Then
                row = Altered_Service.NewRow
                row("Name") = "Melranex Server"
                row("Status") = My.Resources.ServiceStatus_Running
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(10)
                row("Stopped") = ImageService.Images.Item(7)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)


            ElseIf blnServices = False Then

                row = Altered_Service.NewRow
                row("Name") = "Melranex Server"
                row("Status") = My.Resources.ServiceStatus_Stopped
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(6)
                row("Stopped") = ImageService.Images.Item(12)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)
            End If

            ' Row 1 is the OCR service, under the key "ocrservice" and the service
            ' "MelranexOCRSB".
            blnServices = chkServices("ocrservice")
            servicelogin = getServiceLogon("MelranexOCRSB")
            If blnServices = True Then
                row = Altered_Service.NewRow
                row("Name") = "OCR Service"
                row("Status") = My.Resources.ServiceStatus_Running
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(10)
                row("Stopped") = ImageService.Images.Item(7)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)


            ElseIf blnServices = False Then

                row = Altered_Service.NewRow
                row("Name") = "OCR Service"
                row("Status") = My.Resources.ServiceStatus_Stopped
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(6)
                row("Stopped") = ImageService.Images.Item(12)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)
            End If

            ' Row 2 is the jobs service, under the key "miscservice" and the service
            ' "MelranexJobs".
            blnServices = chkServices("miscservice")
            servicelogin = getServiceLogon("MelranexJobs")
            If blnServices = True Then
                row = Altered_Service.NewRow
                row("Name") = "Melranex Jobs"
                row("Status") = My.Resources.ServiceStatus_Running
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(10)
                row("Stopped") = ImageService.Images.Item(7)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)

            ElseIf blnServices = False Then

                row = Altered_Service.NewRow
                row("Name") = "Melranex Jobs"
                row("Status") = My.Resources.ServiceStatus_Stopped
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(6)
                row("Stopped") = ImageService.Images.Item(12)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)
            End If

            blnServices = chkServices("alertservices")
            servicelogin = getServiceLogon("MelranexAlerts")
            If blnServices = True Then
                row = Altered_Service.NewRow
                row("Name") = "Melranex Alerts"
                row("Status") = My.Resources.ServiceStatus_Running
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(10)
                row("Stopped") = ImageService.Images.Item(7)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)


            ElseIf blnServices = False Then

                row = Altered_Service.NewRow
                row("Name") = "Melranex Alerts"
                row("Status") = My.Resources.ServiceStatus_Stopped
                row("Logon As*") = servicelogin
                row("Start") = ImageService.Images.Item(6)
                row("Stopped") = ImageService.Images.Item(12)
                row("Restart") = ImageService.Images.Item(8)
                row("Change") = ImageService.Images.Item(13)
                Altered_Service.Rows.Add(row)
            End If

            ' With the flag False, the table has four rows, 0 to 3, and the SQL Server row is
            ' neither shown nor refreshed.
            If blnSQLhandleByUS = True Then
                blnServices = chkServices("sqlservices")
                servicelogin = getServiceLogon("MSSQL$MELRANEX")
                If blnServices = True Then
                    row = Altered_Service.NewRow
                    row("Name") = "MS SQL Server(Melranex)"
                    row("Status") = My.Resources.ServiceStatus_Running
                    row("Logon As*") = servicelogin
                    row("Start") = ImageService.Images.Item(10)
                    row("Stopped") = ImageService.Images.Item(7)
                    row("Restart") = ImageService.Images.Item(8)
                    row("Change") = ImageService.Images.Item(13)
                    Altered_Service.Rows.Add(row)


                ElseIf blnServices = False Then

                    row = Altered_Service.NewRow
                    row("Name") = "MS SQL Server(Melranex)"
                    row("Status") = My.Resources.ServiceStatus_Stopped
                    row("Logon As*") = servicelogin
                    row("Start") = ImageService.Images.Item(6)
                    row("Stopped") = ImageService.Images.Item(12)
                    row("Restart") = ImageService.Images.Item(8)
                    row("Change") = ImageService.Images.Item(13)
                    Altered_Service.Rows.Add(row)
                End If
            End If
            ' The table is returned only after all rows are added, so a failure midway never
            ' returns a partly filled table.
            Return Altered_Service
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        ' Reached only after the Catch. Callers receive Nothing, not an empty table.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the number of USERMASTER rows whose LOGIN column is '1'. For example, three such
    ''' rows give 3. It returns 0 both when the connection is not open and when the query fails, so
    ''' 0 alone does not tell those cases apart.
    ''' </summary>
    Public Function userLoggedInCount() As Integer
        Dim usercount As Integer
        Try
            ' The check reads objDB.sqlcon directly, so objDB must already be assigned. Otherwise
            ' the access throws and the Catch returns 0.
            If objDB.sqlcon.State = ConnectionState.Open Then
                ' COUNT always yields a single number, so CInt receives an integer value and never
                ' an empty result.
                usercount = CInt(objDB.cmdExecuteScalar("SELECT COUNT(USERID) FROM USERMASTER WHERE LOGIN='1'", False))
                Return usercount
            Else
                Return 0
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The grid raises this event for cells as it needs their editors. Each time, the matching
    ''' field is set to a brand-new picture editor with one Click handler, so each field ends up
    ''' referring to the most recently created editor for its column.
    ''' </summary>
    Private Sub gvServices_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvServices.CustomRowCellEdit
        Try

            ' The field names here must match the column names from TableService. A column not
            ' named here keeps its default editor.
            If e.Column.FieldName = "Start" Then
                btnStart = New RepositoryItemPictureEdit
                btnStart.ShowMenu = False
                ' Assigning e.RepositoryItem makes this editor render the cell's image and receive
                ' its clicks. ShowMenu is turned off just before, so the picture context menu does
                ' not appear on these cells.
                e.RepositoryItem = btnStart
                AddHandler btnStart.Click, AddressOf btnStart_Click
            ElseIf e.Column.FieldName = "Stopped" Then
                btnStop = New RepositoryItemPictureEdit
                btnStop.ShowMenu = False
                e.RepositoryItem = btnStop
                AddHandler btnStop.Click, AddressOf btnStop_Click
            ElseIf e.Column.FieldName = "Restart" Then
                btnRestart = New RepositoryItemPictureEdit
                btnRestart.ShowMenu = False
                e.RepositoryItem = btnRestart
                AddHandler btnRestart.Click, AddressOf btnRestart_Click
            ElseIf e.Column.FieldName = "Change" Then
                btnChangeLogon = New RepositoryItemPictureEdit
                btnChangeLogon.ShowMenu = False
                e.RepositoryItem = btnChangeLogon
                ' Passing this editor's Click to btnChangeLogon_Click makes the handler act on
                ' whichever row is focused, not on the specific cell clicked.
                AddHandler btnChangeLogon.Click, AddressOf btnChangeLogon_Click

            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Bulk stop: any exception from StopAllServices is logged here and shown only when Show_Error
    ''' is set, so the form stays open.
    ''' </summary>
    Private Sub btnStopAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopAll.Click
        Try
            StopAllServices()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Bulk start, with the same log-then-optional-dialog handling around StartAllServices.
    ''' </summary>
    Private Sub btnStartAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartAll.Click
        Try
            StartAllServices()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Bulk restart, with the same log-then-optional-dialog handling around RestartAllServices.
    ''' </summary>
    Private Sub btnRestartAll_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestartAll.Click
        Try
            RestartAllServices()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

End Class
