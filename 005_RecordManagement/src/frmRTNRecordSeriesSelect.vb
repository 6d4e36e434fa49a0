' Lets the user choose record series from a tree, either the one focused series or any number of
' checked ones. Load_RecordSeries calls the stored procedure with a key chosen by the
' constructor's mode, adds an extra row with no parent, binds the tree and arranges its columns.
' Checking a node cascades its state to every descendant. On OK, single-choice mode stores the
' focused SERIESID in getSeriesID. Check mode instead walks the tree and gathers the checked
' series into a two-column table exposed through getCollRecordSeries, keeping the dialog open if
' that walk failed.
Imports DVCommon

Public Class frmRTNRecordSeriesSelect
    ''' <summary>
    ''' The mode decides the SERIESID sent to the procedure: All sends 0 and BasedOnProfile sends
    ''' -1.
    ''' </summary>
    Public Enum LoadSeriesType
        All
        BasedOnProfile
    End Enum
    ''' <summary>
    ''' After an OK in check mode this is the same DataTable instance as dtRecSeries, so its rows
    ''' are replaced by the next OK on the same form.
    ''' </summary>
    Public Property getCollRecordSeries() As DataTable
        Get
            Return _getCollRecordSeries
        End Get
        Set(ByVal value As DataTable)
            _getCollRecordSeries = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True; it is read when the form loads, to turn on check boxes, and again on OK,
    ''' so it must be set before the form is shown.
    ''' </summary>
    Public Property SetCheckMark() As Boolean
        Get
            Return _SetCheckMark
        End Get
        Set(ByVal value As Boolean)
            _SetCheckMark = value
        End Set
    End Property


    Public Property getSeriesID() As String
        Get
            Return _getSeriesID
        End Get
        Set(ByVal value As String)
            _getSeriesID = value
        End Set
    End Property

    Private _getCollRecordSeries As DataTable

    Dim dsRecSeries As New DataSet
    Dim dtRecSeries As New DataTable

    Private _SetCheckMark As Boolean = True
    Private _getSeriesID As String
    ''' <summary>
    ''' Set by CheckNode when any level of the walk throws; cmdOk_Click resets it before each walk.
    ''' </summary>
    Private checkWalkFailed As Boolean

    Private seriesSelectionMode As LoadSeriesType = LoadSeriesType.All
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Apart from storing the mode, this matches the default constructor, which keeps the mode All.
    ''' </summary>
    Public Sub New(ByVal mode As LoadSeriesType)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        seriesSelectionMode = mode

    End Sub

    Private Sub frmRTNRecordSeriesSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Load_RecordSeries()
    End Sub
    Private Sub Load_RecordSeries()
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("SERIESID")
            If seriesSelectionMode = LoadSeriesType.All Then
                arrValue.Add(0)
            ElseIf seriesSelectionMode = LoadSeriesType.BasedOnProfile Then
                arrValue.Add(-1)
            End If
            objDB.storeProcedureDataset("RTNGETRECORDSERIES", dsRecSeries, arrParam, arrValue, Nothing, Nothing)
            Dim newRow As DataRow
            ' The extra row's SERIESID and title come from resources, and its DBNull parent places
            ' it at the top level of the tree.
            newRow = dsRecSeries.Tables(0).NewRow()

            newRow("SERIESID") = My.Resources.Record_Series_DV
            newRow("SERIESPARENTID") = DBNull.Value
            newRow("SERIESTITLE") = My.Resources.Record_Series_ALL

            ' add the row to the datatable
            dsRecSeries.Tables(0).Rows.Add(newRow)

            ' The parent and key fields are set before binding so the tree nests rows by
            ' SERIESPARENTID.
            trvRecordSeries.ParentFieldName = "SERIESPARENTID"
            trvRecordSeries.KeyFieldName = "SERIESID"
            trvRecordSeries.DataSource = dsRecSeries.Tables(0)

            trvRecordSeries.Columns("SERIESTITLE").Caption = My.Resources.Col_RecSerTitle_Cap
            trvRecordSeries.Columns("SERIESDESC").Caption = My.Resources.Col_Desc_Cap
            trvRecordSeries.Columns("YEARLABEL").Caption = My.Resources.Col_Duration_Cap

            trvRecordSeries.Columns("DURATION").Visible = False
            trvRecordSeries.Columns("BASEDATEREQUIRED").Visible = False
            trvRecordSeries.Columns("BASEDATELABEL").Visible = False
            trvRecordSeries.Columns("ALLOWBASEDATECHANGE").Visible = False
            trvRecordSeries.Columns("SERIESDESC").Visible = False
            trvRecordSeries.Columns("DURATIONTYPE").Visible = False
            ' Any of these columns missing from the returned table throws here, and the rest of
            ' the setup, including the check boxes and result columns, is skipped.
            trvRecordSeries.Columns("SERIESDEPENDSON").Visible = False
            trvRecordSeries.Columns("SERIESDEPENDSONTYPE").Visible = False
            trvRecordSeries.Columns("PROFILEID").Visible = False
            trvRecordSeries.Columns("PROPERTYID").Visible = False

            trvRecordSeries.Columns("YEARLABEL").Width = 40
            trvRecordSeries.Columns("SERIESTITLE").VisibleIndex = 0
            trvRecordSeries.Columns("YEARLABEL").VisibleIndex = 1
            trvRecordSeries.Columns("SERIESDESC").VisibleIndex = 2

            trvRecordSeries.Columns("SERIESTITLE").OptionsColumn.AllowMove = False
            trvRecordSeries.Columns("SERIESDESC").OptionsColumn.AllowMove = False
            trvRecordSeries.Columns("YEARLABEL").OptionsColumn.AllowMove = False


            ' Check boxes are only ever turned on here, never off.
            If SetCheckMark Then trvRecordSeries.OptionsView.ShowCheckBoxes = True

            ' The result table's RECID and RECNAME columns are filled from SERIESID and
            ' SERIESTITLE by CheckNode.
            dtRecSeries.Columns.Add(New DataColumn("RECID", Type.GetType("System.String")))
            dtRecSeries.Columns.Add(New DataColumn("RECNAME", Type.GetType("System.String")))
            arrValue = Nothing
            arrValue = Nothing
            ' Disposing the DataSet does not empty its tables, so the tree keeps its bound data.
            dsRecSeries.Dispose()

        Catch ex As Exception

            WriteLog(ex.ToString)
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try


    End Sub

    Private Sub trvRecordSeries_AfterCheckNode(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles trvRecordSeries.AfterCheckNode
        Try
            SetCheckedChildNodes(e.Node, e.Node.CheckState)
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub SetCheckedChildNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal check As CheckState)
        Try
            ' Depth-first recursion: each child takes the state and passes it on to its own
            ' children, so checking a node with grandchildren checks all of them.
            For i As Integer = 0 To node.Nodes.Count - 1
                node.Nodes(i).CheckState = check
                SetCheckedChildNodes(node.Nodes(i), check)
            Next
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try

            If Not SetCheckMark Then
                ' With no focused node this throws, the error is logged and the dialog stays open.
                getSeriesID = trvRecordSeries.FocusedNode("SERIESID")
            Else
                dtRecSeries.Clear()
                checkWalkFailed = False
                ' The walk starts at the children of the first top-level node, so neither that
                ' node nor any other top-level node is examined.
                CheckNode(trvRecordSeries.Nodes.FirstNode)
                ' Leaving before DialogResult is set keeps the form open and getCollRecordSeries
                ' unchanged.
                If checkWalkFailed Then Exit Sub
                getCollRecordSeries = dtRecSeries
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub CheckNode(ByVal parNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Try
            Dim objnode As DevExpress.XtraTreeList.Nodes.TreeListNode
            For Each objnode In parNode.Nodes
                ' A node with no child collection ends the loop, so its later siblings are
                ' skipped.
                If objnode.Nodes Is Nothing Then Exit For
                If objnode.CheckState = CheckState.Checked Then
                    Dim newRow As DataRow
                    newRow = dtRecSeries.NewRow()
                    newRow("RECID") = objnode("SERIESID")
                    newRow("RECNAME") = objnode("SERIESTITLE")
                    dtRecSeries.Rows.Add(newRow)
                End If
                ' Recursing after the node is recorded lists a parent before its checked
                ' descendants.
                CheckNode(objnode)
            Next

        Catch ex As Exception
            ' The flag is set at whichever depth failed; the outer levels keep iterating, but
            ' cmdOk_Click then rejects the whole result.
            checkWalkFailed = True
            WriteLog(ex.ToString)
            If show_error Then
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    End Sub
End Class
