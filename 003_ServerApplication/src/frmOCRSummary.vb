Imports DVCommon.ModMain
Imports Microsoft.Win32

''' <summary>
''' Lists the documents behind one count of the OCR page, grouped as the page counts them
''' (Display_OCR): OCRed, not marked for OCR, failed, pending, text-based PDF.
''' </summary>
Public Class frmOCRSummary

    Public Enum OCRlist
        FileOCRed
        NotMarkedOCR
        FailedOCRed
        PendingOCRed
        TextBaseOCR
    End Enum

    Private listType As OCRlist

    Public Sub New(ByVal type As OCRlist)
        InitializeComponent()
        listType = type
    End Sub

    Private Sub frmOCRSummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = My.Resources.Title_OCRSummary
            ' OCR_FLAG values: 0 not marked (scan), 1 scan to OCR, 2 not marked (import), 3 import to
            ' OCR, 4 text-based PDF, 5 OCR again, 6 failed, 7 OCRed, 10 processing. Imports marked
            ' for OCR count as pending only while OCR of PDF imports is on.
            Dim blnPDFImports As Boolean = CBool(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("OCRPDFImports", False))
            Dim strFlags As String = ""
            Select Case listType
                Case OCRlist.FileOCRed
                    strFlags = "7"
                    lblTitle.Text = My.Resources.Title_TotalOCRed
                Case OCRlist.NotMarkedOCR
                    strFlags = If(blnPDFImports, "0,2", "0,2,3")
                    lblTitle.Text = My.Resources.Title_TotalNotMarkedOCT
                Case OCRlist.FailedOCRed
                    strFlags = "6,10"
                    lblTitle.Text = My.Resources.Title_TotalSkipped
                Case OCRlist.PendingOCRed
                    strFlags = If(blnPDFImports, "1,3,5", "1,5")
                    lblTitle.Text = My.Resources.Title_TotalPendingOCR
                Case OCRlist.TextBaseOCR
                    strFlags = "4"
                    lblTitle.Text = My.Resources.Title_OCRSummary
            End Select
            Dim dt As DataTable = objDB.cmdDataTable("SELECT FILENAME,dbo.NAMEPATH(FILEID,'N') FILEPATH,IMPORTDATE FROM CONTAINER " & _
                                                     "WHERE FILEDELETEFLAG<>'Y' AND DOCUMENTTYPE<>'1' AND OCR_FLAG IN (" & strFlags & ") ORDER BY FILENAME")
            gdOCR.DataSource = dt
            lblCount.Text = My.Resources.TotalFiles & " " & dt.Rows.Count
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
