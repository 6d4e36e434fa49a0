Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The retention module's database: the SQL Server stand-in on a free loopback port with a temp
''' data folder, database DVSB made from 003's scripts (split on GO lines), and the machine registry
''' (a temp MONO_REGISTRY_PATH) holding what 003 leaves for 005's server mode.
''' </summary>
Public Class RtnDatabase
    Implements IDisposable

    Public Const SaPassword As String = "Rtn#Sa12345"
    Public Const DvsbsaPassword As String = "Rtn#Dvsbsa123"
    Public ReadOnly Port As Integer
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "rtndb_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly server As Process
    Private ReadOnly output As New Text.StringBuilder

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "rtnreg_" & Guid.NewGuid().ToString("N")))
        If Environment.GetEnvironmentVariable("MONO_IOMAP") Is Nothing Then Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
    End Sub

    Public Sub New()
        Directory.CreateDirectory(dataDir)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim dll As String = Repo("stubs/SqlServer/bin/Debug/SqlServer.dll")
        If Not File.Exists(dll) Then dll = Directory.GetFiles(Repo("stubs/SqlServer/bin"), "SqlServer.dll", SearchOption.AllDirectories)(0)
        server = New Process With {.StartInfo = New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}"" --sa-password {3}", dll, Port, dataDir, SaPassword)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}}
        AddHandler server.OutputDataReceived, Sub(s, e) SyncLockAppend(e.Data)
        AddHandler server.ErrorDataReceived, Sub(s, e) SyncLockAppend(e.Data)
        server.Start()
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        Try
            WaitListening()
            Dim scripts As String = Repo("003_ServerApplication/src/Scripts")
            RunScripts("master", File.ReadAllText(Path.Combine(scripts, "DVSBDATABASE.sql")).Replace("C:\DVSB Data\DB", dataDir).Replace("C:\DVSB Data", dataDir))
            RunScripts("master", File.ReadAllText(Path.Combine(scripts, "CREATEMELRANEXLOGIN.sql")).Replace("DVSBSA_8uSr@CLd8", DvsbsaPassword))
            For Each name As String In {"DVSBTABLE.sql", "DVSBFUN.sql", "DVSBPROC.sql"}
                RunScripts("DVSB", File.ReadAllText(Path.Combine(scripts, name)))
            Next
        Catch
            Dispose()
            Throw
        End Try
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melranex"))
        Registry.CurrentUser.CreateSubKey("Software\Melranex\DVSB").SetValue("version", "5.7.1025")
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
        key.SetValue("SQLInstanceName", "127.0.0.1," & Port)
        key.SetValue("DBName", "DVSB")
        key.SetValue("DVSBSa", DVCommon.ModMain.Encrypt(DvsbsaPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
        key.Close()
    End Sub

    Private Sub SyncLockAppend(ByVal line As String)
        SyncLock output
            output.AppendLine(line)
        End SyncLock
    End Sub

    Public Shared Function Repo(ByVal relative As String) As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(dir.FullName, "Enterprise.sln"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, relative)
    End Function

    Private Sub WaitListening()
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        Do
            If server.HasExited Then Throw New InvalidOperationException("SQL Server stand-in exited: " & output.ToString())
            Try
                Using c As New TcpClient()
                    c.Connect(IPAddress.Loopback, Port)
                    Return
                End Using
            Catch ex As SocketException
                If DateTime.Now > until Then Throw New TimeoutException(output.ToString())
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Private Sub RunScripts(ByVal database As String, ByVal script As String)
        Using con As New SqlConnection(ConnectionString(database))
            con.Open()
            For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim() <> "" Then
                    Using cmd As New SqlCommand(batch, con)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Next
        End Using
    End Sub

    Public Function ConnectionString(Optional ByVal database As String = "DVSB") As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;password={2}", Port, database, SaPassword)
    End Function

    ''' <summary>Runs SQL with @P0, @P1 ... taken from values.</summary>
    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Using con As New SqlConnection(ConnectionString()), cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@P" & i, values(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Using con As New SqlConnection(ConnectionString()), cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@P" & i, values(i))
            Next
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function Table(ByVal sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Using con As New SqlConnection(ConnectionString()), da As New SqlDataAdapter(sql, con)
            For i As Integer = 0 To values.Length - 1
                da.SelectCommand.Parameters.AddWithValue("@P" & i, values(i))
            Next
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>The end of the client log the module writes through DVCommon.WriteLog.</summary>
    Public Shared Function ClientLog(Optional ByVal chars As Integer = 3000) As String
        Dim f As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melranex", "DVClient_Log.log")
        If Not File.Exists(f) Then Return ""
        Dim text As String = File.ReadAllText(f)
        Return text.Substring(Math.Max(0, text.Length - chars))
    End Function

    Public ReadOnly Property Log As String
        Get
            SyncLock output
                Return output.ToString()
            End SyncLock
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(10000)
        Catch ex As InvalidOperationException
        End Try
        SqlConnection.ClearAllPools()
        Try
            Directory.Delete(dataDir, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
