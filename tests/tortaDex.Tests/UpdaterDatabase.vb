Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Microsoft.Win32

''' <summary>
''' The updater's database for one test: HKLM moved to a registry folder of this test run, the SQL
''' Server stand-in (stubs/SqlServer) started on a free loopback port with a temp data folder (also
''' the documents location), the repository database DVSB made from 003's schema scripts, and the
''' registry values tortaDex.exe reads pointed at it.
''' </summary>
Public Class UpdaterDatabase
    Inherits SqlServerStandIn

    Public Const SaPassword As String = "Test#Sa123"
    Public Const DVSBSAPassword As String = "Test#Dvsbsa123"
    Public Const DBName As String = "DVSB"
    Public Const ServerKey As String = "Software\Melranex\DVSB\Server"
    ''' <summary>Mono reads MONO_REGISTRY_PATH once, when HKLM is first opened; tortaDex.exe inherits it.</summary>
    Public Shared ReadOnly RegistryDir As String = Path.Combine(Path.GetTempPath(), "updreg_" & Guid.NewGuid().ToString("N"))
    Public Shared ReadOnly UpdateLog As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Melranex/Update_Log.log"

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", RegistryDir)
        Environment.SetEnvironmentVariable("MONO_SERVICES_PATH", Path.Combine(RegistryDir, "services"))
        If Environment.GetEnvironmentVariable("MONO_IOMAP") Is Nothing Then Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
    End Sub

    ''' <summary>withFileStream False: the database as builds before 5.0.0930 had it, without a FILESTREAM file group.</summary>
    Public Sub New(Optional ByVal withFileStream As Boolean = True)
        MyBase.New("upddb_", SaPassword, DBName, False)
        Directory.CreateDirectory(Path.GetDirectoryName(UpdateLog))
        If File.Exists(UpdateLog) Then File.Delete(UpdateLog)
        Try
            CreateDatabase(withFileStream)
            SetRegistry()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>003's setup scripts in its order; without FILESTREAM the file group lines are left out.</summary>
    Private Sub CreateDatabase(ByVal withFileStream As Boolean)
        Dim scripts As String = Path.GetDirectoryName(FindUp(Path.Combine("003_ServerApplication", "src", "Scripts"), "DVSBDATABASE.sql"))
        Dim create As String = File.ReadAllText(Path.Combine(scripts, "DVSBDATABASE.sql"))
        If Not withFileStream Then create = Regex.Replace(create, ",\s*FILEGROUP \[DVFStream\][^)]*\)", "")
        Using con As New SqlConnection(ConnectionString("master", "sa", SaPassword))
            con.Open()
            Directory.CreateDirectory(Path.Combine(DataDir, "DB"))
            RunScript(con, create.Replace("C:\DVSB Data\DB", Path.Combine(DataDir, "DB")).Replace("C:\DVSB Data", DataDir))
            RunScript(con, File.ReadAllText(Path.Combine(scripts, "CREATEMELRANEXLOGIN.sql")).Replace("DVSBSA_8uSr@CLd8", DVSBSAPassword))
        End Using
        Dim table As String = File.ReadAllText(Path.Combine(scripts, "DVSBTABLE.sql"))
        If Not withFileStream Then
            ' The documents' columns and full-text index as they were before FILESTREAM (SQL5.0.0930.sql adds them).
            table = Regex.Replace(table, "\s*\[DOCGUID\] UNIQUEIDENTIFIER ROWGUIDCOL NOT NULL DEFAULT NEWID\(\),\s*\[DOCUMENT\] VARBINARY\(MAX\) FILESTREAM NULL,", "")
            table = Regex.Replace(table, ",\s*CONSTRAINT \[UQ_\w+_DOCGUID\] UNIQUE \(\[DOCGUID\]\)\s*\) FILESTREAM_ON \[DVFStream\]", vbLf & ")")
            table = table.Replace(", [DOCUMENT] TYPE COLUMN [DOCUMENTEXTENSION])", ")")
        End If
        Using con As New SqlConnection(ConnectionString(DBName, "sa", SaPassword))
            con.Open()
            RunScript(con, table)
            For Each name As String In {"DVSBFUN.sql", "DVSBPROC.sql"}
                RunScript(con, File.ReadAllText(Path.Combine(scripts, name)))
            Next
        End Using
    End Sub

    ''' <summary>A test data script (next to the test assembly) run on the repository database.</summary>
    Public Sub RunTestScript(ByVal name As String)
        Using con As New SqlConnection(ConnectionString(DBName, "sa", SaPassword))
            con.Open()
            RunScript(con, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)))
        End Using
    End Sub

    ''' <summary>The database's files left in DataDir/DB, as a SQL Server reinstall leaves them for the attach.</summary>
    Public Sub Detach()
        SqlConnection.ClearAllPools()
        Using con As New SqlConnection(ConnectionString("master", "sa", SaPassword)), cmd As New SqlCommand("EXEC sp_detach_db @dbname", con)
            cmd.Parameters.AddWithValue("@dbname", DBName)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>What 003's setup leaves in HKLM for the updater, pointed at this stand-in.</summary>
    Private Sub SetRegistry()
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(ServerKey)
        key.SetValue("version", "5.7.1025")
        key.SetValue("LNCULTURE", "en-US")
        key.SetValue("SQLInstanceName", "127.0.0.1," & Port)
        key.SetValue("DBName", DBName)
        key.SetValue("DBUser", "DVSBSA")
        key.SetValue("DocsLocation", DataDir)
        key.SetValue("InstallDBbyUs", "False")
        key.SetValue("OCRService", "False")
        key.SetValue("SAPwd", DVCommon.ModMain.Encrypt(SaPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
        key.SetValue("DVSBSa", DVCommon.ModMain.Encrypt(DVSBSAPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
        For Each name As String In {"UpdateStep", "LastProcessedID", "UpdaterDBLocation"}
            key.DeleteValue(name, False)
        Next
        key.Close()
    End Sub

    ''' <summary>Tables with their columns and types, procedures and functions, one sorted line each.</summary>
    Public Function Schema() As List(Of String)
        Dim lines As New List(Of String)
        For Each r As DataRow In Table("SELECT t.name AS T, c.name AS C, c.system_type_id AS Y, c.is_nullable AS N FROM sys.all_columns c, sys.all_objects t WHERE t.object_id = c.object_id AND t.type = 'U'").Rows
            lines.Add(String.Format("{0}.{1} {2} {3}", r("T"), r("C"), r("Y"), r("N")).ToUpperInvariant())
        Next
        For Each r As DataRow In Table("SELECT name, type FROM sys.all_objects WHERE type IN ('P', 'FN', 'TF', 'IF') AND is_ms_shipped = 0").Rows
            lines.Add(String.Format("{0} {1}", r("type").ToString.Trim, r("name")).ToUpperInvariant())
        Next
        lines.Sort(StringComparer.Ordinal)
        Return lines
    End Function

    ''' <summary>tortaDex.exe with its arguments, waited for; its exit code.</summary>
    Public Function RunUpdater(ByVal ParamArray args() As String) As Integer
        Dim exe As String = FindUp("out", "tortaDex.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args))
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            If Not p.WaitForExit(120000) Then
                p.Kill()
                Throw New TimeoutException("tortaDex.exe did not end: " & ReadLog())
            End If
            Return p.ExitCode
        End Using
    End Function

    Public Shared Function ReadLog() As String
        If Not File.Exists(UpdateLog) Then Return ""
        Using reader As New StreamReader(New FileStream(UpdateLog, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete))
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' A value as the registry folder holds it now: Mono keeps a key's values from when this
    ''' process first opened it, so values the updater writes are read from Mono's file.
    ''' </summary>
    Public Shared Function GetValue(ByVal name As String) As String
        Return ValueInRegistryFolder(RegistryDir, ServerKey, name)
    End Function

End Class
