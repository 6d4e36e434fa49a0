Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Data.SqlClient
Imports Microsoft.Win32

''' <summary>
''' The services' database for the tests: HKLM moved to a registry folder of this test run, the SQL
''' Server stand-in (stubs/SqlServer) started on a free loopback port with a temp data folder, the
''' repository database DVSB made from 003's schema scripts with the DVSBSA login, and the registry
''' values the services read pointed at it. Shared by the 001, 002 and 008 tests.
''' </summary>
Public Class SuiteDatabase
    Implements IDisposable

    Public Const SaPassword As String = "Test#Sa123"
    Public Const DVSBSAPassword As String = "Test#Dvsbsa123"
    Public Const DBName As String = "DVSB"
    Public Const ServerKey As String = "Software\Melranex\DVSB\Server"
    Public ReadOnly Port As Integer
    Public ReadOnly DataDir As String
    ''' <summary>
    ''' HKLM of this test assembly alone, so that test assemblies run side by side keep their own
    ''' values. Mono reads MONO_REGISTRY_PATH once, when HKLM is first opened; the programs the
    ''' tests start inherit it.
    ''' </summary>
    Public Shared ReadOnly RegistryDir As String = Path.Combine(Path.GetTempPath(), "svcreg_" & Guid.NewGuid().ToString("N"))

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", RegistryDir)
        Environment.SetEnvironmentVariable("MONO_SERVICES_PATH", Path.Combine(RegistryDir, "services"))
        If Environment.GetEnvironmentVariable("MONO_IOMAP") Is Nothing Then Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
    End Sub
    Private ReadOnly server As Process
    Private ReadOnly standInLog As New StringBuilder

    Public Sub New()
        DataDir = Path.Combine(Path.GetTempPath(), "svcdb_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Melranex")

        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim psi As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}"" --sa-password {3}", FindUp(Path.Combine("stubs", "SqlServer", "bin"), "SqlServer.dll"), Port, DataDir, SaPassword))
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
            CreateDatabase()
            SetRegistry()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>The scripts 003's setup runs on a new instance, in its order, with its replacements.</summary>
    Private Sub CreateDatabase()
        Dim scripts As String = FindUp(Path.Combine("003_ServerApplication", "src", "Scripts"), "DVSBDATABASE.sql")
        scripts = Path.GetDirectoryName(scripts)
        Using con As New SqlConnection(ConnectionString("master", "sa", SaPassword))
            con.Open()
            RunScript(con, File.ReadAllText(Path.Combine(scripts, "DVSBDATABASE.sql")).Replace("C:\DVSB Data\DB", DataDir).Replace("C:\DVSB Data", DataDir))
            RunScript(con, File.ReadAllText(Path.Combine(scripts, "CREATEMELRANEXLOGIN.sql")).Replace("DVSBSA_8uSr@CLd8", DVSBSAPassword))
        End Using
        Using con As New SqlConnection(ConnectionString(DBName, "sa", SaPassword))
            con.Open()
            For Each name As String In {"DVSBTABLE.sql", "DVSBFUN.sql", "DVSBPROC.sql"}
                RunScript(con, File.ReadAllText(Path.Combine(scripts, name)))
            Next
        End Using
    End Sub

    Private Shared Sub RunScript(ByVal con As SqlConnection, ByVal script As String)
        For Each batch As String In Text.RegularExpressions.Regex.Split(script, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
            If batch.Trim() = "" Then Continue For
            Using cmd As New SqlCommand(batch, con)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>What 003's setup leaves in HKLM for the services, pointed at this stand-in.</summary>
    Private Sub SetRegistry()
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServerKey)
        key.SetValue("version", "5.7.1025")
        key.SetValue("LNCULTURE", "en-US")
        key.SetValue("SQLInstanceName", "127.0.0.1," & Port)
        key.SetValue("DBName", DBName)
        key.SetValue("DBUser", "DVSBSA")
        key.SetValue("DocsLocation", DataDir)
        key.SetValue("DVSBSa", DVCommon.ModMain.Encrypt(DVSBSAPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
        key.Close()
    End Sub

    Public Function ConnectionString(ByVal database As String, ByVal login As String, ByVal password As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID={2};password={3}", Port, database, login, password)
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Using con As New SqlConnection(ConnectionString(DBName, "sa", SaPassword)), cmd As New SqlCommand(sql, con)
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Using con As New SqlConnection(ConnectionString(DBName, "sa", SaPassword)), cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@P" & i, values(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Table(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sql, ConnectionString(DBName, "sa", SaPassword))
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>Closing the key writes it out, so programs started after this see the value.</summary>
    Public Shared Sub SetValue(ByVal name As String, ByVal value As Object)
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServerKey)
        key.SetValue(name, value)
        key.Close()
    End Sub

    ''' <summary>
    ''' A value as the registry folder holds it now: Mono keeps a key's values from when this
    ''' process first opened it, so values the programs write are read from Mono's file.
    ''' </summary>
    Public Shared Function GetValue(ByVal name As String) As String
        Dim values As String = Path.Combine(RegistryDir, "LocalMachine", ServerKey.ToLowerInvariant().Replace("\", "/"), "values.xml")
        If Not File.Exists(values) Then Return Nothing
        Dim doc As New Xml.XmlDocument
        doc.Load(values)
        For Each value As Xml.XmlElement In doc.SelectNodes("/values/value")
            If value.GetAttribute("name") = name Then Return value.InnerText
        Next
        Return Nothing
    End Function

    ''' <summary>The server log the parts write through DVCommon.WriteLogServer.</summary>
    Public Shared Function ServerLog() As String
        Dim logFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Melranex/DVServer_Log.log"
        If Not File.Exists(logFile) Then Return ""
        Using reader As New StreamReader(New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete))
            Return reader.ReadToEnd()
        End Using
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
