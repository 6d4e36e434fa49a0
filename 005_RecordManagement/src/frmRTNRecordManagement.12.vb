' Gives the record management form three kinds of support. It prints any grid through a landscape
' print preview with a caption header and page-number footer, restoring the grid's on-screen
' layout afterwards. It toggles the find panel of the grid on the selected tab. It supplies a
' custom skinned tab style. In that style the registrator creates the view info, which swaps in
' MySkinTabPagePainter through reflection and stores the skin's text-border colour in
' brcolorSECTION for the painter to outline each tab with rounded corners.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraTab
Imports DevExpress.XtraTab.ViewInfo
Imports DevExpress.XtraTab.Drawing
Imports DevExpress.XtraTab.Registrator
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraNavBar
Imports DevExpress.Skins
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DVCommon

''' <summary>
''' Class frmRTNRecordManagement
''' </summary>
Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Grid print preview 
    ''' </summary>
    ''' <param name="intcallfrom">call from screen wise </param>
    Public Sub Grid_Print(gdPrint As GridControl, strGridCaption As String, Optional intcallfrom As Integer = 0)
        Try

            ' The grid's main view must be a GridView or a subclass; any other view makes this
            ' cast throw, and the catch block below handles it.
            Dim gvPrint As GridView = CType(gdPrint.MainView, GridView)

            Using ms As New IO.MemoryStream()
                ' Saving the layout first lets the best-fit widths and no-wrap headers applied for
                ' printing be undone later; the Seek rewinds the stream so RestoreLayoutFromStream
                ' reads it from the start.
                gvPrint.SaveLayoutToStream(ms)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
                ' Fitting columns and turning off header wrapping keeps each header on one line in
                ' the printed copy.
                gvPrint.BestFitColumns()
                gvPrint.AppearancePrint.HeaderPanel.TextOptions.WordWrap = WordWrap.NoWrap
                gvPrint.Appearance.HeaderPanel.TextOptions.WordWrap = WordWrap.NoWrap

                Dim PS = New PrintingSystem()
                Dim PL = New PrintableComponentLink()
                Dim hdrftr As PageHeaderFooter = CType(PL.PageHeaderFooter, PageHeaderFooter)

                hdrftr.Header.Font = New Font("Tahoma", 15, FontStyle.Regular, GraphicsUnit.Point, 0)
                hdrftr.Header.Content.Clear()
                hdrftr.Header.LineAlignment = BrickAlignment.Center
                ' The three header strings fill the left, centre and right areas, so the caption
                ' prints on the left and the other two areas stay blank.
                hdrftr.Header.Content.AddRange(New String() {strGridCaption, String.Empty, String.Empty})
                ' The footer gets the resource text on the left, nothing in the centre and the
                ' page-number placeholder on the right, which renders as e.g. "Page 2 of 5".
                hdrftr.Footer.Content.AddRange(New String() {My.Resources.Report_Footer})
                hdrftr.Footer.Content.Add(String.Empty)
                hdrftr.Footer.Content.Add("[Page # of Pages #]")
                PL.Component = gdPrint
                ' The preview window title joins the two parts with a dash, e.g.
                ' "strDVTitleRetnetion - Batch Log".
                PS.PreviewFormEx.Text = String.Format("{0} - {1}", strDVTitleRetnetion, strGridCaption)
                PS.PreviewFormEx.WindowState = FormWindowState.Normal
                PS.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
                PS.PreviewFormEx.PrintingSystem.SetCommandVisibility(PrintingSystemCommand.Zoom, CommandVisibility.None)
                PS.PreviewFormEx.AutoScroll = False
                PS.ShowPrintStatusDialog = False
                PS.ShowMarginsWarning = False
                PS.PreviewFormEx.PrintControl.ShowPageMargins = False
                ' After an export from the preview, the user is asked what to do with the file and
                ' is not shown export options first.
                PS.ExportOptions.PrintPreview.ActionAfterExport = ActionAfterExport.AskUser
                PS.ExportOptions.PrintPreview.ShowOptionsBeforeExport = False

                PL.Landscape = True

                ' Deep top and bottom margins leave room for the header and footer, while the
                ' narrow side margins give the columns most of the landscape width.
                PL.Margins.Top = 75
                PL.Margins.Left = 5
                PL.Margins.Right = 5
                PL.Margins.Bottom = 75
                PL.PrintingSystem = PS
                ' CreateDocument must follow the assignment of Component and PrintingSystem,
                ' because it builds the pages from the grid in its current print layout.
                PL.CreateDocument()

                PL.ShowPreview()


                ' The document is already built, so restoring the saved layout here returns the
                ' on-screen grid to its previous column widths and wrapping.
                gvPrint.RestoreLayoutFromStream(ms)
                ms.Seek(0, System.IO.SeekOrigin.Begin)
            End Using
        Catch ex As Exception
            ' Failures are logged and shown in a message box only when show_error is set.
            WriteLog(ex.ToString())
            If show_error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the cmdFilterPanel control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cmdFilterPanel_Click(sender As Object, e As EventArgs) Handles cmdFilterPanel.Click
        Try
            ' The selected page's Tag picks the grid; a Tag matching none of the codes does
            ' nothing, and a missing selected page throws into the catch block.
            Dim TabID As Object = tcRecordMgmt.SelectedTabPage.Tag
            Select Case TabID
                Case "AR"
                    ' Each branch flips the find panel of its tab's grid, showing it if hidden and
                    ' hiding it if visible.
                    If gvRecordLog.Columns.View.IsFindPanelVisible Then
                        gvRecordLog.Columns.View.HideFindPanel()
                    Else
                        gvRecordLog.Columns.View.ShowFindPanel()
                    End If
                Case "CO"
                    If gvCORecord.Columns.View.IsFindPanelVisible Then
                        gvCORecord.Columns.View.HideFindPanel()
                    Else
                        gvCORecord.Columns.View.ShowFindPanel()
                    End If
                Case "OB"
                    If gvOpenBatch.Columns.View.IsFindPanelVisible Then
                        gvOpenBatch.Columns.View.HideFindPanel()
                    Else
                        gvOpenBatch.Columns.View.ShowFindPanel()
                    End If
                Case "AB"
                    If gvApprovedBatch.Columns.View.IsFindPanelVisible Then
                        gvApprovedBatch.Columns.View.HideFindPanel()
                    Else
                        gvApprovedBatch.Columns.View.ShowFindPanel()
                    End If
                Case "DB"
                    If gvDisposedBatch.Columns.View.IsFindPanelVisible Then
                        gvDisposedBatch.Columns.View.HideFindPanel()
                    Else
                        gvDisposedBatch.Columns.View.ShowFindPanel()
                    End If

                Case "RB"
                    If gvRejectedBatch.Columns.View.IsFindPanelVisible Then
                        gvRejectedBatch.Columns.View.HideFindPanel()
                    Else
                        gvRejectedBatch.Columns.View.ShowFindPanel()
                    End If
                Case "CL"
                    If (gvCOLog.Columns.View.IsFindPanelVisible = True) Then
                        gvCOLog.Columns.View.HideFindPanel()
                    Else
                        gvCOLog.Columns.View.ShowFindPanel()
                    End If
                Case "BL"
                    If gvBatchLog.Columns.View.IsFindPanelVisible Then
                        gvBatchLog.Columns.View.HideFindPanel()
                    Else
                        gvBatchLog.Columns.View.ShowFindPanel()
                    End If
                Case "SR"
                    If gvRecordsSearch.Columns.View.IsFindPanelVisible Then
                        gvRecordsSearch.Columns.View.HideFindPanel()
                    Else
                        gvRecordsSearch.Columns.View.ShowFindPanel()
                    End If

            End Select
        Catch ex As System.Exception
            WriteLog(ex.ToString())
            If show_error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' making tab wise design change on runtime 
    ''' </summary>
    Public Class MySkinViewInfoRegistrator
        Inherits SkinViewInfoRegistrator

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides ReadOnly Property ViewName() As String
            Get
                ' This name identifies the custom paint style that this registrator supplies.
                Return "MySkin"
            End Get
        End Property

        Public Overrides Function CreateViewInfo(tabControl As IXtraTab) As BaseTabControlViewInfo
            ' Each tab control using this style gets its own view info, and with it its own
            ' replacement page painter.
            Return New MySkinTabControlViewInfo(tabControl)
        End Function
    End Class

    Public Class MySkinTabControlViewInfo
        Inherits SkinTabControlViewInfo

        Public Sub New(tabControl As IXtraTab)
            MyBase.New(tabControl)
            Dim type As Type = GetType(SkinTabControlViewInfo)

            ' The base class keeps its painter in the non-public field "pagePainter"; if no such
            ' field exists, GetField returns Nothing and SetValue throws.
            Dim fieldInfo As System.Reflection.FieldInfo = type.GetField("pagePainter", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
            fieldInfo.SetValue(Me, New MySkinTabPagePainter())
            ' This stores the colour in the shared brcolorSECTION that DrawTab reads, so the most
            ' recently constructed view info sets it for every tab painted.
            brcolorSECTION = GetSkinBorderColor(tabControl.LookAndFeel)
        End Sub
        Public Function GetSkinBorderColor(lookfeel As ISkinProvider) As Color
            Dim currentSkin As Skin = CommonSkins.GetSkin(lookfeel)
            Dim clr As Color
            Dim clrName As String = CommonSkins.SkinTextBorder
            ' The colour comes from the Border.All value of the current skin's SkinTextBorder
            ' element.
            clr = currentSkin(clrName).Border.All

            Return clr

        End Function

    End Class

    Public Class MySkinTabPagePainter
        Inherits SkinTabPagePainter

        ''' <summary>
        ''' Diameter, in pixels, of the corner arcs of the outline path; it is set to 9.
        ''' </summary>
        Public m_diameter As Integer

        Public Sub New()
            m_diameter = 9

        End Sub

        Public Event ChangeTabPage As ChangeTabPageEventHandler

        Protected Overrides Sub DrawTab(e As DevExpress.Utils.Drawing.ObjectInfoArgs)
            Dim objectcust As New DevExpress.Utils.Drawing.ObjectInfoArgs()
            objectcust = e
            ' objectcust refers to the same object as e, so forcing black text here applies to the
            ' base drawing on the next line in every state.
            CType(objectcust, SkinTabPageObjectInfo).Appearance.ForeColor = Color.Black
            MyBase.DrawTab(objectcust)
            Dim bordercolor As Color = CType(e, SkinTabPageObjectInfo).Appearance.BorderColor

            Dim br As SolidBrush = New SolidBrush(bordercolor)

            Dim pnbr As Pen = New Pen(brcolorSECTION)

            ' Trimming 2 from the width keeps the right edge of the outline inside the tab bounds.
            Dim r As RectangleF = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 2, e.Bounds.Height)
            Dim arc As RectangleF = New RectangleF(r.Location, New SizeF(m_diameter, m_diameter))
            Dim path As New GraphicsPath()

            path.AddArc(arc, 180, 90)
            ' For bounds X=10 and Width=82, r.Right is 90, so this corner arc spans X 81 to 90
            ' after the top-left arc at 10 to 19.
            arc.X = r.Right - m_diameter
            path.AddArc(arc, 270, 90)
            arc.Y = r.Bottom - 0
            path.AddArc(arc, 0, 90)
            arc.X = r.Left
            path.AddArc(arc, 90, 90)
            arc.Y = r.Top
            path.AddArc(arc, 180, 90)

            ' Only tabs that are neither hot nor selected get filled with their solid border
            ' colour; hot and selected tabs keep the base skin drawing plus the outline.
            If Not e.State = DevExpress.Utils.Drawing.ObjectState.Hot AndAlso Not e.State = DevExpress.Utils.Drawing.ObjectState.Selected Then
                Dim br1 As LinearGradientBrush = New LinearGradientBrush(e.Bounds, Color.White, bordercolor, 90.0F, True)
                e.Graphics.FillPath(br, path)
                br1.Dispose()
            End If

            ' Every tab is outlined with the skin text-border colour, and the GDI objects created
            ' for this paint are released afterwards.
            e.Graphics.DrawPath(pnbr, path)
            pnbr.Dispose()
            br.Dispose()
            path.Dispose()

        End Sub

        Public Delegate Sub ChangeTabPageEventHandler()
    End Class

    ''' <summary>
    ''' Call the default screen
    ''' </summary>
    Private Sub SelectDefaultScreen()
        Try
            ' The Tag of nbiNewRecord holds the index of the default tab page; a Tag that cannot
            ' convert to an index throws into the catch block.
            tcRecordMgmt.SelectedTabPageIndex = nbiNewRecord.Tag
            ' Clearing the header label leaves no record value shown for the default screen.
            lblHeaderValue.Text = ""
        Catch ex As System.Exception
            WriteLog(ex.ToString())
            If show_error Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
End Class
