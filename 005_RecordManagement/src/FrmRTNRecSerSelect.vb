' Shows every record series in a tree and lets the user pick one by double-clicking it. On load, a
' stored procedure fills the RECORDSERIES table, which is bound to the tree through its parent and
' key fields. The columns are then hidden, ordered, captioned and sized, and an empty result table
' is built. A double-click copies the focused series' row into the public dtRecordSeries table,
' hides the form and returns OK, so the caller reads its choice from that table once the dialog
' closes.
Imports DVCommon

Public Class FrmRTNRecSerSelect
    Dim dsRecSeries As New DataSet
    ''' <summary>
    ''' Result for the caller, built with the fixed ten-column schema from createTableRS; it holds
    ''' at most one row, the series last double-clicked.
    ''' </summary>
    Public dtRecordSeries As New DataTable
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub FrmRTNRecSerSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FillRecordSeriesTree()
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    Private Sub FillRecordSeriesTree()
        Try
            ' The shared parameter lists are replaced, not cleared, and this form always sends a
            ' SERIESID of 0; the result is stored under the name RECORDSERIES that the later
            ' lookups use.
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("SERIESID")
            arrValue.Add(0)

            objDB.storeProcedureDataset("RTNGETRECORDSERIES", dsRecSeries, arrParam, arrValue, "RECORDSERIES", Nothing)
            trvRecordSeries.DataSource = dsRecSeries.Tables("RECORDSERIES")
            ' These two fields nest each row under the row whose SERIESID equals its
            ' SERIESPARENTID.
            trvRecordSeries.ParentFieldName = "SERIESPARENTID"
            trvRecordSeries.KeyFieldName = "SERIESID"
            ' Column settings run after binding because the columns come from the bound table; a
            ' column missing from the result throws here and the remaining settings are skipped.
            RTNTreeSettings()
            dtRecordSeries = createTableRS()
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString())
            End If

        End Try
    End Sub
    Private Sub RTNTreeSettings()
        Try
            trvRecordSeries.Columns("BASEDATEREQUIRED").Visible = False
            trvRecordSeries.Columns("BASEDATELABEL").Visible = False
            trvRecordSeries.Columns("DURATIONTYPE").Visible = False
            trvRecordSeries.Columns("ALLOWBASEDATECHANGE").Visible = False
            trvRecordSeries.Columns("SERIESTITLE").VisibleIndex = 1
            trvRecordSeries.Columns("DURATION").VisibleIndex = 2
            trvRecordSeries.Columns("YEARLABEL").VisibleIndex = 3
            trvRecordSeries.Columns("SERIESDESC").VisibleIndex = 4

            trvRecordSeries.Columns("SERIESTITLE").Caption = "Title"
            trvRecordSeries.Columns("SERIESDESC").Caption = "Description"
            trvRecordSeries.Columns("DURATION").Caption = "Time"
            trvRecordSeries.Columns("YEARLABEL").Caption = "Duration"

            ' Widths are percentages of the tree's current width, 30+7+22+40 = 99 percent; a
            ' 500-pixel tree gives 150, 35, 110 and 200 pixels.
            trvRecordSeries.Columns("SERIESTITLE").Width = (trvRecordSeries.Width * 30) / 100
            trvRecordSeries.Columns("DURATION").Width = (trvRecordSeries.Width * 7) / 100
            trvRecordSeries.Columns("YEARLABEL").Width = (trvRecordSeries.Width * 22) / 100
            trvRecordSeries.Columns("SERIESDESC").Width = (trvRecordSeries.Width * 40) / 100
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
#Region " create Table "
    Private Function createTableRS() As DataTable
        Dim dt As DataTable
        Try
            dt = New DataTable("RCDSERIES")

            ' An upper bound of 10 makes eleven slots; only the first ten are filled and AddRange
            ' skips the empty one, so the table gets ten columns in this order, which the row copy
            ' in ReturnSeletedRecords relies on.
            Dim arrCol(10) As DataColumn
            arrCol(0) = New DataColumn("SERIESID", Type.GetType("System.String"))
            arrCol(1) = New DataColumn("SERIESPARENTID", Type.GetType("System.String"))
            arrCol(2) = New DataColumn("SERIESTITLE", Type.GetType("System.String"))
            arrCol(3) = New DataColumn("SERIESDESC", Type.GetType("System.String"))
            arrCol(4) = New DataColumn("DURATIONTYPE", Type.GetType("System.String"))
            arrCol(5) = New DataColumn("DURATION", Type.GetType("System.Int32"))
            arrCol(6) = New DataColumn("BASEDATEREQUIRED", Type.GetType("System.Boolean"))
            arrCol(7) = New DataColumn("BASEDATELABEL", Type.GetType("System.String"))
            arrCol(8) = New DataColumn("YEARLABEL", Type.GetType("System.String"))
            arrCol(9) = New DataColumn("ALLOWBASEDATECHANGE", Type.GetType("System.Boolean"))

            dt.Columns.AddRange(arrCol)

            Return dt
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                MsgBox(ex.ToString())
            End If
        End Try
    End Function
#End Region

    Private Sub trvRecordSeries_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvRecordSeries.DoubleClick
        Try

            ' The form closes with OK only when a node was focused and its row was copied;
            ' otherwise it stays open.
            If (ReturnSeletedRecords()) Then
                Me.Visible = False
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                MsgBox(ex.ToString())
            End If

        End Try
    End Sub
    Private Function ReturnSeletedRecords() As Boolean
        Try
            If (Not trvRecordSeries.FocusedNode Is Nothing) Then
                ' The focused node's key is looked up again in the source table and wrapped in
                ' quotes, so the filter compares it as text; if no row matches, seriesData(0)
                ' throws and the handler returns False.
                Dim seriesData() As DataRow = dsRecSeries.Tables("RECORDSERIES").Select(String.Format("SERIESID= '{0}'", trvRecordSeries.FocusedNode.Item("SERIESID")))
                ' Clearing first keeps the result to one row; the values are passed in the same
                ' order as the columns from createTableRS.
                dtRecordSeries.Rows.Clear()
                dtRecordSeries.Rows.Add(New Object() {seriesData(0).Item("SERIESID"), seriesData(0).Item("SERIESPARENTID"), seriesData(0).Item("SERIESTITLE"), seriesData(0).Item("SERIESDESC"), seriesData(0).Item("DURATIONTYPE"), seriesData(0).Item("DURATION"), seriesData(0).Item("BASEDATEREQUIRED"), seriesData(0).Item("BASEDATELABEL"), seriesData(0).Item("YEARLABEL"), seriesData(0).Item("ALLOWBASEDATECHANGE")})

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLog(ex.ToString())
            If show_error Then
                MsgBox(ex.ToString())
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A second handler for the same Load event; it only sets the window icon.
    ''' </summary>
    Private Sub FrmRTNRecSerSelect_Load_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Retention_AppIcon
    End Sub
End Class
