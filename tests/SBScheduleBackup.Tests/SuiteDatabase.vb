Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Win32

''' <summary>
''' The services' database for the tests: HKLM moved to a registry folder of this test run, the SQL
''' Server stand-in (stubs/SqlServer) started on a free loopback port with a temp data folder, the
''' repository database DVSB made from 003's schema scripts with the DVSBSA login, and the registry
''' values the services read pointed at it. Shared by the 001, 002, 003 and 008 tests.
''' </summary>
Public Class SuiteDatabase
    Inherits SqlServerStandIn

    Public Const SaPassword As String = "Test#Sa123"
    Public Const DVSBSAPassword As String = "Test#Dvsbsa123"
    Public Const DBName As String = "DVSB"
    Public Const ServerKey As String = "Software\Melranex\DVSB\Server"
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

    Public Sub New()
        MyBase.New("svcdb_", SaPassword, DBName, True)
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Melranex")
        Try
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
        Return ValueInRegistryFolder(RegistryDir, ServerKey, name)
    End Function

    ''' <summary>The server log the parts write through DVCommon.WriteLogServer.</summary>
    Public Shared Function ServerLog() As String
        Dim logFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Melranex/DVServer_Log.log"
        If Not File.Exists(logFile) Then Return ""
        Using reader As New StreamReader(New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete))
            Return reader.ReadToEnd()
        End Using
    End Function

End Class
