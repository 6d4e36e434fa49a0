' Stands in for InstallUtil.exe: `InstallUtil.exe [/u] "<service exe>" /name=<service> /desc="<text>" /account=<account> [/LogFile=<file>]`
' registers (or with /u removes) the service in the folder the ServiceController stand-in reads
' (ServiceRegistry.Root: $MONO_SERVICES_PATH, else $MONO_REGISTRY_PATH/services, else /var/lib/mono/services).
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim exe As String = Nothing
        For Each arg In args
            If arg.StartsWith("/") AndAlso arg.IndexOf("/"c, 1) < 0 OrElse arg.StartsWith("-") Then
                Dim eq = arg.IndexOf("="c)
                If eq > 0 Then options(arg.Substring(1, eq - 1)) = arg.Substring(eq + 1) Else options(arg.Substring(1)) = ""
            ElseIf arg.Trim() <> "" Then
                exe = Path.GetFullPath(arg.Replace("\"c, "/"c))
            End If
        Next
        Dim logFile As String = Nothing
        options.TryGetValue("LogFile", logFile)
        Try
            If exe Is Nothing OrElse Not File.Exists(exe) Then Throw New FileNotFoundException("Exception occurred while initializing the installation: the file " & exe & " was not found.")
            AssemblyName.GetAssemblyName(exe)  ' throws BadImageFormatException for a file that is no .NET assembly
            Dim name As String = Nothing
            If Not options.TryGetValue("name", name) OrElse name = "" Then name = Path.GetFileNameWithoutExtension(exe)

            If options.ContainsKey("u") OrElse options.ContainsKey("uninstall") Then
                Dim svc = ServiceRegistry.Find(name)
                If svc Is Nothing Then Throw New InvalidOperationException("Service " & name & " is not installed.")
                Dim pid = ServiceRegistry.RunningPid(svc)
                If pid > 0 Then ServiceRegistry.kill(pid, 15)
                Directory.Delete(svc("Folder"), True)
                Log(logFile, "Removing EventLog source " & name & "." & vbLf & "Service " & name & " is being removed from the system..." & vbLf & "Service " & name & " was successfully removed from the system.")
            Else
                If ServiceRegistry.Find(name) IsNot Nothing Then Throw New InvalidOperationException("Service " & name & " already exists on this machine.")
                Dim svc As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim value As String = Nothing
                svc("Name") = name
                svc("DisplayName") = name
                svc("Description") = If(options.TryGetValue("desc", value), value, "")
                Dim account = If(options.TryGetValue("account", value), value, "LocalSystem")
                svc("StartName") = If(String.Equals(account, "localsystem", StringComparison.OrdinalIgnoreCase), "LocalSystem", account)
                svc("StartMode") = "Auto"
                svc("Program") = exe
                ServiceRegistry.Write(svc)
                Log(logFile, "Installing service " & name & "..." & vbLf & "Service " & name & " has been successfully installed.")
            End If
            Return 0
        Catch ex As Exception
            Log(logFile, "An exception occurred during the installation: " & ex.Message)
            Return -1
        End Try
    End Function

    Private Sub Log(ByVal logFile As String, ByVal text As String)
        Console.WriteLine(text)
        If Not String.IsNullOrEmpty(logFile) Then File.AppendAllText(logFile.Replace("\"c, "/"c), text & vbLf)
    End Sub

End Module
