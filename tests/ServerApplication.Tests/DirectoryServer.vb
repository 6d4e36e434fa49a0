Imports System.IO

''' <summary>
''' A real LDAP directory where the domain controller would be: OpenLDAP's slapd (Debian's package)
''' on a free loopback port, its database made in a temp folder from Directory\Directory.ldif (the
''' domain example.test and its users), with the Active Directory attributes the server manager
''' searches declared in Directory\ActiveDirectory.schema.
''' </summary>
Public Class DirectoryServer
    Implements IDisposable

    Public Const Admin As String = "cn=admin,dc=example,dc=test"
    Public Const AdminPassword As String = "Dir#Admin1"
    Public ReadOnly Port As Integer
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "ldap_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Directory")
        Dim conf As String = Path.Combine(folder, "slapd.conf")
        Directory.CreateDirectory(Path.Combine(folder, "db"))
        File.WriteAllText(conf, String.Join(vbLf, {"include /etc/ldap/schema/core.schema", "include /etc/ldap/schema/cosine.schema",
            "include """ & Path.Combine(data, "ActiveDirectory.schema") & """", "pidfile """ & Path.Combine(folder, "slapd.pid") & """",
            "moduleload back_mdb", "database mdb", "suffix ""dc=example,dc=test""", "rootdn """ & Admin & """",
            "rootpw " & AdminPassword, "directory """ & Path.Combine(folder, "db") & """"}) & vbLf)
        Run("/usr/sbin/slapadd", String.Format("-f ""{0}"" -l ""{1}""", conf, Path.Combine(data, "Directory.ldif")))
        Port = SqlServerStandIn.FreePort()
        ' slapd goes into the background once it listens.
        Run("/usr/sbin/slapd", String.Format("-f ""{0}"" -h ldap://127.0.0.1:{1}/", conf, Port))
    End Sub

    Private Shared Sub Run(ByVal program As String, ByVal args As String)
        Using p As Process = Process.Start(New ProcessStartInfo(program, args) With {.UseShellExecute = False, .RedirectStandardError = True})
            Dim errors As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException(program & ": " & errors)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Process.GetProcessById(CInt(File.ReadAllText(Path.Combine(folder, "slapd.pid")).Trim())).Kill()
        Catch ex As Exception
        End Try
        Try
            Directory.Delete(folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
