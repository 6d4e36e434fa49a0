' Lets the user pick a record series from a grid and passes the choice to any listener.
' FillRecordSeries loads the series through a stored procedure into dsRecSeries, links each series
' to its parent by ID, binds the grid, arranges its columns, and builds the column layout of
' dtRecordSeries. A double-click on a row copies that row's values into the public properties and
' into dtRecordSeries, raises gridRecordSeries_DoubleClick, then hides the form. FillRecordSeries
' has to run before any double-click, because the handler relies on the RECORDSERIES table and on
' the columns it gives dtRecordSeries.
Imports DVCommon

Public Class RTNRecordSeries

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Receives the RECORDSERIES table and the SERIESIDANDPARENT relation from FillRecordSeries;
    ''' the double-click handler looks rows up here by SERIESID.
    ''' </summary>
    Public dsRecSeries As New DataSet
    Dim _GetRSId As String
    Dim _GetRSPid As String
    Dim _GetRSTitle As String
    Dim _GetRSDesc As String
    Dim _GetRSDurationType As String
    Dim _GetRSDuration As Integer
    Dim _GetRSBasedateRequired As Boolean
    Dim _GetRSBaseDateLabel As String
    Dim _GetRSYearLabel As String
    Dim _GetRSAllowBasedate As String
    ''' <summary>
    ''' Starts with no columns; FillRecordSeries replaces it with the ten-column RCDSERIES table,
    ''' and each successful double-click leaves exactly one row in it, the chosen series.
    ''' </summary>
    Public dtRecordSeries As New DataTable

    ''' <summary>
    ''' These properties hold the values of the last double-clicked row; the handler sets all of
    ''' them before raising its event, so listeners can read them from inside their handler.
    ''' </summary>
    Public Property GetRSId As String
        Get
            Return _GetRSId
        End Get
        Set(ByVal value As String)
            _GetRSId = value
        End Set
    End Property
    Public Property GetRSPid As String
        Get
            Return _GetRSPid
        End Get
        Set(ByVal value As String)
            _GetRSPid = value
        End Set
    End Property
    Public Property GetRSTitle As String
        Get
            Return _GetRSTitle
        End Get
        Set(ByVal value As String)
            _GetRSTitle = value
        End Set
    End Property
    Public Property GetRSDesc As String
        Get
            Return _GetRSDesc
        End Get
        Set(ByVal value As String)
            _GetRSDesc = value
        End Set
    End Property
    Public Property GetRSDurationType As String
        Get
            Return _GetRSDurationType
        End Get
        Set(ByVal value As String)
            _GetRSDurationType = value
        End Set
    End Property
    Public Property GetRSDuration As Integer
        Get
            Return _GetRSDuration
        End Get
        Set(ByVal value As Integer)
            _GetRSDuration = value
        End Set
    End Property
    Public Property GetRSBasedateRequired As Boolean
        Get
            Return _GetRSBasedateRequired
        End Get
        Set(ByVal value As Boolean)
            _GetRSBasedateRequired = value
        End Set
    End Property
    Public Property GetRSBaseDateLabel As String
        Get
            Return _GetRSBaseDateLabel
        End Get
        Set(ByVal value As String)
            _GetRSBaseDateLabel = value
        End Set
    End Property
    Public Property GetRSYearLabel As String
        Get
            Return _GetRSYearLabel
        End Get
        Set(ByVal value As String)
            _GetRSYearLabel = value
        End Set
    End Property
    Public Property GetRSAllowBasedate As String
        Get
            Return _GetRSAllowBasedate
        End Get
        Set(ByVal value As String)
            _GetRSAllowBasedate = value
        End Set
    End Property

    ''' <summary>
    ''' Raised only after the properties and dtRecordSeries reflect the chosen row, just before the
    ''' form hides itself; sender and e come straight from the grid view.
    ''' </summary>
    Public Event gridRecordSeries_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Builds the layout that the double-click handler fills. The handler places values by
    ''' position, so the column order here must match the argument order of its Rows.Add call. On an
    ''' exception it logs and returns Nothing.
    ''' </summary>
    Private Function createTableRS() As System.Data.DataTable
        Try
            Dim dtReturnSeries As System.Data.DataTable = New System.Data.DataTable("RCDSERIES")

            'following code is used to create a table structure

            Dim colAr(10) As System.Data.DataColumn

            colAr(0) = New System.Data.DataColumn("SERIESID", System.Type.GetType("System.String"))
            colAr(1) = New System.Data.DataColumn("SERIESPARENTID", System.Type.GetType("System.String"))
            colAr(2) = New System.Data.DataColumn("SERIESTITLE", System.Type.GetType("System.String"))
            colAr(3) = New System.Data.DataColumn("SERIESDESC", System.Type.GetType("System.String"))
            colAr(4) = New System.Data.DataColumn("DURATIONTYPE", System.Type.GetType("System.String"))
            ' Int32, matching the 32-bit source value and the GetRSDuration property.
            colAr(5) = New System.Data.DataColumn("DURATION", System.Type.GetType("System.Int32"))
            colAr(6) = New System.Data.DataColumn("BASEDATEREQUIRED", System.Type.GetType("System.Boolean"))
            colAr(7) = New System.Data.DataColumn("BASEDATELABEL", System.Type.GetType("System.String"))
            colAr(8) = New System.Data.DataColumn("YEARLABEL", System.Type.GetType("System.String"))
            colAr(9) = New System.Data.DataColumn("ALLOWBASEDATECHANGE", System.Type.GetType("System.Boolean"))

            dtReturnSeries.Columns.AddRange(colAr)
            Return dtReturnSeries
        Catch ex As Exception
            WriteLog(ex.ToString())
            If ModMain.show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Function
    Public Sub FillRecordSeries()
        Try
            ModRecordMgmt.arrParam = New ArrayList
            ModRecordMgmt.arrValue = New ArrayList
            ModRecordMgmt.arrParam.Add("SERIESID")
            ModRecordMgmt.arrValue.Add(0)
            ' Fills dsRecSeries under the table name RECORDSERIES, the name every later lookup
            ' uses.
            ModRecordMgmt.objDB.storeProcedureDataset("RTNGETRECORDSERIES", dsRecSeries, ModRecordMgmt.arrParam, ModRecordMgmt.arrValue, "RECORDSERIES", Nothing)
            'To Create Relation to fetch child nodes
            Dim parentCol As DataColumn = dsRecSeries.Tables("RECORDSERIES").Columns("SERIESID")
            Dim ParentColStr As DataColumn = dsRecSeries.Tables("RECORDSERIES").Columns("SERIESPARENTID")
            ' Links each row's SERIESPARENTID to its parent's SERIESID. With the default
            ' constraints, a duplicate SERIESID or a parent ID that matches no loaded series makes
            ' this throw, and the catch then skips binding the grid and creating dtRecordSeries.
            dsRecSeries.Relations.Add("SERIESIDANDPARENT", parentCol, ParentColStr)
            gdRecordSeries.DataSource = dsRecSeries.Tables("RECORDSERIES")
            ' GridColumnsSettings looks columns up by field name, so it runs after the DataSource
            ' assignment has given the view its columns.
            GridColumnsSettings()
            dtRecordSeries = createTableRS()
        Catch ex As Exception
            WriteLog(ex.ToString())
            If ModMain.show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Private Sub GridColumnsSettings()
        Try
            ' Hides the key and base-date fields; title, time, year label and description stay
            ' visible in that order.
            gvRecordSeries.Columns.Item("SERIESID").Visible = False
            gvRecordSeries.Columns.Item("SERIESPARENTID").Visible = False
            gvRecordSeries.Columns.Item("BASEDATEREQUIRED").Visible = False
            gvRecordSeries.Columns.Item("BASEDATELABEL").Visible = False
            gvRecordSeries.Columns.Item("DURATIONTYPE").Visible = False
            gvRecordSeries.Columns.Item("ALLOWBASEDATECHANGE").Visible = False

            gvRecordSeries.Columns.Item("SERIESTITLE").VisibleIndex = 1
            gvRecordSeries.Columns.Item("DURATION").VisibleIndex = 2
            gvRecordSeries.Columns.Item("YEARLABEL").VisibleIndex = 3
            gvRecordSeries.Columns.Item("SERIESDESC").VisibleIndex = 4


            gvRecordSeries.Columns.Item("SERIESTITLE").Caption = "Title"
            gvRecordSeries.Columns.Item("SERIESDESC").Caption = "Description"
            ' The captions cross over: DURATION is headed "Time" and YEARLABEL is headed
            ' "Duration".
            gvRecordSeries.Columns.Item("DURATION").Caption = "Time"
            gvRecordSeries.Columns.Item("YEARLABEL").Caption = "Duration"
        Catch ex As Exception
            WriteLog(ex.ToString())
            If ModMain.show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    Private Sub gvRecordSeries_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvRecordSeries.DoubleClick
        Try
            GetRSId = gvRecordSeries.GetFocusedRowCellValue("SERIESID")
            ' SERIESPARENTID, SERIESDESC and BASEDATELABEL may be DBNull and become an empty
            ' string. The other cells are assigned directly through VB conversion, so a Boolean
            ' True in ALLOWBASEDATECHANGE becomes the text "True".
            GetRSPid = IIf(gvRecordSeries.GetFocusedRowCellValue("SERIESPARENTID") Is DBNull.Value, "", gvRecordSeries.GetFocusedRowCellValue("SERIESPARENTID"))
            GetRSTitle = gvRecordSeries.GetFocusedRowCellValue("SERIESTITLE")
            GetRSDesc = IIf(gvRecordSeries.GetFocusedRowCellValue("SERIESDESC") Is DBNull.Value, "", gvRecordSeries.GetFocusedRowCellValue("SERIESDESC"))
            GetRSDurationType = gvRecordSeries.GetFocusedRowCellValue("DURATIONTYPE")
            GetRSDuration = gvRecordSeries.GetFocusedRowCellValue("DURATION")
            GetRSBasedateRequired = gvRecordSeries.GetFocusedRowCellValue("BASEDATEREQUIRED")
            GetRSBaseDateLabel = IIf(gvRecordSeries.GetFocusedRowCellValue("BASEDATELABEL") Is DBNull.Value, "", gvRecordSeries.GetFocusedRowCellValue("BASEDATELABEL"))
            GetRSYearLabel = gvRecordSeries.GetFocusedRowCellValue("YEARLABEL")
            GetRSAllowBasedate = gvRecordSeries.GetFocusedRowCellValue("ALLOWBASEDATECHANGE")
            ' Finds the full source row by key. With a focused SERIESID of 12 the filter reads
            ' SERIESID= '12', and only the first match is copied.
            Dim drNewSeries() As DataRow = dsRecSeries.Tables("RECORDSERIES").Select("SERIESID= '" & gvRecordSeries.GetFocusedRowCellValue("SERIESID") & "'")
            ' Clearing first keeps dtRecordSeries at a single row, the latest choice.
            dtRecordSeries.Rows.Clear()
            ' Values go in by position, so this order must stay aligned with the columns from
            ' createTableRS.
            dtRecordSeries.Rows.Add(drNewSeries(0)("SERIESID"), drNewSeries(0)("SERIESPARENTID"), drNewSeries(0)("SERIESTITLE"), drNewSeries(0)("SERIESDESC"), drNewSeries(0)("DURATIONTYPE"), drNewSeries(0)("DURATION"), drNewSeries(0)("BASEDATEREQUIRED"), drNewSeries(0)("BASEDATELABEL"), drNewSeries(0)("YEARLABEL"), drNewSeries(0)("ALLOWBASEDATECHANGE"))
            RaiseEvent gridRecordSeries_DoubleClick(sender, e)
            ' Hides rather than closes, so the form and its loaded data stay available for another
            ' pick.
            Me.Visible = False
        Catch ex As Exception
            WriteLog(ex.ToString())
            If ModMain.show_error = True Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub gdRecordSeries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdRecordSeries.Click
    End Sub
End Class
