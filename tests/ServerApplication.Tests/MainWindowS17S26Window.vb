Imports System.Globalization
Imports System.IO
Imports Microsoft.Win32
Imports Server_Application

''' <summary>
''' The main window for the S17-S26 tests, opened behind the licence check: the suite database, the
''' registry values setup leaves, the SQL Server stand-in and the OCR service registered as
''' services, the globals MainModule.Main sets before the check, then the server login with the
''' stored admin user and New frmServer.
''' </summary>
Public Class MainWindowS17S26Window
    Implements IDisposable

    Public ReadOnly Db As New SuiteDatabase()
    Private ReadOnly fullText As Object
    Private ReadOnly sqlConf As String = Path.Combine(SuiteDatabase.RegistryDir, "services", "MSSQL$MELRANEX", "service.conf")
    Private ReadOnly fullTextDir As String = Path.Combine(SuiteDatabase.RegistryDir, "services", "MSSQLFDLauncher$MELRANEX")
    Private ReadOnly wasTrial As Boolean = blnTrail
    Private ReadOnly wasOurSql As Boolean = blnSQLhandleByUS
    ''' <summary>A folder of this run: the URL handler stand-in, backups, exports.</summary>
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "s17s26_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The system's URL handler (xdg-open) notes the address it is handed.
        Directory.CreateDirectory(Work)
        File.WriteAllText(Path.Combine(Work, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & Path.Combine(Work, "urls") & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(Work, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Work & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' The SQL Server stand-in as a registered service (running on its port; started again on the same
        ' data when a backup, restore or move stops and starts SQL Server), and the OCR service.
        Directory.CreateDirectory(Path.GetDirectoryName(sqlConf))
        Dim sqlCommand As String = String.Format("dotnet '{0}' --port {1} --data '{2}' --sa-password '{3}'",
                                                 SuiteDatabase.FindUp(Path.Combine("stubs", "SqlServer", "bin"), "SqlServer.dll"), Db.Port, Db.DataDir, SuiteDatabase.SaPassword)
        File.WriteAllText(sqlConf, "Name=MSSQL$MELRANEX" & vbLf & "Aliases=SQLBrowser" & vbLf &
                          "Command=" & sqlCommand & vbLf & "Port=" & Db.Port & vbLf & "StartMode=Auto" & vbLf & "StartName=LocalSystem" & vbLf)
        ' The full-text launcher as a service of its own (restarting it must leave SQL Server running).
        Directory.CreateDirectory(fullTextDir)
        File.WriteAllText(Path.Combine(fullTextDir, "service.conf"), "Name=MSSQLFDLauncher$MELRANEX" & vbLf & "Command=sleep 86400" & vbLf & "StartMode=Auto" & vbLf & "StartName=LocalSystem" & vbLf)
        Dim outDir As String = Path.GetDirectoryName(SuiteDatabase.FindUp("out", "dvSvrMgr.exe"))
        Using p As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" /name=MelranexOCRSB /account=localsystem",
                                                     Path.Combine(outDir, "InstallUtil.exe"), Path.Combine(outDir, "bin", "dvOCRSB.exe"))) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        SuiteDatabase.SetValue("InstallDBbyUs", "True")
        Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").Close()

        Dim pwd As String = DVCommon.ModMain.Encrypt(SuiteDatabase.SaPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        SuiteDatabase.SetValue("SAPwd", pwd)
        SuiteDatabase.SetValue("Adminpwd", pwd)
        SuiteDatabase.SetValue("UserID", "UR0001")
        SuiteDatabase.SetValue("RemPass", "True")
        Cl_En = New CultureInfo("en-US")
        newImage = Global.Server_Application.My.Resources.Resources.AppIcon
        FSname = "DVFStream"
        dtServerSettings = New DataTable("SERVERSETTINGS")
        CheckMelranexRegitryEntries()
        ' A licensed (not trial) server whose SQL Server was installed by the setup.
        blnSQLhandleByUS = True
        blnTrail = False
        dbUserName = "DVSBSA"
        SApwd = Decrypt(SApwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        DVsa = SuiteDatabase.DVSBSAPassword
        ' The Service Control Manager stand-in compiled into dvSvrMgr (its name is also the framework's).
        Dim sc As Type = GetType(frmServer).Assembly.GetType("System.ServiceProcess.ServiceController")
        docsFileServer = Activator.CreateInstance(sc, "MelranexFileServer")
        docsOCR = Activator.CreateInstance(sc, "MelranexOCRSB")
        docsMISC = Activator.CreateInstance(sc, "MelranexJobs")
        docsAlert = Activator.CreateInstance(sc, "MelranexAlerts")
        docsSQL = Activator.CreateInstance(sc, "MSSQL$MELRANEX")
        fullText = Activator.CreateInstance(sc, "MSSQLFDLauncher$MELRANEX")
        fullText.Start()
        ServerLogin(False)
    End Sub

    ''' <summary>A new main window, shown, on the tab with the given Tag (its loader run).</summary>
    Public Function Open(ByVal tag As String) As frmServer
        Dim f As New frmServer
        f.Show()
        Application.DoEvents()
        For Each page As DevExpress.XtraTab.XtraTabPage In f.tcServer.TabPages
            ' The file server is not run here, so the window may fall back to its services-only
            ' layout (showtab_change) at any time; the page of the job is shown regardless.
            If CStr(page.Tag) = tag Then page.PageVisible = True : f.tcServer.SelectedTabPage = page
        Next
        ' As a user would, wait until the window takes input (it disables itself while it checks).
        MainWindowS17S26Dialogs.WaitFor(Function() f.Enabled AndAlso f.tcServer.SelectedTabPage.Visible, 10)
        Return f
    End Function

    ''' <summary>The addresses handed to the URL handler since the last call.</summary>
    Public Function OpenedUrls() As String()
        Dim urls As String = Path.Combine(Work, "urls")
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        Do Until File.Exists(urls) OrElse DateTime.Now > until
            Threading.Thread.Sleep(100)
        Loop
        Threading.Thread.Sleep(300)
        If Not File.Exists(urls) Then Return New String() {}
        Dim opened As String() = File.ReadAllLines(urls)
        File.Delete(urls)
        Return opened
    End Function

    ''' <summary>The signed-in account's crontab, where the Task Scheduler stand-in puts the tasks.</summary>
    Public Function Crontab() As String
        Using p As Process = Process.Start(New ProcessStartInfo("crontab", "-l") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    Public Function TempFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Work, Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>A process named as the scheduled backup program, running.</summary>
    Public Function FakeScheduledBackup() As Process
        Dim exe As String = Path.Combine(Work, "dvScheduleBackup")
        If Not File.Exists(exe) Then File.Copy("/bin/sleep", exe)
        Return Process.Start(New ProcessStartInfo(exe, "60") With {.UseShellExecute = False})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            fullText.Refresh()
            If CInt(fullText.Status) = ServiceProcess.ServiceControllerStatus.Running Then fullText.Stop()
        Catch ex As Exception
        End Try
        ' Tasks a failed test left in the crontab (tagged with this run's task folder).
        Dim left As String = Crontab()
        If left.Contains(SuiteDatabase.RegistryDir) Then
            Using p As Process = Process.Start(New ProcessStartInfo("crontab", "-") With {.UseShellExecute = False, .RedirectStandardInput = True})
                p.StandardInput.Write(String.Join(vbLf, left.Split(ControlChars.Lf).Where(Function(l) Not l.Contains(SuiteDatabase.RegistryDir))))
                p.StandardInput.Close()
                p.WaitForExit()
            End Using
        End If
        ' The services the jobs started (the SQL Server stand-in too, which the service may have started again).
        For Each sc As Object In {docsOCR, docsFileServer, docsMISC, docsAlert, docsSQL}
            Try
                sc.Stop()
                sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
            Catch ex As Exception
            End Try
        Next
        Db.Dispose()
        ' Other tests' windows start from their own services and licence state.
        File.Delete(sqlConf)
        blnTrail = wasTrial : blnSQLhandleByUS = wasOurSql
        Try
            Directory.Delete(fullTextDir, True)
            Directory.Delete(Work, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
