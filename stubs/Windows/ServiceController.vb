' Stands in for System.ServiceProcess.ServiceController (the Windows Service Control Manager client),
' which throws NotImplementedException under Mono. This file is compiled into each VB part that uses
' ServiceController; a type in source wins over the same name in the referenced System.ServiceProcess.dll,
' so New ServiceController(...), ServiceProcess.ServiceController and System.ServiceProcess.ServiceController
' in the parts all bind here. ServiceBase and ServiceControllerStatus stay the framework's.
'
' Services are kept in a folder (see ServiceRegistry.Root), one sub-folder per service holding service.conf
' (Key=Value lines, written by the InstallUtil.exe stand-in), the lock file and a log:
'   Name, DisplayName, Description, StartName, StartMode (Auto|Manual|Disabled), DesktopInteract,
'   Program = the service exe, run under mono-service, or
'   Command = a plain program line (the SQL Server stand-in), with Port = its TCP port,
'   Aliases = further names that reach this service, separated by ";" (e.g. SQLBrowser).
' A service is Running while the pid in its lock file is alive (or, with Port set, while a process listens on that port).
Option Strict Off

Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Threading

Namespace Global.System.ServiceProcess

    Public Class ServiceController
        Implements IDisposable

        Private ReadOnly m_name As String

        Public Sub New(ByVal name As String)
            m_name = name
        End Sub

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Return ServiceRegistry.GetStatus(Find())
            End Get
        End Property

        ' Status is read live from the process, so there is nothing cached to drop.
        Public Sub Refresh()
        End Sub

        Public Sub Start()
            Dim svc = Find()
            Select Case ServiceRegistry.GetStatus(svc)
                Case ServiceControllerStatus.Running, ServiceControllerStatus.StartPending
                    Throw New InvalidOperationException("Cannot start service " & m_name & " on computer '.'. An instance of the service is already running.")
            End Select
            If String.Equals(svc("StartMode"), "Disabled", StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("Cannot start service " & m_name & " on computer '.'. The service cannot be started, either because it is disabled or because it has no enabled devices associated with it.")
            End If
            ServiceRegistry.Launch(svc)
        End Sub

        Public Sub [Stop]()
            Dim svc = Find()
            Dim pid = ServiceRegistry.RunningPid(svc)
            If pid <= 0 Then
                Throw New InvalidOperationException("Cannot stop " & m_name & " service on computer '.'. The service has not been started.")
            End If
            File.Delete(Path.Combine(svc("Folder"), "start.pending"))
            File.WriteAllText(Path.Combine(svc("Folder"), "stop.pending"), pid.ToString())
            ServiceRegistry.kill(pid, 15)
            ' The sessions a stopped SQL Server served are gone. Windows' SqlClient finds such a pooled session dead
            ' before it hands it out again; Mono's does not, so this process's pools are emptied here.
            If svc("Port") <> "" Then Data.SqlClient.SqlConnection.ClearAllPools()
        End Sub

        Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus)
            WaitForStatus(desiredStatus, TimeSpan.MaxValue)
        End Sub

        Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus, ByVal timeout As TimeSpan)
            Dim started = DateTime.UtcNow
            While Status <> desiredStatus
                If timeout <> TimeSpan.MaxValue AndAlso DateTime.UtcNow - started > timeout Then
                    Throw New TimeoutException("Time out has expired and the operation has not been completed.")
                End If
                Thread.Sleep(250)
            End While
        End Sub

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Private Function Find() As Dictionary(Of String, String)
            Dim svc = ServiceRegistry.Find(m_name)
            If svc Is Nothing Then
                Throw New InvalidOperationException("Service " & m_name & " was not found on computer '.'.",
                                                    New ComponentModel.Win32Exception(1060, "The specified service does not exist as an installed service"))
            End If
            Return svc
        End Function
    End Class

    ''' <summary>The folder of registered services shared by ServiceController, InstallUtil.exe and the WMI stand-in.</summary>
    Friend NotInheritable Class ServiceRegistry

        Friend Declare Function kill Lib "libc" (ByVal pid As Integer, ByVal sig As Integer) As Integer

        ''' <summary>$MONO_SERVICES_PATH, else $MONO_REGISTRY_PATH/services, else /var/lib/mono/services.</summary>
        Friend Shared Function Root() As String
            Dim dir = Environment.GetEnvironmentVariable("MONO_SERVICES_PATH")
            If String.IsNullOrEmpty(dir) Then
                Dim reg = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")
                dir = If(String.IsNullOrEmpty(reg), "/var/lib/mono/services", Path.Combine(reg, "services"))
            End If
            Return dir
        End Function

        ''' <summary>The service whose name, display name or alias is name (case-insensitive), or Nothing.</summary>
        Friend Shared Function Find(ByVal name As String) As Dictionary(Of String, String)
            If String.IsNullOrEmpty(name) OrElse Not Directory.Exists(Root()) Then Return Nothing
            For Each folder In Directory.GetDirectories(Root())
                Dim svc = Read(folder)
                If svc Is Nothing Then Continue For
                If String.Equals(svc("Name"), name, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(svc("DisplayName"), name, StringComparison.OrdinalIgnoreCase) Then Return svc
                For Each aliasName In svc("Aliases").Split(";"c)
                    If String.Equals(aliasName.Trim(), name, StringComparison.OrdinalIgnoreCase) Then Return svc
                Next
            Next
            Return Nothing
        End Function

        Friend Shared Function Read(ByVal dir As String) As Dictionary(Of String, String)
            Dim conf = Path.Combine(dir, "service.conf")
            If Not File.Exists(conf) Then Return Nothing
            Dim svc As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each key In New String() {"Name", "DisplayName", "Description", "StartName", "StartMode", "DesktopInteract", "Program", "Command", "Port", "Aliases"}
                svc(key) = ""
            Next
            For Each line In File.ReadAllLines(conf)
                Dim eq = line.IndexOf("="c)
                If eq > 0 Then svc(line.Substring(0, eq).Trim()) = line.Substring(eq + 1).Trim()
            Next
            If svc("Name") = "" Then svc("Name") = Path.GetFileName(dir)
            If svc("DisplayName") = "" Then svc("DisplayName") = svc("Name")
            svc("Folder") = dir
            Return svc
        End Function

        Friend Shared Sub Write(ByVal svc As Dictionary(Of String, String))
            Dim dir = Path.Combine(Root(), svc("Name"))
            Directory.CreateDirectory(dir)
            Dim lines As New List(Of String)
            For Each kv In svc
                If kv.Key <> "Folder" AndAlso kv.Value <> "" Then lines.Add(kv.Key & "=" & kv.Value.Replace(vbCr, " ").Replace(vbLf, " "))
            Next
            File.WriteAllLines(Path.Combine(dir, "service.conf"), lines)
        End Sub

        ''' <summary>The pid of the service's live process (from its lock file, or the owner of its listening Port), or 0.</summary>
        Friend Shared Function RunningPid(ByVal svc As Dictionary(Of String, String)) As Integer
            Dim lockFile = Path.Combine(svc("Folder"), "service.lock")
            Dim pid As Integer
            If File.Exists(lockFile) AndAlso Integer.TryParse(File.ReadAllText(lockFile).Trim(), pid) AndAlso File.Exists("/proc/" & pid & "/cmdline") Then
                Dim program = If(svc("Program") <> "", svc("Program"), svc("Command").Split(" "c)(0))
                If File.ReadAllText("/proc/" & pid & "/cmdline").Contains(Path.GetFileName(program)) Then Return pid
            End If
            Dim port As Integer
            If Integer.TryParse(svc("Port"), port) Then Return PortOwner(port)
            Return 0
        End Function

        Private Declare Function readlink Lib "libc" (ByVal path As String, ByVal buf As Byte(), ByVal size As Integer) As Integer

        ''' <summary>The pid of the process listening on TCP port (from /proc/net/tcp and /proc/*/fd), or 0.</summary>
        Private Shared Function PortOwner(ByVal port As Integer) As Integer
            Dim inodes As New List(Of String)
            For Each table In New String() {"/proc/net/tcp", "/proc/net/tcp6"}
                If Not File.Exists(table) Then Continue For
                For Each line In File.ReadAllLines(table).Skip(1)
                    Dim f = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If f.Length > 9 AndAlso f(3) = "0A" AndAlso Convert.ToInt32(f(1).Split(":"c)(1), 16) = port Then inodes.Add("socket:[" & f(9) & "]")
                Next
            Next
            If inodes.Count = 0 Then Return 0
            Dim buf(255) As Byte
            For Each proc In Directory.GetDirectories("/proc")
                Dim pid As Integer
                If Not Integer.TryParse(Path.GetFileName(proc), pid) Then Continue For
                Try
                    For Each fd In Directory.GetFiles(proc & "/fd")
                        Dim n = readlink(fd, buf, buf.Length)
                        If n > 0 AndAlso inodes.Contains(Text.Encoding.ASCII.GetString(buf, 0, n)) Then Return pid
                    Next
                Catch ex As Exception
                    ' a process that ended meanwhile, or one that may not be looked into
                End Try
            Next
            Return 0
        End Function

        Friend Shared Function GetStatus(ByVal svc As Dictionary(Of String, String)) As ServiceControllerStatus
            Dim dir = svc("Folder")
            If RunningPid(svc) > 0 Then
                File.Delete(Path.Combine(dir, "start.pending"))
                Return If(File.Exists(Path.Combine(dir, "stop.pending")), ServiceControllerStatus.StopPending, ServiceControllerStatus.Running)
            End If
            File.Delete(Path.Combine(dir, "stop.pending"))
            Dim pending = Path.Combine(dir, "start.pending")
            If File.Exists(pending) AndAlso DateTime.UtcNow - File.GetLastWriteTimeUtc(pending) < TimeSpan.FromSeconds(30) Then
                Return ServiceControllerStatus.StartPending
            End If
            Return ServiceControllerStatus.Stopped
        End Function

        ''' <summary>Starts the service's program detached: an exe under mono-service, or its Command line.</summary>
        Friend Shared Sub Launch(ByVal svc As Dictionary(Of String, String))
            Dim dir = svc("Folder")
            Dim lockFile = Path.Combine(dir, "service.lock")
            Dim logFile = Path.Combine(dir, "service.log")
            File.Delete(lockFile)
            File.Delete(Path.Combine(dir, "stop.pending"))
            File.WriteAllText(Path.Combine(dir, "start.pending"), "")
            Dim script As String
            If svc("Program") <> "" Then
                Dim program = svc("Program")
                script = "setsid mono-service --no-daemon " & Quote("-d:" & Path.GetDirectoryName(program)) & " " &
                         Quote("-l:" & lockFile) & " " & Quote(program) & " >>" & Quote(logFile) & " 2>&1 </dev/null &"
            Else
                script = "cd " & Quote(dir) & " && { setsid " & svc("Command") & " >>" & Quote(logFile) & " 2>&1 </dev/null & echo $! > " & Quote(lockFile) & "; }"
            End If
            Dim psi As New Diagnostics.ProcessStartInfo("/bin/sh", "-c " & Quote(script))
            psi.UseShellExecute = False
            Using p = Diagnostics.Process.Start(psi)
                p.WaitForExit()
            End Using
        End Sub

        Private Shared Function Quote(ByVal s As String) As String
            Return "'" & s.Replace("'", "'\''") & "'"
        End Function
    End Class

End Namespace
