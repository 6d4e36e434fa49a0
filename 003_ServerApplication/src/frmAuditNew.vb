Imports DVCommon.ModMain

''' <summary>
''' Shows the audit trail (AUDITEVENT) for a date range (Date.MinValue = open), the user names and
''' event ids chosen on the audit page (empty = all) and a folder or file id ("" = the whole repository).
''' </summary>
Public Class frmAuditNew
    Private dtFrom, dtTo As DateTime
    Private arrUsers, arrEvents As ArrayList
    Private strFolderId As String

    Public Sub New(ByVal fromDate As DateTime, ByVal toDate As DateTime, ByVal userNames As ArrayList, ByVal eventIds As ArrayList, ByVal folderId As String)
        InitializeComponent()
        dtFrom = fromDate
        dtTo = toDate
        arrUsers = userNames
        arrEvents = eventIds
        strFolderId = folderId
    End Sub

    ''' <summary>
    ''' The event text recorded for an event id as the audit page numbers them: ids 2 to 23 are the
    ''' events 1 to 22, id 24 is the OCR event and ids 124 to 135 are the share-link events 23 to 34.
    ''' </summary>
    Private Shared Function EventName(ByVal id As Integer) As String
        Dim item As Integer
        If id >= 2 AndAlso id <= 23 Then
            item = id - 1
        ElseIf id = 24 Then
            item = 35
        ElseIf id >= 124 AndAlso id <= 135 Then
            item = id - 101
        Else
            Return Nothing
        End If
        Return My.Resources.ResourceManager.GetString("frmAudit_Events_Items" & item, My.Resources.Culture)
    End Function

    Private Sub frmAuditNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            Dim sql As New System.Text.StringBuilder("SELECT EVENTTIME,USERNAME,EVENT,FILEPATH,REMARKS FROM AUDITEVENT WHERE 1=1")
            Dim arrP As New ArrayList, arrV As New ArrayList
            If dtFrom <> Date.MinValue Then
                sql.Append(" AND EVENTTIME >= @FROMDATE")
                arrP.Add("FROMDATE") : arrV.Add(dtFrom.Date)
            End If
            If dtTo <> Date.MinValue Then
                ' The to date is included up to its last moment.
                sql.Append(" AND EVENTTIME < @TODATE")
                arrP.Add("TODATE") : arrV.Add(dtTo.Date.AddDays(1))
            End If
            If arrUsers IsNot Nothing AndAlso arrUsers.Count > 0 Then
                Dim names As New List(Of String)
                For i As Integer = 0 To arrUsers.Count - 1
                    names.Add("@U" & i)
                    arrP.Add("U" & i) : arrV.Add(CStr(arrUsers(i)))
                Next
                sql.Append(" AND USERNAME IN (" & String.Join(",", names.ToArray) & ")")
            End If
            If arrEvents IsNot Nothing AndAlso arrEvents.Count > 0 Then
                Dim names As New List(Of String)
                For i As Integer = 0 To arrEvents.Count - 1
                    Dim strEvent As String = EventName(CInt(arrEvents(i)))
                    If strEvent Is Nothing Then Continue For
                    names.Add("@E" & i)
                    arrP.Add("E" & i) : arrV.Add(strEvent)
                Next
                If names.Count = 0 Then names.Add("NULL")
                sql.Append(" AND EVENT IN (" & String.Join(",", names.ToArray) & ")")
            End If
            If strFolderId <> "" Then
                ' The folder itself and everything recorded below its path.
                Dim strPath As String = CStr(objDB.cmdExecuteScalar("SELECT dbo.NAMEPATH(@FOLDERID,'X')", False, New ArrayList From {"FOLDERID"}, New ArrayList From {strFolderId}))
                sql.Append(" AND (FILEFOLDERID = @FOLDERID OR LEFT(FILEPATH, LEN(@FOLDERPATH)) = @FOLDERPATH)")
                arrP.Add("FOLDERID") : arrV.Add(strFolderId)
                arrP.Add("FOLDERPATH") : arrV.Add(strPath & "\")
            End If
            sql.Append(" ORDER BY EVENTTIME DESC")

            Dim dt As DataTable = objDB.cmdDataTable(sql.ToString, arrP, arrV)
            gdAudit.DataSource = dt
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
