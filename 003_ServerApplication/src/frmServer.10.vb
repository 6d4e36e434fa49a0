' Shows the OCR licence state on the server form and prints grids as formatted reports.
' OCRLicenseKey reads an encrypted flag from the registry and sets the OCR activation controls to
' match it. When the flag is unrecognised, or an activated key cannot be read, it rewrites the
' registry to state TWO with a page count of 100. licenseTable supplies an empty three-column
' schema for licence rows. Grid_Print saves a grid's layout, reshapes it for a report chosen by
' its caption, previews it with a header and footer, and then restores the saved layout.
Imports DBOperation.dbOperation
Imports System.Data.SqlClient
Imports System.IO
Imports System.ServiceProcess
Imports System.Net.Mail
Imports System.Data.DataRow
Imports System.String
Imports Microsoft.Win32
Imports RecordManagement.ClsRecordManagement
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Preview
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraBars
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars.Frames
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.XtraPrintingLinks
Imports UnRARNET

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub OCRLicenseKey()

        Try
            Dim ActivationKey(4) As String
            Dim strLicenseKey As String
            Dim intKey As Short

            ' OpenSubKey returns Nothing when the key is absent, so GetValue then throws a
            ' NullReferenceException and control goes to the Catch. The same happens at every
            ' later registry access in this method.
            strLicenseKey = CType(Registry.LocalMachine.OpenSubKey("Software\SYSDSBK").GetValue("OFLAG"), String)
            ' The Encrypt calls further down use this same salt, hash, iteration and vector
            ' argument set.
            strLicenseKey = Decrypt(strLicenseKey, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192)

            ' Only the exact texts ONE, TWO and THREE get their own branch. Any other result,
            ' including Nothing or an empty string, takes Case Else.
            Select Case strLicenseKey


                Case "ONE"
                    cmdOCRActivate.Visible = True
                    lblOCRLicenseKey.Visible = False
                    lblOCRPageRemaning.Visible = True
                    Dim strOCRPage As String = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Opcnt"), String)
                    strOCRPage = Decrypt(strOCRPage, "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192)

                    If Not strOCRPage Is Nothing Then
                        ' The label shows 100 minus the stored count. For example, a stored "35"
                        ' shows "65". Val yields 0 for text that does not start with a number, so
                        ' such a value shows "100". If the value is Nothing, the label keeps its
                        ' previous text.
                        lblOCRKey_Page.Text = (100 - Val(strOCRPage)).ToString
                    End If
                Case "TWO"
                    cmdOCRActivate.Visible = True
                    lblOCRLicenseKey.Visible = False
                    lblOCRPageRemaning.Visible = True
                    ' State TWO always shows zero remaining and never reads Opcnt.
                    lblOCRKey_Page.Text = CStr(0)
                Case "THREE"
                    cmdOCRActivate.Visible = False
                    lblOCRLicenseKey.Visible = True
                    lblOCRPageRemaning.Visible = False
                    Dim strOCRKey As String = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("OCRKey"), String)
                    If strOCRKey <> "" Then
                        ' This decrypt uses CpuId where the other calls use the shared passphrase.
                        ' An empty stored value skips decryption and stays "".
                        strOCRKey = Decrypt(strOCRKey, CpuId, "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192)
                    End If


                    ' An empty string passes this test. The loop then runs zero times and the
                    ' label shows only the separators with empty parts.
                    If Not strOCRKey Is Nothing Then
                        intKey = 0
                        ' A 25-character key steps i through 1, 6, 11, 16 and 21, filling
                        ' ActivationKey(0) to (4). A shorter key leaves the last slots Nothing,
                        ' which Join renders as empty text. More than 25 characters would need a
                        ' sixth slot and raises an IndexOutOfRangeException, which the Catch
                        ' handles.
                        For i As Short = 1 To strOCRKey.Trim.Length Step 5
                            ActivationKey(intKey) = Mid(strOCRKey, i, 5)
                            intKey = CShort(intKey + 1)
                        Next
                        lblOCRKey_Page.Text = String.Join(" - ", ActivationKey)
                    Else
                        cmdOCRActivate.Visible = True
                        lblOCRLicenseKey.Visible = False
                        lblOCRPageRemaning.Visible = True
                        lblOCRKey_Page.Text = CStr(0)
                        ' This writes a page count of 100 and flag TWO, so the next call takes the
                        ' TWO branch. Because 100 - 100 = 0, a later ONE state would also show
                        ' zero. OpenSubKey is given True so the key opens writable, which SetValue
                        ' requires.
                        Dim strOCRPage As String = Encrypt("100", "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192)
                        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("Opcnt", strOCRPage)
                        Registry.LocalMachine.OpenSubKey("Software\SYSDSBK", True).SetValue("OFLAG", Encrypt("TWO", "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192))
                    End If
                Case Else
                    cmdOCRActivate.Visible = True
                    lblOCRLicenseKey.Visible = False
                    lblOCRPageRemaning.Visible = True
                    lblOCRKey_Page.Text = CStr(0)
                    ' This is the same reset as the failed-key path above: zero is shown and the
                    ' registry is moved to state TWO.
                    Dim strOCRPage As String = Encrypt("100", "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192)
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("Opcnt", strOCRPage)
                    Registry.LocalMachine.OpenSubKey("Software\SYSDSBK", True).SetValue("OFLAG", Encrypt("TWO", "YOUR_PASSPHRASE", "YOUR_SALT_VALUE", "MD5", 9, "YOUR_INIT_VECTOR", 192))

            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            ' Every failure is logged, but the full exception text is shown to the user only when
            ' Show_Error is set.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new table with no rows. Callers fill it with product type, activation key and user
    ''' count.
    ''' </summary>
    Public Function licenseTable() As DataTable
        Try
            Dim dtLicense As New DataTable
            Dim dctKey(2) As DataColumn
            dctKey(0) = New DataColumn("Product Type", Type.GetType("System.String"))
            dctKey(1) = New DataColumn("Activation Key", Type.GetType("System.String"))
            ' The count column is typed Object, so it accepts numbers or text.
            dctKey(2) = New DataColumn("# of Users", Type.GetType("System.Object"))
            dtLicense.Columns.AddRange(dctKey)
            Return dtLicense
        Catch ex As Exception
            ' When an exception occurs, no Return is reached and the function yields Nothing.
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' The view is kept in a form-level field declared WithEvents rather than a local. It still
    ''' refers to the last printed grid's main view after the method returns.
    ''' </summary>
    Private WithEvents dv As GridView
    Public Sub Grid_Print(ByVal gdPrint As GridControl, ByVal strHeaderCaption As String)
        Try
            dv = CType(gdPrint.MainView, GridView)
            Dim st As New IO.MemoryStream
            ' This snapshots the current layout so that the width, height and wrap changes below
            ' can be undone after the document is built.
            dv.SaveLayoutToStream(st)
            st.Seek(0, IO.SeekOrigin.Begin)
            dv.AppearancePrint.HeaderPanel.TextOptions.WordWrap = WordWrap.Wrap
            dv.Appearance.HeaderPanel.TextOptions.WordWrap = WordWrap.Wrap
            dv.Appearance.FooterPanel.TextOptions.WordWrap = WordWrap.Wrap
            dv.OptionsView.ShowFooter = True

            Dim PS As New DevExpress.XtraPrinting.PrintingSystem()

            Dim Link As New PrintableComponentLink()
            Dim pageHF As PageHeaderFooter = CType(Link.PageHeaderFooter, PageHeaderFooter)

            Link.Landscape = True
            ' Auto width is turned off so the fixed column widths set below are used rather than
            ' being stretched to the page.
            dv.OptionsPrint.AutoWidth = False

            ' The report type comes from matching the caption's start against label texts, and the
            ' first matching branch wins. The fixed column indexes in each branch assume the grid
            ' has at least that many columns.
            If strHeaderCaption.StartsWith(lblExtReport.Text) Then
                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                pageHF.Header.Font = New Font("Tahoma", 18, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Link.Landscape = False
                dv.Columns(2).Width = 130
            ElseIf strHeaderCaption.StartsWith(lblCabinetReport.Text) Then

                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                dv.Columns(1).Width = 250
                dv.RowHeight = 30
                dv.Columns(2).Width = 130
                pageHF.Header.Font = New Font("Tahoma", 18, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Link.Landscape = False
            ElseIf strHeaderCaption.StartsWith(lblOCRSummary.Text) Then
                dv.RowHeight = 30
                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                pageHF.Header.Font = New Font("Tahoma", 18, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Link.Landscape = False
                dv.Columns(2).Width = 130
            ElseIf strHeaderCaption.StartsWith(lblOwnWiseReport.Text) Then
                dv.RowHeight = 30
                ' This report and the default branch use the Report_Footer resource, while the
                ' other branches use ReportFooter.
                pageHF.Footer.Content.Add(My.Resources.Report_Footer)
                pageHF.Header.Font = New Font("Tahoma", 18, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                dv.Columns(2).Width = 130
                Link.Landscape = False
            ElseIf strHeaderCaption.StartsWith(lblCheckedoutByUserReport.Text) Then

                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                dv.RowHeight = 30
                pageHF.Header.Font = New Font("Tahoma", 18, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Link.Landscape = False
                dv.OptionsView.ShowFooter = True
                dv.Columns(2).Width = 130
            ElseIf strHeaderCaption.StartsWith(lblCheckoutFileList.Text) Then
                ' The checkout file list keeps the landscape setting made above. It gives the
                ' third column 750 units, wraps its text and lets rows grow to fit.
                dv.Columns(1).Width = 250
                dv.Columns(2).Width = 750
                dv.RowHeight = 20
                dv.Columns(2).AppearanceCell.TextOptions.WordWrap = WordWrap.Wrap
                dv.OptionsView.RowAutoHeight = True
                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                ' The header font is 17 - 2 = 15 pt, the same size as the default branch but
                ' underlined.
                pageHF.Header.Font = New Font("Tahoma", 17 - 2, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            ElseIf strHeaderCaption.StartsWith(lblAssignProfile.Text) Then
                dv.Columns(1).Width = 150
                dv.Columns(2).Width = 350
                dv.RowHeight = 20
                dv.Columns(2).AppearanceCell.TextOptions.WordWrap = WordWrap.Wrap
                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                dv.OptionsView.RowAutoHeight = True
                pageHF.Header.Font = New Font("Tahoma", 17 - 2, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            ElseIf strHeaderCaption.StartsWith(lblVersions.Text) Then
                ' The versions report sets four widths, so the grid must have at least four
                ' columns.
                dv.Columns(0).Width = 60
                dv.Columns(1).Width = 250
                dv.Columns(2).Width = 600
                dv.Columns(3).Width = 60
                dv.Columns(1).AppearanceCell.TextOptions.WordWrap = WordWrap.Wrap
                pageHF.Footer.Content.Add(My.Resources.ReportFooter)
                dv.OptionsView.RowAutoHeight = True
                pageHF.Header.Font = New Font("Tahoma", 17 - 2, FontStyle.Underline, GraphicsUnit.Point, CType(0, Byte))
                pageHF.Footer.Font = New Font("Tahoma", 12, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            Else
                ' Captions that match no label get best-fit widths, landscape pages and a regular,
                ' non-underlined header.
                dv.BestFitColumns()
                pageHF.Footer.Content.Add(My.Resources.Report_Footer)
                pageHF.Header.Font = New Font("Tahoma", 15, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            End If

            ' Any header content is cleared and replaced by three entries, which fill the header's
            ' left, centre and right slots. The trailing newline and space put a blank line under
            ' the title.
            pageHF.Header.Content.Clear()
            pageHF.Header.LineAlignment = BrickAlignment.Center
            Dim strHeaderCaptionTitle As String

            strHeaderCaptionTitle = strHeaderCaption & vbNewLine & " "
            pageHF.Header.Content.AddRange(New String() {strHeaderCaptionTitle, "", ""})

            ' The preview window title joins strDVTitleRetnetion and the caption.
            PS.PreviewFormEx.Text = strDVTitleRetnetion & " - " & strHeaderCaption
            ' Together with the resource line added in the branches, the footer receives three
            ' entries in order: resource text, page counter, then the current date and time.
            pageHF.Footer.Content.Add("[Page # of Pages #]")
            pageHF.Footer.Content.Add(Date.Now)

            Link.Component = gdPrint
            PS.PreviewFormEx.WindowState = FormWindowState.Normal
            PS.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
            ' The Print command is hidden, so the preview can be viewed and exported but not
            ' printed from here. After an export, the user is asked what to do next.
            PS.PreviewFormEx.PrintingSystem.SetCommandVisibility(PrintingSystemCommand.Print, DevExpress.XtraPrinting.CommandVisibility.None)
            PS.PreviewFormEx.AutoScroll = False
            PS.ShowPrintStatusDialog = False
            PS.ShowMarginsWarning = False
            PS.PreviewFormEx.PrintControl.ShowPageMargins = False
            PS.ExportOptions.PrintPreview.ActionAfterExport = ActionAfterExport.AskUser
            PS.ExportOptions.PrintPreview.ShowOptionsBeforeExport = False
            Link.Margins.Top = 75
            Link.Margins.Left = 10
            Link.Margins.Right = 5
            Link.Margins.Bottom = 75
            Link.PrintingSystem = PS

            ' CreateDocument renders the grid with the modified layout. The preview therefore
            ' keeps the print settings even though the layout is restored afterwards.
            Link.CreateDocument()
            Link.ShowPreview()

            ' This returns the on-screen grid to the layout saved at the start.
            dv.RestoreLayoutFromStream(st)
            st.Seek(0, IO.SeekOrigin.Begin)

        Catch ex As Exception
            ' Errors here go to WriteLog and the flag in DVCommon.ModMain, not to WriteLogServer
            ' and Show_Error as in the methods above.
            WriteLog(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

End Class
