' A dialog that lists the rows of the DataTable it is given in a grid. It hides the FILEFOLDER
' column and gives FILEFOLDERPATH a localized caption. OK closes it, and Print exports the grid as
' text to a folder the user picks. Any error is logged and shown only when the Show_Error setting
' allows.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DVCommon

Public Class frmErrorFileList
    Public Sub New(ByVal dt As DataTable)
        InitializeComponent()
        LoadApplicationIcon(Me)
        Me.Text = strDVTitleServer & " - " & Me.Text
        gdError.DataSource = dt
        ' One grid column is built per DataTable column, so the table must contain FILEFOLDER and
        ' FILEFOLDERPATH or the column lookups below fail.
        gvError.PopulateColumns()
        gvError.BestFitColumns()
        ' A VisibleIndex of -1 hides the column but keeps its data in the source.
        gvError.Columns("FILEFOLDER").VisibleIndex = -1
        gvError.Columns("FILEFOLDERPATH").Caption = My.Resources.Cap_Location
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            Dim otd As New System.Windows.Forms.FolderBrowserDialog
            If otd.ShowDialog = Windows.Forms.DialogResult.OK Then
                gvError.ExportToText(otd.SelectedPath & "\" & My.Resources.frmErrFlList_FileName)
                ' Pending window messages are processed so the form repaints before the modal
                ' confirmation appears.
                Application.DoEvents()
                XtraMessageBox.Show(Message("ER18") & vbCrLf & otd.SelectedPath & "\" & My.Resources.frmErrFlList_FileName, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If MainModule.Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
