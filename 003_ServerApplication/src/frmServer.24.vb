' Manages a scheduled Windows task that runs the export program, and builds several printable grid
' reports. defaultExportSetting reads the task's current state into the schedule label and
' buttons. cmdSetExpSchedule creates the task from a credentials dialog and the Task Scheduler
' schedule sheet, and cmdDeleteExpSchedule removes it; all three work on one fixed task name. Each
' report handler calls the Reports stored procedure with a REPORTTYPE number and a CONDITION
' string. It rebinds grdReport to the result, restyles gvReport by column position, and passes the
' grid to Grid_Print with a label's text as the title. Errors are logged through WriteLogServer
' and shown in a message box only when Show_Error is True.
Imports System.Management
Imports System.Data.Sql
Imports System.Threading
Imports System.Data.SqlClient
Imports RecordManagement
Imports System.ServiceProcess
Imports System.Configuration.Install
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraPrinting
Imports UnRARNET
Imports System.DirectoryServices.AccountManagement
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Shows whether the export task exists. If it does, the label shows its trigger, the delete
    ''' button appears and the saved export path is loaded. If not, the label is cleared and the set
    ''' button appears.
    ''' </summary>
    Public Sub defaultExportSetting()
        Try
            Dim Ts As New TaskScheduler.ScheduledTasks()
            Dim Tasks As TaskScheduler.Task
            ' OpenTask returns Nothing when no task has this name, which selects the Else branch
            ' below.
            Tasks = Ts.OpenTask("Melranex Advanced Export")
            Dim IT As Int16
            If Not Tasks Is Nothing Then
                ' Each pass overwrites the label and tooltip, so when there are several triggers
                ' only the last one's description remains. With zero triggers the label keeps
                ' whatever text it had before.
                For IT = 0 To Tasks.Triggers.Count - 1
                    lblExportSchedule.Text = Tasks.Triggers(IT).ToString
                    lblExportSchedule.ToolTip = Tasks.Triggers(IT).ToString
                Next
                ' The task handle is closed and released once its trigger text has been copied,
                ' before the registry is read.
                Tasks.Close()
                Tasks = Nothing
                cmdDeleteExpSchedule.Visible = True
                lblExportSchedule.Visible = True
                ' The export path shown in txtScheExport comes from the schadvExportPath value
                ' under the server's settings key in HKEY_LOCAL_MACHINE. The Using block disposes
                ' the key afterwards.
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
                    txtScheExport.Text = CStr(key.GetValue("schadvExportPath"))
                End Using
            Else
                ' Only the set button is made visible here; the delete button and label visibility
                ' are left as they were.
                lblExportSchedule.Text = ""
                cmdSetExpSchedule.Visible = True
            End If
        Catch ex As Exception

            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Creates the export task only when none exists yet. If a task with the name is already there,
    ''' the handler ends without a message.
    ''' </summary>
    Private Sub cmdSetExpSchedule_Click(sender As System.Object, e As System.EventArgs) Handles cmdSetExpSchedule.Click
        Dim ts As New TaskScheduler.ScheduledTasks()
        Dim Tasks As TaskScheduler.Task = Nothing
        Try
            ' A blank export path is refused before Task Scheduler is touched, because the path is
            ' needed for an export to run.
            If txtScheExport.Text.Trim = "" Then
                XtraMessageBox.Show(Message("EX1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ts = New TaskScheduler.ScheduledTasks()
            Tasks = ts.OpenTask("Melranex Advanced Export")
            If Tasks Is Nothing Then
                XtraMessageBox.Show(Message("BR17"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Credentials come from frmUserInformation opened in EXPORT mode. Cancelling the
                ' dialog exits without creating a task.
                Dim frm As New frmUserInformation("EXPORT")
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Tasks = ts.CreateTask("Melranex Advanced Export")
                    ' The task runs the export executable from the application's startup folder
                    ' with the /S argument. The working directory is set to the same folder so
                    ' relative paths resolve there.
                    Tasks.ApplicationName = Application.StartupPath & "\dvExport.exe"
                    Tasks.WorkingDirectory = Application.StartupPath
                    Tasks.Parameters = "/S"
                    ' The task will run under the user name and password typed in the dialog.
                    Tasks.SetAccountInformation(frm.txtUserName.Text, frm.txtPassword.Text)
                    ' The Schedule property page lets the user define the trigger. The task is
                    ' saved and the buttons switch only when the user confirms the page; otherwise
                    ' the new task is never saved.
                    If Tasks.DisplayPropertySheet(TaskScheduler.Task.PropPages.Schedule) Then
                        Tasks.Save()
                        lblExportSchedule.Visible = True
                        cmdDeleteExpSchedule.Visible = True
                        ' Reads the first trigger, the one the Schedule page just defined, to show
                        ' the schedule text.
                        lblExportSchedule.Text = Tasks.Triggers(0).ToString
                        cmdSetExpSchedule.Visible = False
                        lblExportSchedule.ToolTip = Tasks.Triggers(0).ToString
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' On any failure, the handler tries to delete the task by name and reset the buttons
            ' to the no-schedule state. An error from that cleanup is swallowed so the original
            ' exception is still the one reported and logged.
            Try
                ts = New TaskScheduler.ScheduledTasks()
                ts.DeleteTask("Melranex Advanced Export")
                lblExportSchedule.Visible = False
                cmdDeleteExpSchedule.Visible = False
                cmdSetExpSchedule.Visible = True
            Catch ex1 As Exception
            End Try
            XtraMessageBox.Show(Message("BR47"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally
            ' Finally runs on every exit from the Try, including the Exit Sub paths, so any opened
            ' or created task handle is closed.
            If Not Tasks Is Nothing Then Tasks.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation first; answering No leaves the task and the buttons untouched.
    ''' </summary>
    Private Sub cmdDeleteExpSchedule_Click(sender As System.Object, e As System.EventArgs) Handles cmdDeleteExpSchedule.Click
        Try
            If XtraMessageBox.Show(Message("EX2"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
            Dim ts As New TaskScheduler.ScheduledTasks()
            ' Deletes by the same fixed name used by the set and read routines, then returns the
            ' buttons to the no-schedule state.
            ts.DeleteTask("Melranex Advanced Export")
            lblExportSchedule.Visible = False
            cmdDeleteExpSchedule.Visible = False
            cmdSetExpSchedule.Visible = True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by gvReport and dv, so both grids draw their cells with inner padding.
    ''' </summary>
    Private Sub gvreport_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvReport.CustomDrawCell, dv.CustomDrawCell
        Dim r As Rectangle = e.Bounds
        ' The background is filled by hand because setting Handled to True below suppresses the
        ' grid's default cell painting.
        e.Appearance.FillRectangle(e.Cache, e.Bounds)
        ' The text rectangle shrinks by 8 pixels on every side. For example, a 100x30 cell at
        ' (0,0) draws its text inside (8,8) with a size of 84x14.
        r.X += 8
        r.Width -= 16
        r.Y += 8
        r.Height -= 16
        e.Cache.DrawString(e.DisplayText, e.Appearance.GetFont, e.Appearance.GetForeBrush(e.Cache), r, e.Appearance.GetStringFormat)
        e.Handled = True
        ' Turns on detail printing for gvReport. It is reapplied on every painted cell, including
        ' cells of dv.
        gvReport.OptionsPrint.PrintDetails = True
    End Sub

    ''' <summary>
    ''' Report type 1 with an empty condition. Its columns are captioned as serial number, extension
    ''' and count, with a summed footer.
    ''' </summary>
    Private Sub btnExtReport_Click(sender As System.Object, e As System.EventArgs) Handles btnExtReport.Click
        Dim iR As Integer
        Dim iRptTypei As Integer
        Try
            Dim dt As New DataTable
            Dim strParameterName As New ArrayList
            Dim strParameterValue As New ArrayList
            strParameterName.Add("REPORTTYPE")
            strParameterValue.Add(1)
            strParameterName.Add("CONDITION")
            strParameterValue.Add("")
            ' Every report passes its parameters as two parallel ArrayLists: names and values are
            ' matched by index.
            dt = objDB.storeProcedureDataTable("Reports", strParameterName, strParameterValue, Nothing)
            ' Only the first row with an empty column 1 gets the NoExtention resource text. Exit
            ' For stops the scan there, so any later empty rows stay blank.
            For iR = 0 To dt.Rows.Count - 1
                If dt.Rows(iR).Item(1).ToString = "" Then
                    dt.Rows(iR).Item(1) = My.Resources.NoExtention
                    Exit For
                End If
            Next
            ' Old columns are cleared before rebinding so the grid builds new columns from this
            ' table. The code below then addresses them as positions 0 to 2, so the result must
            ' have at least three columns.
            gvReport.Columns.Clear()
            gvReport.OptionsView.ColumnAutoWidth = False
            grdReport.DataSource = Nothing
            grdReport.DataSource = dt
            grdReport.RefreshDataSource()
            gvReport.Columns(0).Caption = My.Resources.Title_SrNo
            gvReport.Columns(1).Caption = My.Resources.Title_Report_Extention
            gvReport.Columns(2).Caption = My.Resources.Title_Report_Count
            ' These fixed widths take effect because ColumnAutoWidth was switched off above.
            gvReport.Columns(0).Width = 60
            gvReport.Columns(1).Width = 200
            gvReport.Columns(2).Width = 90
            grdReport.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            For iRptTypei = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(iRptTypei).AppearanceCell.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                gvReport.Columns(iRptTypei).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
            Next
            gvReport.Columns(0).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            gvReport.Columns(2).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            ' The footer sums column 2 behind the TotalFiles text. For example, a total of 12345
            ' shows as "12,345" after that text; ShowFooter makes the footer visible.
            gvReport.Columns(2).SummaryItem.SetSummary(DevExpress.Data.SummaryItemType.Sum, My.Resources.TotalFiles + " {0:n0}")
            gvReport.OptionsView.ShowFooter = True
            ApplyHeaderFooterStyle()
            ' Prints or previews the grid using lblExtReport's text as the title, after the shared
            ' header and footer styling has been applied.
            Grid_Print(grdReport, lblExtReport.Text)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Report type 4 with an empty condition, laid out the same way as the extension report with
    ''' owner captions.
    ''' </summary>
    Private Sub cmdOwnerReport_Click(sender As System.Object, e As System.EventArgs) Handles cmdOwnerReport.Click
        Try
            Dim strCon As String = String.Empty
            Dim ordinal As Object
            ordinal = True
            strCon = ""
            Dim dt As New DataTable
            Dim strParameterName As New ArrayList
            Dim strParameterValue As New ArrayList
            Dim iRptTypei As Integer
            strParameterName.Add("REPORTTYPE")
            strParameterValue.Add(4)
            strParameterName.Add("CONDITION")
            strParameterValue.Add(strCon)
            ' Here the data source is detached before the columns are cleared; the extension
            ' report does these steps in the opposite order.
            grdReport.DataSource = Nothing
            gvReport.Columns.Clear()
            dt = objDB.storeProcedureDataTable("Reports", strParameterName, strParameterValue, Nothing)
            grdReport.DataSource = dt
            grdReport.RefreshDataSource()
            gvReport.OptionsView.ColumnAutoWidth = False
            ' Lets row heights grow to fit cell content instead of staying at one fixed height.
            gvReport.OptionsView.RowAutoHeight = True
            gvReport.Columns(0).Width = 60
            gvReport.Columns(1).Width = 150
            gvReport.Columns(2).Width = 90
            gvReport.Columns(0).Caption = My.Resources.Title_SrNo
            gvReport.Columns(1).Caption = My.Resources.Title_Report_Owner
            gvReport.Columns(2).Caption = My.Resources.Title_Report_Count
            gvReport.Columns(2).SummaryItem.SetSummary(DevExpress.Data.SummaryItemType.Sum, My.Resources.TotalFiles + " {0:n0}")
            grdReport.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.GroupFooter.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            For iRptTypei = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(iRptTypei).AppearanceCell.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                gvReport.Columns(iRptTypei).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
            Next
            gvReport.OptionsView.ShowFooter = True
            gvReport.Columns(0).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            gvReport.Columns(2).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            ApplyHeaderFooterStyle()
            Grid_Print(grdReport, lblOwnWiseReport.Text)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Report type 5 with an empty condition, listing checked-out counts with a summed footer.
    ''' </summary>
    Private Sub btnCheckedoutReport_Click(sender As System.Object, e As System.EventArgs) Handles btnCheckedoutReport.Click
        Try
            Dim strCon As String = String.Empty
            strCon = ""
            Dim dt As New DataTable
            Dim strParameterName As New ArrayList
            Dim strParameterValue As New ArrayList
            Dim iRptTypei As Integer
            strParameterName.Add("REPORTTYPE")
            strParameterValue.Add(5)
            strParameterName.Add("CONDITION")
            strParameterValue.Add(strCon)
            grdReport.DataSource = Nothing
            gvReport.Columns.Clear()
            dt = objDB.storeProcedureDataTable("Reports", strParameterName, strParameterValue, Nothing)
            grdReport.DataSource = dt
            grdReport.RefreshDataSource()
            gvReport.OptionsView.ColumnAutoWidth = False
            gvReport.Columns(0).Caption = My.Resources.Title_SrNo
            gvReport.Columns(1).Caption = My.Resources.Title_Report_CheckedOut
            gvReport.Columns(2).Caption = My.Resources.Title_Report_Count
            gvReport.Columns(0).Width = 60
            gvReport.Columns(1).Width = 150
            gvReport.Columns(2).Width = 80
            gvReport.Columns(2).SummaryItem.SetSummary(DevExpress.Data.SummaryItemType.Sum, My.Resources.TotalFiles + " {0:n0}")
            ' Makes the column header row 35 pixels tall.
            gvReport.ColumnPanelRowHeight = 35
            grdReport.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 12, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.GroupFooter.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            For iRptTypei = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(iRptTypei).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
                gvReport.Columns(iRptTypei).AppearanceCell.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            Next
            gvReport.Columns(0).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            gvReport.Columns(2).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            gvReport.OptionsView.ShowFooter = True
            ApplyHeaderFooterStyle()
            Grid_Print(grdReport, lblCheckedoutByUserReport.Text)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Report type 6 needs a chosen profile, whose text becomes the CONDITION value.
    ''' </summary>
    Private Sub btnAssignedProfileReport_Click(sender As System.Object, e As System.EventArgs) Handles btnAssignedProfileReport.Click
        Try
            Dim strCon As String = String.Empty
            ' An empty selection shows warning A267 and stops before any query runs.
            If chkAssignProfile.Text = "" Then
                XtraMessageBox.Show(Message("A267"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            strCon = chkAssignProfile.Text
            Dim dt As New DataTable
            Dim strParameterName As New ArrayList
            Dim strParameterValue As New ArrayList
            Dim iRptTypei As Integer
            strParameterName.Add("REPORTTYPE")
            strParameterValue.Add(6)
            strParameterName.Add("CONDITION")
            strParameterValue.Add(strCon)
            grdReport.DataSource = Nothing
            gvReport.Columns.Clear()
            dt = objDB.storeProcedureDataTable("REPORTS", strParameterName, strParameterValue, Nothing)
            grdReport.DataSource = dt
            grdReport.RefreshDataSource()
            ' These two columns are hidden by field name, so they stay in the bound data but are
            ' not displayed.
            gvReport.Columns("FILEID").Visible = False
            gvReport.Columns("PROFILENAME").Visible = False
            gvReport.Columns(0).Caption = My.Resources.Title_Report_ProfileName
            gvReport.Columns(1).Caption = My.Resources.Title_Report_FileName
            gvReport.Columns(2).Caption = My.Resources.Title_Report_FilePath
            ' This report uses 8.25-point Tahoma, while the other reports use 12-point.
            grdReport.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.GroupFooter.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            For iRptTypei = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(iRptTypei).AppearanceCell.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                gvReport.Columns(iRptTypei).AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
            Next
            gvReport.OptionsView.ShowFooter = True
            ' UsePrintStyles makes printing take the AppearancePrint settings below rather than
            ' the on-screen appearance. This is why each screen setting is repeated for print.
            gvReport.OptionsPrint.UsePrintStyles = True
            gvReport.OptionsPrint.PrintHeader = True
            gvReport.OptionsPrint.PrintFooter = True
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.HeaderPanel.Font = New Font("Tahoma", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            ' Header and footer use AliceBlue on screen and in print. Print also sets AntiqueWhite
            ' as the second background colour.
            gvReport.Appearance.HeaderPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.HeaderPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.HeaderPanel.BackColor2 = Color.AntiqueWhite
            gvReport.Appearance.HeaderPanel.Options.UseBackColor = True
            gvReport.Appearance.HeaderPanel.Options.UseFont = True
            gvReport.AppearancePrint.HeaderPanel.Options.UseFont = True
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.FooterPanel.Font = New Font("Tahoma", 8.25, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.FooterPanel.TextOptions.HAlignment = HorzAlignment.Center
            gvReport.Appearance.FooterPanel.Options.UseFont = True
            gvReport.Appearance.FooterPanel.Options.UseTextOptions = True
            gvReport.AppearancePrint.FooterPanel.Options.UseFont = True
            gvReport.AppearancePrint.FooterPanel.Options.UseTextOptions = True
            gvReport.Appearance.FooterPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.FooterPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.FooterPanel.BackColor2 = Color.AntiqueWhite
            gvReport.AppearancePrint.FooterPanel.Options.UseBackColor = True
            gvReport.Appearance.FooterPanel.Options.UseBackColor = True
            ' Rows alternate between GhostWhite and LightGray, both on screen and in print.
            gvReport.Appearance.EvenRow.BackColor = Color.GhostWhite
            gvReport.Appearance.OddRow.BackColor = Color.LightGray
            gvReport.AppearancePrint.EvenRow.BackColor = Color.GhostWhite
            gvReport.AppearancePrint.OddRow.BackColor = Color.LightGray
            gvReport.Appearance.EvenRow.Options.UseBackColor = True
            gvReport.Appearance.OddRow.Options.UseBackColor = True
            gvReport.AppearancePrint.EvenRow.Options.UseBackColor = True
            gvReport.AppearancePrint.OddRow.Options.UseBackColor = True
            ' The print title joins the label text and the selected profile name with a space.
            Grid_Print(grdReport, lblAssignProfile.Text & " " & chkAssignProfile.Text)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


End Class
