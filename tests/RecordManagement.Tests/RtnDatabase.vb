Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.Win32

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The retention module's database: the SQL Server stand-in on a free loopback port with a temp
''' data folder, database DVSB made from 003's scripts (split on GO lines), and the machine registry
''' (a temp MONO_REGISTRY_PATH) holding what 003 leaves for 005's server mode.
''' </summary>
Public Class RtnDatabase
    Inherits SqlServerStandIn

    Public Const SaPassword As String = "Rtn#Sa12345"
    Public Const DvsbsaPassword As String = "Rtn#Dvsbsa123"

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "rtnreg_" & Guid.NewGuid().ToString("N")))
        If Environment.GetEnvironmentVariable("MONO_IOMAP") Is Nothing Then Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
    End Sub

    Public Sub New()
        MyBase.New("rtndb_", SaPassword, "DVSB", True)
        Try
            Dim scripts As String = Path.GetDirectoryName(FindUp(Path.Combine("003_ServerApplication", "src", "Scripts"), "DVSBDATABASE.sql"))
            RunScripts("master", File.ReadAllText(Path.Combine(scripts, "DVSBDATABASE.sql")).Replace("C:\DVSB Data\DB", DataDir).Replace("C:\DVSB Data", DataDir))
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

    Private Sub RunScripts(ByVal database As String, ByVal script As String)
        Using con As New SqlConnection(ConnectionString(database))
            con.Open()
            RunScript(con, script)
        End Using
    End Sub

    Public Overloads Function ConnectionString(Optional ByVal database As String = "DVSB") As String
        Return ConnectionString(database, "sa", SaPassword)
    End Function

    ''' <summary>The end of the client log the module writes through DVCommon.WriteLog.</summary>
    Public Shared Function ClientLog(Optional ByVal chars As Integer = 3000) As String
        Dim f As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melranex", "DVClient_Log.log")
        If Not File.Exists(f) Then Return ""
        Dim text As String = File.ReadAllText(f)
        Return text.Substring(Math.Max(0, text.Length - chars))
    End Function
End Class
