Imports System.Globalization
Imports Microsoft.Win32

Partial Module MainModule

    ''' <summary>
    ''' Start of dvSvrMgr.exe. The argument S (written by "run at startup") starts it silently: no login
    ''' form, the window stays in the tray. Order: one instance per user, the first-run wizard while the
    ''' server is not set up, the machine id, the licence/trial check, the database and file-service
    ''' check, the server login and the main window.
    ''' </summary>
    <STAThread()>
    Public Sub Main(ByVal cmdArgs() As String)
        Application.EnableVisualStyles()
        Cl_En = New CultureInfo("en-US")
        blnSilent = cmdArgs.Length > 0 AndAlso cmdArgs(0).Trim(""""c).ToUpper(Cl_En) = "S"
        Try
            If DocavaultRunning() Then End

            newImage = My.Resources.AppIcon
            FSname = "DVFStream"
            dtServerSettings = New DataTable("SERVERSETTINGS")
            strskinname = CStr(Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").GetValue("Skin", strskinname))
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(strskinname)

            If Not CheckMelranexRegitryEntries() Then
                Using objSetup As New frmSetup
                    objSetup.ShowDialog()
                End Using
                If Not CheckMelranexRegitryEntries() Then End
            End If

            Dim regServer As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
            blnSQLhandleByUS = CBool(regServer.GetValue("InstallDBbyUs", False))
            dbUserName = CStr(regServer.GetValue("DBUser", "sa"))
            SApwd = Decrypt(SApwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            DVsa = Decrypt(CStr(regServer.GetValue("DVSBSa", "")), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

            docsFileServer = New ServiceProcess.ServiceController("MelranexFileServer")
            docsOCR = New ServiceProcess.ServiceController("MelranexOCRSB")
            docsMISC = New ServiceProcess.ServiceController("MelranexJobs")
            docsAlert = New ServiceProcess.ServiceController("MelranexAlerts")
            docsSQL = New ServiceProcess.ServiceController("MSSQL$MELRANEX")

            CpuId = GetCpuid()
            If Not IsRegister() Then End
            If Not checkSQL_FileServer() Then End

            ServerLogin(False)
            Application.Run(New frmServer)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Module
