Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.Win32
Imports Server_Application

''' <summary>
''' The suite database for S01-S03, with the server key and the trial key put back as they were
''' afterwards (the other test classes of this assembly share the registry folder).
''' </summary>
Public Class StartSetupFixture
    Implements IDisposable

    Public ReadOnly Db As New SuiteDatabase()
    Public ReadOnly OutDir As String = Path.GetDirectoryName(SuiteDatabase.FindUp("out", "dvSvrMgr.exe"))
    Private ReadOnly saved As New Dictionary(Of String, Object)
    Private ReadOnly trialKeyExisted As Boolean = Registry.LocalMachine.OpenSubKey("Software\SYSDSBK") IsNot Nothing

    Public Sub New()
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(SuiteDatabase.ServerKey)
            For Each name As String In key.GetValueNames()
                saved(name) = key.GetValue(name)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The four services registered through the InstallUtil.exe stand-in, as setup leaves them (setupStatus
    ''' starts InstallUtil.exe from the program folder, which under the test host is the host's folder, so
    ''' it finds them registered and goes on); the start's service controllers on the file service only.
    ''' </summary>
    Public Sub SetServices()
        For Each svc As String() In {New String() {"dvServer.exe", "MelranexFileServer"}, New String() {"dvJbs.exe", "MelranexJobs"},
                                     New String() {"dvAlerts.exe", "MelranexAlerts"}, New String() {Path.Combine("bin", "dvOCRSB.exe"), "MelranexOCRSB"}}
            Using p As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" /name={2} /account=localsystem", Path.Combine(OutDir, "InstallUtil.exe"), Path.Combine(OutDir, svc(0)), svc(1))) With {.UseShellExecute = False})
                p.WaitForExit()
            End Using
        Next
        docsFileServer = Service("MelranexFileServer")
        docsOCR = Nothing
        docsMISC = Nothing
        docsAlert = Nothing
    End Sub

    ''' <summary>
    ''' The file service on port 3831 for the start's probe: the dvServer.exe stand-in started through the
    ''' service controller, unless one already listens there (the port is the machine's). The start's service
    ''' controllers stay unset, so its restart of the services after frmChangeSapwd touches none.
    ''' </summary>
    Public Sub FileService()
        SetServices()
        docsFileServer = Nothing
        Try
            Using c As New TcpClient()
                c.Connect(IPAddress.Loopback, 3831)
            End Using
        Catch ex As SocketException
            Dim sc As Object = Service("MelranexFileServer")
            sc.Start()
            sc.WaitForStatus(4, TimeSpan.FromSeconds(30))
        End Try
    End Sub

    ''' <summary>The Service Control Manager stand-in built into dvSvrMgr.exe.</summary>

    Public Shared Function Service(ByVal name As String) As Object
        Return Activator.CreateInstance(GetType(frmSetup).Assembly.GetType("System.ServiceProcess.ServiceController"), name)
    End Function

    ''' <summary>An empty database on the suite's server, its files in the data folder.</summary>
    Public Function NewDatabase(ByVal name As String) As String
        Dim file As String = Path.Combine(Db.DataDir, name)
        Db.Exec("CREATE DATABASE " & name & " ON PRIMARY (NAME='" & name & "', FILENAME='" & file & ".mdf') LOG ON (NAME='" & name & "_log', FILENAME='" & file & "_log.ldf')")
        Return name
    End Function

    Public Function ScalarIn(ByVal database As String, ByVal sql As String) As Object
        Using con As New SqlClient.SqlConnection(Db.ConnectionString(database, "sa", SuiteDatabase.SaPassword)), cmd As New SqlClient.SqlCommand(sql, con)
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Dim sc As Object = Service("MelranexFileServer")

            If CInt(sc.Status) = 4 Then sc.Stop() : sc.WaitForStatus(1, TimeSpan.FromSeconds(20))
        Catch ex As Exception
        End Try
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(SuiteDatabase.ServerKey)
            For Each name As String In key.GetValueNames()
                If Not saved.ContainsKey(name) Then key.DeleteValue(name)
            Next
            For Each kv In saved
                key.SetValue(kv.Key, kv.Value)
            Next
        End Using
        If Not trialKeyExisted Then Registry.LocalMachine.DeleteSubKeyTree("Software\SYSDSBK", False)
        Db.Dispose()
    End Sub

End Class

''' <summary>
''' S03's own instance: a second SQL Server stand-in registered as the service "SQL Server (MELRANEX)"
''' (the instance setup would have installed) and started through the Service Control Manager
''' stand-in, with the registry values the wizard's Finish writes for a new instance.
''' </summary>
Public Class StartSetupInstance
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "s03_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly DocsLocation As String = Path.Combine(Dir, "docs", "DVSB Data")
    Private ReadOnly serviceDir As String = Path.Combine(SuiteDatabase.RegistryDir, "services", "MSSQL$MELRANEX")

    Public Sub New(ByVal fx As StartSetupFixture)
        Port = SqlServerStandIn.FreePort()
        Directory.CreateDirectory(Path.Combine(Dir, "sql"))
        Directory.CreateDirectory(serviceDir)
        File.WriteAllLines(Path.Combine(serviceDir, "service.conf"), {"Name=MSSQL$MELRANEX", "DisplayName=SQL Server (MELRANEX)", "StartMode=Auto", "StartName=LocalSystem", "Port=" & Port,
            String.Format("Command=dotnet {0} --port {1} --data {2} --sa-password {3} --instance MELRANEX --browser-port 0", SuiteDatabase.FindUp(Path.Combine("stubs", "SqlServer", "bin"), "SqlServer.dll"), Port, Path.Combine(Dir, "sql"), SuiteDatabase.SaPassword)})
        Dim sc As Object = StartSetupFixture.Service("MSSQL$MELRANEX")
        sc.Start()
        sc.WaitForStatus(4, TimeSpan.FromSeconds(60))
        For Each value In New Dictionary(Of String, Object) From {
                {"InstallDBbyUs", True}, {"SAPwd", StartSetupHelpers.Enc(SuiteDatabase.SaPassword)}, {"Adminpwd", StartSetupHelpers.Enc(SuiteDatabase.SaPassword)},
                {"DVSBSa", StartSetupHelpers.Enc(SuiteDatabase.SaPassword)}, {"SQLInstanceName", "127.0.0.1," & Port}, {"DBName", "DVSB"}, {"DBExists", False},
                {"DocsLocation", DocsLocation}, {"FileStreamExist", False}, {"DBUser", "sa"}}
            StartSetupHelpers.SetValue(value.Key, value.Value)
        Next
        For Each name As String In {"bkUserName", "bkPwd", "backup_network"}
            StartSetupHelpers.DeleteValue(name)
        Next
    End Sub

    Public Function Scalar(ByVal sql As String) As Object
        Using con As New SqlClient.SqlConnection(String.Format("Data Source=127.0.0.1,{0};Initial Catalog=DVSB;User ID=sa;password={1}", Port, SuiteDatabase.SaPassword)), cmd As New SqlClient.SqlCommand(sql, con)
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Dim tasks As Object = Activator.CreateInstance(Type.GetType("TaskScheduler.ScheduledTasks, TaskScheduler"))
            tasks.DeleteTask("MelranexSB Full Backup")
            tasks.DeleteTask("MelranexSB Incremental Backup")
        Catch ex As Exception
        End Try
        Try
            Dim sc As Object = StartSetupFixture.Service("MSSQL$MELRANEX")
            If CInt(sc.Status) = 4 Then sc.Stop() : sc.WaitForStatus(1, TimeSpan.FromSeconds(20))
        Catch ex As Exception
        End Try
        SqlClient.SqlConnection.ClearAllPools()
        Try
            Directory.Delete(serviceDir, True)
            Directory.Delete(Dir, True)
        Catch ex As IOException
        End Try
    End Sub

End Class

Public Module StartSetupHelpers

    Public Function Enc(ByVal text As String) As String
        Return MainModule.Encrypt(text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
    End Function

    Public Function Dec(ByVal text As String) As String
        Return MainModule.Decrypt(text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
    End Function

    Public Sub SetValue(ByVal name As String, ByVal value As Object)
        SuiteDatabase.SetValue(name, value)
    End Sub

    ''' <summary>A value as this process sees it (the program's writes are not yet in Mono's file).</summary>
    Public Function GetValue(ByVal name As String) As String
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(SuiteDatabase.ServerKey)
            Return CStr(key.GetValue(name))
        End Using
    End Function

    Public Sub DeleteValue(ByVal name As String)

        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(SuiteDatabase.ServerKey)
            key.DeleteValue(name, False)
        End Using
    End Sub

    ''' <summary>
    ''' Runs an action while a timer answers the modal windows it opens: answer gets each open modal
    ''' window on every tick and returns the result to close it with, or Nothing to leave it open.
    ''' Returns "Type | text" for each window met and "Type: result" for each one closed.
    ''' </summary>
    Public Function Answering(ByVal action As Action, ByVal answer As Func(Of Form, DialogResult?)) As List(Of String)
        Dim seen As New List(Of String)
        Dim met As New HashSet(Of Form)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Modal OrElse Not f.Visible OrElse f.IsDisposed Then Continue For
                                   If met.Add(f) Then seen.Add(f.GetType().Name & " | " & Describe(f))
                                   Dim r As DialogResult? = answer(f)
                                   If r.HasValue AndAlso Not f.IsDisposed Then
                                       seen.Add(f.GetType().Name & ": " & r.Value.ToString())
                                       f.DialogResult = r.Value
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>A window's caption and a message box's text (a private field of Mono's message box form).</summary>
    Private Function Describe(ByVal f As Form) As String
        Dim text As String = f.Text
        For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi.FieldType Is GetType(String) AndAlso fi.Name.Contains("text") Then text &= " | " & CStr(fi.GetValue(f))
        Next
        Return text
    End Function

    ''' <summary>setupStatus is closed once it reports success (OK) or failure (Abort: its OK would end the program).</summary>
    Public Function FinishSetupStatus(ByVal f As Form) As DialogResult?
        Dim st = TryCast(f, setupStatus)
        If st Is Nothing Then Return DialogResult.OK
        If st.lblSuccess.Visible Then Return DialogResult.OK
        If st.lblFail.Visible OrElse st.lblSqlFail.Visible Then Return DialogResult.Abort
        Return Nothing
    End Function

    ''' <summary>The wizard's Next (Finish on the last page).</summary>
    Public Sub NextPage(ByVal frm As frmSetup)
        Dim btn = CType(GetType(DevExpress.XtraWizard.WizardControl).GetField("next", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm.setupWC), Button)
        btn.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The existing-instance choice: instance, sa login checked, databases listed and one chosen, DVSBSA password.</summary>
    Public Sub ChooseExisting(ByVal frm As frmSetup, ByVal port As Integer, ByVal db As String)
        frm.rgdatabaseExistInstance.SelectedIndex = 0
        frm.txtInstanceName.Text = "127.0.0.1," & port
        frm.txtDBUser.Text = "sa"
        frm.txtpwd.Text = SuiteDatabase.SaPassword
        For Each handler As String In {"hlSAValidate_OpenLink", "hyVerifyPwd_OpenLink_1"}
            GetType(frmSetup).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, New Object() {frm, New DevExpress.XtraEditors.Controls.OpenLinkEventArgs(Nothing)})
        Next
        frm.ledatabase.EditValue = db
        frm.txtDOCSSApwd.Text = SuiteDatabase.DVSBSAPassword
        frm.txtReDOCSSApwd.Text = SuiteDatabase.DVSBSAPassword
    End Sub

End Module
