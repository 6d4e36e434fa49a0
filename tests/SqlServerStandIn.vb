Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

''' <summary>
''' The SQL Server stand-in (stubs/SqlServer) for one test fixture: started on a free loopback port
''' with a new temp data folder, its output kept for failure messages, stopped (and the folder
''' removed) by Dispose. The base of the Visual Basic test projects' database fixtures; their
''' commands run as sa on the database they name.
''' </summary>
Public Class SqlServerStandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly DataDir As String
    Private ReadOnly saLoginPassword As String
    Private ReadOnly database As String
    Private ReadOnly server As Process
    Private ReadOnly standInLog As New StringBuilder

    ''' <param name="browser">False: no SQL Browser answers (--browser-port 0), so no instance name is taken from other runs.</param>
    Protected Sub New(ByVal folderPrefix As String, ByVal saPassword As String, ByVal database As String, ByVal browser As Boolean)
        DataDir = Path.Combine(Path.GetTempPath(), folderPrefix & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)
        saLoginPassword = saPassword
        Me.database = database
        Port = FreePort()
        Dim psi As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}"" --sa-password {3}{4}",
                                                   FindUp(Path.Combine("stubs", "SqlServer", "bin"), "SqlServer.dll"), Port, DataDir, saPassword, If(browser, "", " --browser-port 0")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        server = New Process With {.StartInfo = psi}
        AddHandler server.OutputDataReceived, AddressOf KeepLog
        AddHandler server.ErrorDataReceived, AddressOf KeepLog
        server.Start()
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        Try
            WaitForPort()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>A loopback port nothing listens on now.</summary>
    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Function ConnectionString(ByVal database As String, ByVal login As String, ByVal password As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID={2};password={3}", Port, database, login, password)
    End Function

    ''' <summary>A script's batches (split on GO lines), run in order on the connection.</summary>
    Protected Shared Sub RunScript(ByVal con As SqlConnection, ByVal script As String)
        For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            If batch.Trim() = "" Then Continue For
            Using cmd As New SqlCommand(batch, con)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>SQL with @P0, @P1 ... taken from values, run on the fixture's database.</summary>
    Private Function NewCommand(ByVal sql As String, ByVal values() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, New SqlConnection(ConnectionString(database, "sa", saLoginPassword)))
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@P" & i, values(i))
        Next
        cmd.Connection.Open()
        Return cmd
    End Function

    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Using cmd As SqlCommand = NewCommand(sql, values), con As SqlConnection = cmd.Connection
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Using cmd As SqlCommand = NewCommand(sql, values), con As SqlConnection = cmd.Connection
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function Table(ByVal sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Using cmd As SqlCommand = NewCommand(sql, values), con As SqlConnection = cmd.Connection, da As New SqlDataAdapter(cmd)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>A value of an HKLM key as Mono's registry folder holds it now (Mono keeps a key's values from when this process first opened it).</summary>
    Protected Shared Function ValueInRegistryFolder(ByVal registryDir As String, ByVal keyPath As String, ByVal name As String) As String
        Dim values As String = Path.Combine(registryDir, "LocalMachine", keyPath.ToLowerInvariant().Replace("\", "/"), "values.xml")
        If Not File.Exists(values) Then Return Nothing
        Dim doc As New Xml.XmlDocument
        ' A program may be writing the file out just now (Mono rewrites it in place): read it again.
        For tries As Integer = 1 To 20
            Try
                doc.Load(values)
                Exit For
            Catch ex As Xml.XmlException When tries < 20
                Threading.Thread.Sleep(100)
            End Try
        Next
        For Each value As Xml.XmlElement In doc.SelectNodes("/values/value")
            If value.GetAttribute("name") = name Then Return value.InnerText
        Next
        Return Nothing
    End Function

    ''' <summary>What the stand-in wrote, for failure messages.</summary>
    Public ReadOnly Property Log() As String
        Get
            SyncLock standInLog
                Return standInLog.ToString()
            End SyncLock
        End Get
    End Property

    Private Sub KeepLog(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock standInLog
            standInLog.AppendLine(e.Data)
        End SyncLock
    End Sub

    Private Sub WaitForPort()
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        Do
            If server.HasExited Then Throw New InvalidOperationException("The SQL Server stand-in exited: " & Log)
            Try
                Using client As New TcpClient()
                    client.Connect(IPAddress.Loopback, Port)
                    Return
                End Using
            Catch ex As SocketException
                If DateTime.Now > until Then Throw New TimeoutException("The SQL Server stand-in did not listen: " & Log)
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    ''' <summary>A file under a folder found upwards from the test assembly (the repository root).</summary>
    Public Shared Function FindUp(ByVal folder As String, ByVal fileName As String) As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do While dir IsNot Nothing
            Dim candidate As String = Path.Combine(dir.FullName, folder)
            If Directory.Exists(candidate) Then
                For Each found As String In Directory.GetFiles(candidate, fileName, SearchOption.AllDirectories)
                    Return found
                Next
            End If
            dir = dir.Parent
        Loop
        Throw New FileNotFoundException(folder & "/" & fileName & " not found")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(10000)
        Catch ex As InvalidOperationException
        End Try
        SqlConnection.ClearAllPools()
        Try
            Directory.Delete(DataDir, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
