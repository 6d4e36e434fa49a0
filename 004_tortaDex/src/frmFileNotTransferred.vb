''' <summary>
''' Shown by frmUpdateStatus's OK button when some documents could not be moved into the database:
''' one row per file (ID, NAME, DESC, PATH, NAMEPATH, as DocsToFileStream fills them; the column
''' captions are the table's). The same list stays in Docs\ERROR.XML.
''' </summary>
Public Class frmFileNotTransferred

    Public Sub New(ByVal dt As DataTable)
        InitializeComponent()
        LoadApplicationIcon(Me)
        Me.Text = strDVTitleServer
        gdFiles.DataSource = dt
        gvFiles.PopulateColumns()
        For Each col As DataColumn In dt.Columns
            If gvFiles.Columns(col.ColumnName) IsNot Nothing Then gvFiles.Columns(col.ColumnName).Caption = col.Caption
        Next
        gvFiles.BestFitColumns()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
