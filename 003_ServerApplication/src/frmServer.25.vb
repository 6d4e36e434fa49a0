' Builds the server form's printable reports, each from one call to the REPORTS stored procedure
' through objDB with a REPORTTYPE code and a CONDITION string. Each button handler follows the
' same path: clear the shared gvReport columns, bind the returned DataTable to grdReport, set
' captions, widths, fonts and footer summaries by column position, then hand the grid and a title
' to Grid_Print. The OCR and cabinet reports share the 12-point print styling in
' ApplyHeaderFooterStyle, while the version and checkout reports set 8.25-point styling inline.
' ExportProfileProperty runs the same procedure for a profile but returns the table instead of
' binding it.
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns

Imports System.Drawing
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraRichEdit
Imports DevExpress.Data
Imports System.Linq
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.IO.Directory
Imports TaskScheduler

Imports System.Threading.Thread
Imports System.Management
Imports System.DirectoryServices
Imports DevExpress.XtraGrid.Columns.GridColumn
Imports System.Data.Sql
Imports System.Security
Imports System.Security.Principal
Imports Microsoft.Win32
Imports Microsoft.SqlServer
Imports Microsoft.SqlServer.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports DevExpress.XtraPrinting
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Shows and prints the OCR summary (REPORTTYPE 3, empty condition); any failure is logged
    ''' through WriteLogServer and shown only when Show_Error is set, the same handling every method
    ''' here uses.
    ''' </summary>
    Private Sub btnOCRReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOCRReport.Click
        Try
            Dim dtReport As New DataTable
            Dim arrColName As New ArrayList
            Dim arrColValue As New ArrayList
            ' The two lists are parallel: the name at index n goes with the value at index n, so
            ' each Add pair must stay in step.
            arrColName.Add("REPORTTYPE")
            arrColValue.Add(3)
            arrColName.Add("CONDITION")
            arrColValue.Add("")
            dtReport = objDB.storeProcedureDataTable("Reports", arrColName, arrColValue, Nothing)
            ' The procedure's second column holds a label, which is replaced by position with a
            ' localized title for the first four rows; a fifth or later row keeps its label, and a
            ' result with fewer rows simply skips the missing cases.
            For rowCount As Integer = 0 To dtReport.Rows.Count - 1
                If rowCount = 0 Then
                    dtReport.Rows(rowCount)(1) = My.Resources.Title_TotalOCRed
                ElseIf rowCount = 1 Then
                    dtReport.Rows(rowCount)(1) = My.Resources.Title_TotalPendingOCR
                ElseIf rowCount = 2 Then
                    dtReport.Rows(rowCount)(1) = My.Resources.Title_TotalSkipped
                ElseIf rowCount = 3 Then
                    dtReport.Rows(rowCount)(1) = My.Resources.Title_TotalNotMarkedOCT
                End If
            Next
            ' Clearing the columns before rebinding lets the view build its columns from the new
            ' table rather than keep those of the last report.
            gvReport.Columns.Clear()
            ' Turning auto width off lets the fixed widths below take effect; no method here turns
            ' it back on, so later reports on this grid keep it off.
            gvReport.OptionsView.ColumnAutoWidth = False
            grdReport.DataSource = Nothing
            grdReport.DataSource = dtReport
            grdReport.RefreshDataSource()

            ' Captions and widths are set by position, so the procedure must return at least three
            ' columns; fewer raises an out-of-range error that lands in the Catch and nothing is
            ' printed.
            gvReport.Columns(0).Caption = My.Resources.Title_SrNo
            gvReport.Columns(1).Caption = My.Resources.Title_OCRSummary
            gvReport.Columns(2).Caption = My.Resources.Title_Report_Count

            gvReport.Columns(0).Width = 60
            gvReport.Columns(1).Width = 250
            gvReport.Columns(2).Width = 90

            ' Footer total of the count column with thousands grouping, for example counts 1200,
            ' 35 and 5 give TotalFiles followed by "1,240" under an English culture.
            gvReport.Columns(2).SummaryItem.SetSummary(DevExpress.Data.SummaryItemType.Sum, My.Resources.TotalFiles & " {0:n0}")

            grdReport.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.GroupFooter.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.ColumnPanelRowHeight = 35
            For i As Integer = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(i).AppearanceCell.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                gvReport.Columns(i).AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            Next


            gvReport.OptionsView.ShowFooter = True
            gvReport.Columns(0).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            gvReport.Columns(2).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            ' Print appearances are set after binding and just before Grid_Print, so the printout
            ' uses the 12-point header and footer styling.
            ApplyHeaderFooterStyle()
            Grid_Print(grdReport, lblOCRSummary.Text)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Lists files for the version number chosen in spnVersion (REPORTTYPE 7) and prints them with
    ''' that number added to the title.
    ''' </summary>
    Private Sub btnVersionReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVersionReport.Click
        Try
            Dim dtReport As New DataTable
            Dim arrColName As New ArrayList
            Dim arrColValue As New ArrayList
            arrColName.Add("REPORTTYPE")
            arrColValue.Add(7)
            arrColName.Add("CONDITION")
            ' The spin value goes to the procedure as text, for example 3 becomes "3".
            arrColValue.Add(spnVersion.Value.ToString)
            grdReport.DataSource = Nothing
            ' Unbinding first and then clearing columns lets the new DataSource create a fresh
            ' column set; the four captions below need at least four returned columns.
            gvReport.Columns.Clear()
            dtReport = objDB.storeProcedureDataTable("REPORTS", arrColName, arrColValue, Nothing)


            grdReport.DataSource = dtReport
            grdReport.RefreshDataSource()

            ' No summary item is set for this report, so the footer shown below carries no totals
            ' from this method.
            gvReport.Columns(0).Caption = My.Resources.Title_SrNo
            gvReport.Columns(1).Caption = My.Resources.Title_Report_FileName
            gvReport.Columns(2).Caption = My.Resources.Title_Report_FilePath
            gvReport.Columns(3).Caption = My.Resources.Title_VersionReport

            grdReport.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.GroupFooter.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

            For i As Integer = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(i).AppearanceCell.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                gvReport.Columns(i).AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            Next

            gvReport.OptionsView.ShowFooter = True
            gvReport.Columns(0).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            gvReport.Columns(3).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            ' UsePrintStyles makes printing use the AppearancePrint settings; each Appearance or
            ' AppearancePrint value below only applies where its matching Use option is set to
            ' True.
            gvReport.OptionsPrint.UsePrintStyles = True
            gvReport.OptionsPrint.PrintHeader = True
            gvReport.OptionsPrint.PrintFooter = True
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.HeaderPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.HeaderPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.HeaderPanel.BackColor2 = Color.AntiqueWhite
            gvReport.Appearance.HeaderPanel.Options.UseBackColor = True
            gvReport.Appearance.HeaderPanel.Options.UseFont = True
            gvReport.AppearancePrint.HeaderPanel.Options.UseFont = True

            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.FooterPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            gvReport.Appearance.FooterPanel.Options.UseFont = True
            gvReport.Appearance.FooterPanel.Options.UseTextOptions = True
            gvReport.AppearancePrint.FooterPanel.Options.UseFont = True
            gvReport.Appearance.FooterPanel.Options.UseTextOptions = True
            gvReport.Appearance.FooterPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.FooterPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.FooterPanel.BackColor2 = Color.AntiqueWhite
            gvReport.AppearancePrint.FooterPanel.Options.UseBackColor = True
            gvReport.Appearance.FooterPanel.Options.UseBackColor = True


            ' Rows alternate between these two colors on screen and in print, matching the row
            ' styling in ApplyHeaderFooterStyle.
            gvReport.Appearance.EvenRow.BackColor = Color.GhostWhite
            gvReport.Appearance.OddRow.BackColor = Color.LightGray

            gvReport.AppearancePrint.EvenRow.BackColor = Color.GhostWhite
            gvReport.AppearancePrint.OddRow.BackColor = Color.LightGray
            gvReport.Appearance.EvenRow.Options.UseBackColor = True
            gvReport.Appearance.OddRow.Options.UseBackColor = True
            gvReport.AppearancePrint.EvenRow.Options.UseBackColor = True
            gvReport.AppearancePrint.OddRow.Options.UseBackColor = True

            Grid_Print(grdReport, lblVersions.Text & spnVersion.Value.ToString)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Prints file counts per cabinet (REPORTTYPE 2, empty condition) with a summed total in the
    ''' footer, styled like the OCR report.
    ''' </summary>
    Private Sub btnCabinetReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCabinetReport.Click
        Try
            Dim dtReport As New DataTable
            Dim arrColName As New ArrayList
            Dim arrColValue As New ArrayList
            arrColName.Add("REPORTTYPE")
            arrColValue.Add(2)
            arrColName.Add("CONDITION")
            arrColValue.Add("")
            grdReport.DataSource = Nothing
            gvReport.Columns.Clear()
            ' Binding to a cleared column set makes the view create one column for each returned
            ' field, in the table's order; the captions below depend on that order.
            dtReport = objDB.storeProcedureDataTable("REPORTS", arrColName, arrColValue, Nothing)
            grdReport.DataSource = dtReport
            grdReport.RefreshDataSource()

            gvReport.Columns(0).Caption = My.Resources.Title_SrNo
            gvReport.Columns(1).Caption = My.Resources.Title_Report_CabinetName
            gvReport.Columns(2).Caption = My.Resources.Title_Report_Count

            ' Sums column 2, so that column must hold numbers for the total to be meaningful.
            gvReport.Columns(2).SummaryItem.SetSummary(DevExpress.Data.SummaryItemType.Sum, My.Resources.TotalFiles & " {0:n0}")

            gvReport.Columns(0).Width = 50
            gvReport.Columns(1).Width = 200
            gvReport.Columns(2).Width = 90

            grdReport.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.FooterPanel.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.Appearance.GroupFooter.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

            For i As Integer = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(i).AppearanceCell.Font = New Font("Tahoma", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                gvReport.Columns(i).AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            Next

            gvReport.OptionsView.ShowFooter = True
            gvReport.Columns(0).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            gvReport.Columns(2).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            ApplyHeaderFooterStyle()
            Grid_Print(grdReport, lblCabinetReport.Text)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Prints checked-out files grouped by the user who holds them, limited to the owners ticked in
    ''' chkCheckedOutOwner.
    ''' </summary>
    Private Sub btnCheckoutFileReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckoutFileReport.Click
        Try
            Dim chkValue As String = String.Empty
            ' Stays True only while every owner item is checked; one unchecked item turns it
            ' False.
            Dim blChkSelect As Boolean = True
            For indexCounter As Integer = 0 To chkCheckedOutOwner.Properties.Items.Count - 1
                If chkCheckedOutOwner.Properties.Items(indexCounter).CheckState = CheckState.Checked Then
                    If chkValue = String.Empty Then
                        chkValue = chkCheckedOutOwner.Properties.Items(indexCounter).Value
                    Else
                        chkValue = chkValue + "," + chkCheckedOutOwner.Properties.Items(indexCounter).Value
                    End If
                Else
                    blChkSelect = False
                End If
            Next
            ' With every owner ticked the list is replaced by an empty condition, for example
            ' items A, B and C all checked send "" rather than "A,B,C"; A and C checked send
            ' "A,C". An empty item list or no ticked owner also leaves chkValue empty.
            If blChkSelect Then
                chkValue = ""
            End If
            Dim dtReport As New DataTable
            Dim arrColName As New ArrayList
            Dim arrColValue As New ArrayList
            arrColName.Add("REPORTTYPE")
            arrColValue.Add(8)
            arrColName.Add("CONDITION")
            arrColValue.Add(chkValue)
            grdReport.DataSource = Nothing
            gvReport.Columns.Clear()
            ' Group summaries belong to the view and survive Columns.Clear, so without this each
            ' click would add another " (n)" count to every group caption.
            gvReport.GroupSummary.Clear()
            dtReport = objDB.storeProcedureDataTable("Reports", arrColName, arrColValue, Nothing)

            grdReport.DataSource = dtReport
            grdReport.RefreshDataSource()

            gvReport.Columns(0).Caption = My.Resources.Title_Report_CheckedOut
            gvReport.Columns(1).Caption = My.Resources.Title_Report_FileName
            gvReport.Columns(2).Caption = My.Resources.Title_Report_FilePath
            ' Grouping on column 0 nests the file rows under one group row per checked-out value;
            ' this column is dropped by the next report's Columns.Clear.
            gvReport.Columns(0).GroupIndex = 0
            ' Counts rows per group from the USERNAME field, so a group with three files shows "
            ' (3)" beside its caption.
            Dim groupSummary As GridSummaryItem = gvReport.GroupSummary.Add()
            groupSummary.FieldName = "USERNAME" 'column name to summerize
            groupSummary.SummaryType = DevExpress.Data.SummaryItemType.Count
            groupSummary.Tag = 1
            groupSummary.DisplayFormat = " ({0})"

            gvReport.Appearance.HeaderPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))

            ' The overall footer counts file-name rows rather than summing, giving the total
            ' number of listed files.
            gvReport.Columns(1).SummaryItem.SetSummary(DevExpress.Data.SummaryItemType.Count, My.Resources.TotalFiles & " {0:n0}")

            For index As Integer = 0 To gvReport.Columns.Count - 1
                gvReport.Columns(index).AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            Next

            With gvReport
                .OptionsPrint.UsePrintStyles = True
                .OptionsPrint.PrintHeader = True
                .OptionsPrint.PrintFooter = True

                .Appearance.HeaderPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                .AppearancePrint.HeaderPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                .Appearance.HeaderPanel.BackColor = Color.AliceBlue
                .AppearancePrint.HeaderPanel.BackColor = Color.AliceBlue
                .AppearancePrint.HeaderPanel.BackColor2 = Color.AntiqueWhite
                .Appearance.HeaderPanel.Options.UseBackColor = True
                .Appearance.HeaderPanel.Options.UseFont = True
                .AppearancePrint.HeaderPanel.Options.UseFont = True

                .Appearance.FooterPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                .AppearancePrint.FooterPanel.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                .AppearancePrint.FooterPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                .Appearance.FooterPanel.Options.UseFont = True
                .Appearance.FooterPanel.Options.UseTextOptions = True
                .AppearancePrint.FooterPanel.Options.UseFont = True
                .AppearancePrint.FooterPanel.Options.UseTextOptions = True
                .Appearance.FooterPanel.BackColor = Color.AliceBlue
                .AppearancePrint.FooterPanel.BackColor = Color.AliceBlue
                .AppearancePrint.FooterPanel.BackColor2 = Color.AntiqueWhite
                .AppearancePrint.FooterPanel.Options.UseBackColor = True
                .Appearance.FooterPanel.Options.UseBackColor = True


                .Appearance.EvenRow.BackColor = Color.GhostWhite
                .Appearance.OddRow.BackColor = Color.LightGray

                .AppearancePrint.EvenRow.BackColor = Color.GhostWhite
                .AppearancePrint.OddRow.BackColor = Color.LightGray
                .Appearance.EvenRow.Options.UseBackColor = True
                .Appearance.OddRow.Options.UseBackColor = True
                .AppearancePrint.EvenRow.Options.UseBackColor = True
                .AppearancePrint.OddRow.Options.UseBackColor = True

                .AppearancePrint.GroupRow.BackColor = Color.Beige
                .AppearancePrint.GroupRow.BackColor2 = Color.AntiqueWhite
                .AppearancePrint.GroupRow.Options.UseBackColor = True
            End With
            ' The title shows the chosen owners, or Title_All when chkValue is empty, which covers
            ' all-ticked, none-ticked and empty-list cases alike.
            Grid_Print(grdReport, lblCheckoutFileList.Text + ": " + IIf(chkValue = "", My.Resources.Title_All, chkValue))
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shared 12-point print styling for the OCR and cabinet reports; it only sets view appearances
    ''' and touches no columns or data, so it can run after binding.
    ''' </summary>
    Private Sub ApplyHeaderFooterStyle()
        Try
            ' Without UsePrintStyles the AppearancePrint values set below would not be used when
            ' the grid is printed.
            gvReport.OptionsPrint.UsePrintStyles = True
            gvReport.OptionsPrint.PrintHeader = True
            gvReport.OptionsPrint.PrintFooter = True

            gvReport.AppearancePrint.HeaderPanel.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.HeaderPanel.BackColor = Color.AliceBlue
            ' BackColor2 is the second color paired with BackColor for the header panel in print.
            gvReport.AppearancePrint.HeaderPanel.BackColor2 = Color.AntiqueWhite
            gvReport.AppearancePrint.HeaderPanel.Options.UseBackColor = True
            gvReport.AppearancePrint.HeaderPanel.Options.UseFont = True

            gvReport.AppearancePrint.FooterPanel.Font = New Font("Tahoma", 12.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvReport.AppearancePrint.FooterPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            gvReport.AppearancePrint.FooterPanel.Options.UseFont = True
            gvReport.AppearancePrint.FooterPanel.Options.UseTextOptions = True

            gvReport.AppearancePrint.FooterPanel.BackColor = Color.AliceBlue
            gvReport.AppearancePrint.FooterPanel.BackColor2 = Color.AntiqueWhite
            gvReport.AppearancePrint.FooterPanel.Options.UseBackColor = True

            ' Sets both screen and print alternating row colors, so the grid and its printout use
            ' the same pair.
            gvReport.Appearance.EvenRow.BackColor = Color.GhostWhite
            gvReport.Appearance.OddRow.BackColor = Color.LightGray

            gvReport.AppearancePrint.EvenRow.BackColor = Color.GhostWhite
            gvReport.AppearancePrint.OddRow.BackColor = Color.LightGray
            gvReport.Appearance.EvenRow.Options.UseBackColor = True
            gvReport.Appearance.OddRow.Options.UseBackColor = True
            gvReport.AppearancePrint.EvenRow.Options.UseBackColor = True
            gvReport.AppearancePrint.OddRow.Options.UseBackColor = True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns the files of the profile named in cmbProfile (REPORTTYPE 6) with localized column
    ''' captions, or Nothing when no profile row is selected or the query fails; callers must handle
    ''' Nothing.
    ''' </summary>
    Private Function ExportProfileProperty() As DataTable
        Dim DTExportProfileProperty As New DataTable
        Try
            ' The grid selection only gates the call; the procedure is filtered by the combo text,
            ' not by the selected rows.
            If gvProfile.GetSelectedRows.Count > 0 Then
                Dim arrColName As New ArrayList
                Dim arrColValue As New ArrayList
                arrColName.Add("REPORTTYPE")
                arrColValue.Add(6)
                arrColName.Add("CONDITION")
                arrColValue.Add(cmbProfile.Text)

                ' The report grid is unbound and its columns cleared even though this table is
                ' returned instead of being bound here.
                grdReport.DataSource = Nothing
                gvReport.Columns.Clear()

                DTExportProfileProperty = objDB.storeProcedureDataTable("REPORTS", arrColName, arrColValue, Nothing)
                ' Captions are set by column name, so the result must contain PROFILENAME,
                ' FILENAME, LOCATION and FILEID; a missing one raises an error that ends in the
                ' Catch and a Nothing result.
                DTExportProfileProperty.Columns("PROFILENAME").Caption = My.Resources.Title_Report_ProfileName
                DTExportProfileProperty.Columns("FILENAME").Caption = My.Resources.Title_Report_FileName
                DTExportProfileProperty.Columns("LOCATION").Caption = My.Resources.Title_Report_FilePath
                DTExportProfileProperty.Columns("FILEID").Caption = My.Resources.Title_Report_FileId
                Return DTExportProfileProperty
            Else
                Return Nothing
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' On failure the partly filled table is disposed before Nothing is returned, so no
            ' half-built table reaches the caller.
            DTExportProfileProperty.Dispose()
            Return Nothing
        End Try
    End Function
End Class
