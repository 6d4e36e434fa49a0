Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer, built with the solution) on a free loopback
''' port with a temp data folder (without SQL Browser answers, so it takes no instance name from
''' other runs), makes the test database with a table, procedures and a scalar function, and stops
''' the stand-in at the end.
''' </summary>
Public Class SqlServerFixture
    Implements IDisposable

    Public Const SaPassword As String = "Test#Pwd123"
    Public Const DBName As String = "DBOPTEST"
    Public ReadOnly Port As Integer
    Public ReadOnly DataDir As String
    Private ReadOnly server As Process
    Private ReadOnly serverLog As New StringBuilder

    Public Sub New()
        DataDir = Path.Combine(Path.GetTempPath(), "dbop_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()

        Dim psi As New ProcessStartInfo("dotnet", String.Format("""{0}"" --port {1} --data ""{2}"" --sa-password {3} --browser-port 0", FindServer(), Port, DataDir, SaPassword))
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
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Private Sub CreateDatabase()
        Using con As New SqlConnection(ConnectionString("master", SaPassword))
            con.Open()
            Run(con, String.Format("CREATE DATABASE {0} ON (NAME={0}, FILENAME='{1}') LOG ON (NAME={0}_log, FILENAME='{2}')",
                                   DBName, Path.Combine(DataDir, DBName & ".mdf"), Path.Combine(DataDir, DBName & "_log.ldf")))
        End Using
        Using con As New SqlConnection(ConnectionString(DBName, SaPassword))
            con.Open()
            Run(con, "CREATE TABLE ITEM (ID INT NOT NULL PRIMARY KEY, NAME VARCHAR(20) NULL, DOC VARBINARY(MAX) NULL, MODDATE DATETIME NULL)")
            Run(con, "CREATE PROCEDURE ADDITEM @ID INT, @NAME VARCHAR(20) AS INSERT INTO ITEM (ID, NAME) VALUES (@ID, @NAME)")
            Run(con, "CREATE PROCEDURE GETITEMS @FROMID INT AS SELECT ID, NAME FROM ITEM WHERE ID >= @FROMID ORDER BY ID; SELECT COUNT(*) AS CNT FROM ITEM WHERE ID >= @FROMID")
            Run(con, "CREATE PROCEDURE ITEMNAME @ID INT, @NAME VARCHAR(20) OUTPUT, @CNT INT OUTPUT AS BEGIN SELECT @NAME = NAME FROM ITEM WHERE ID = @ID; SET @CNT = @CNT + 1; RETURN 7 END")
            Run(con, "CREATE FUNCTION DBO.ITEMPATH (@ID INT, @STATE CHAR(1)) RETURNS VARCHAR(50) AS BEGIN RETURN (SELECT @STATE + '\' + NAME FROM ITEM WHERE ID = @ID) END")
        End Using
    End Sub

    Public Function ConnectionString(ByVal database As String, ByVal password As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;password={2}", Port, database, password)
    End Function

    ''' <summary>What the stand-in wrote, for failure messages.</summary>
    Public ReadOnly Property Log() As String
        Get
            SyncLock serverLog
                Return serverLog.ToString()
            End SyncLock
        End Get
    End Property

    Private Sub KeepLog(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock serverLog
            serverLog.AppendLine(e.Data)
        End SyncLock
    End Sub

    Private Shared Sub Run(ByVal con As SqlConnection, ByVal sql As String)
        Using cmd As New SqlCommand(sql, con)
            cmd.ExecuteNonQuery()
        End Using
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

    ''' <summary>The newest stubs/SqlServer/bin/**/SqlServer.dll, found upwards from the test assembly.</summary>
    Private Shared Function FindServer() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do While dir IsNot Nothing
            Dim bin As String = Path.Combine(dir.FullName, "stubs", "SqlServer", "bin")
            If Directory.Exists(bin) Then
                Dim dlls As String() = Directory.GetFiles(bin, "SqlServer.dll", SearchOption.AllDirectories)
                If dlls.Length > 0 Then Return dlls.OrderByDescending(Function(f) File.GetLastWriteTimeUtc(f)).First()
            End If
            dir = dir.Parent
        Loop
        Throw New FileNotFoundException("stubs/SqlServer is not built")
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
