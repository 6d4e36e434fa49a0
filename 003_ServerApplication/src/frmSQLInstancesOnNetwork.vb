Imports System.Management
Imports System.Net
Imports System.Net.Sockets
Imports DVCommon.ModMain

''' <summary>
''' Lists the SQL Server instances that can be found: the instances registered as services on this
''' computer (MSSQL$NAME, MSSQLSERVER) and those the SQL Browser on this computer (UDP 1434)
''' answers for. The caller reads the first column of the focused row of gvinstances after OK.
''' </summary>
Public Class frmSQLInstancesOnNetwork

    Private Sub frmSQLInstancesOnNetwork_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            FillInstances()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub FillInstances()
        Me.Cursor = Cursors.WaitCursor
        Dim dt As New DataTable("INSTANCES")
        dt.Columns.Add("INSTANCENAME", GetType(String))
        dt.Columns.Add("VERSION", GetType(String))
        Dim strHost As String = Dns.GetHostName().Trim
        ' This machine's instances are named through "localhost": Mono resolves the host's own name to its
        ' network address, which a SQL Server on loopback does not listen on.
        Dim strLocal As String = "localhost"
        Try
            Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_Service")
                For Each mo As ManagementObject In searcher.Get()
                    Dim strName As String = CStr(mo("Name"))
                    If strName Is Nothing Then Continue For
                    If strName.StartsWith("MSSQL$", StringComparison.OrdinalIgnoreCase) Then
                        AddInstance(dt, strLocal & "\" & strName.Substring(6), "")
                    ElseIf strName.Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase) Then
                        AddInstance(dt, strLocal, "")
                    End If
                Next
            End Using
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
        Try
            ' SQL Browser: request 0x03 (CLNT_UCAST_EX) answered by 0x05, length, then
            ' "ServerName;S;InstanceName;I;IsClustered;No;Version;V;tcp;P;;" for each instance.
            Using udp As New UdpClient()
                udp.Client.ReceiveTimeout = 1000
                udp.Send(New Byte() {3}, 1, New IPEndPoint(IPAddress.Loopback, 1434))
                Dim ep As New IPEndPoint(IPAddress.Any, 0)
                Dim resp() As Byte = udp.Receive(ep)
                If resp.Length > 3 AndAlso resp(0) = 5 Then
                    Dim strText As String = System.Text.Encoding.ASCII.GetString(resp, 3, resp.Length - 3)
                    For Each entry As String In strText.Split(New String() {";;"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim f() As String = entry.Split(";"c)
                        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To f.Length - 2 Step 2
                            values(f(i)) = f(i + 1)
                        Next
                        If values.ContainsKey("ServerName") AndAlso values.ContainsKey("InstanceName") Then
                            Dim strServer As String = values("ServerName")
                            If strServer.Equals(strHost, StringComparison.OrdinalIgnoreCase) Then strServer = strLocal
                            AddInstance(dt, If(values("InstanceName").Equals("MSSQLSERVER", StringComparison.OrdinalIgnoreCase), strServer, strServer & "\" & values("InstanceName")),
                                        If(values.ContainsKey("Version"), values("Version"), ""))
                        End If
                    Next
                End If
            End Using
        Catch ex As SocketException
            ' No SQL Browser answered.
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
        dt.DefaultView.Sort = "INSTANCENAME"
        gdinstances.DataSource = dt.DefaultView
        Me.Cursor = Cursors.Default
    End Sub

    Private Shared Sub AddInstance(ByVal dt As DataTable, ByVal strName As String, ByVal strVersion As String)
        For Each dr As DataRow In dt.Rows
            If String.Equals(CStr(dr("INSTANCENAME")), strName, StringComparison.OrdinalIgnoreCase) Then
                If strVersion <> "" Then dr("VERSION") = strVersion
                Exit Sub
            End If
        Next
        dt.Rows.Add(strName, strVersion)
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        Try
            FillInstances()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If gvinstances.FocusedRowHandle < 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("SE10"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub gvinstances_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvinstances.DoubleClick
        If gvinstances.FocusedRowHandle >= 0 Then Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
