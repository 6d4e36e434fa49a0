Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Server_Application
Imports H = ServerApplication.Tests.StartSetupHelpers

''' <summary>
''' Jobs S01-S03 of the server manager (shared/JOBS.md): the start's checks, the first-run wizard
''' frmSetup and the setup status setupStatus, on the SQL Server stand-in of the suite database.
''' </summary>
Public Class StartSetupTests
    Implements IClassFixture(Of StartSetupFixture)

    Private ReadOnly fx As StartSetupFixture

    Public Sub New(ByVal fixture As StartSetupFixture)
        fx = fixture
        Cl_En = New Globalization.CultureInfo("en-US")
        FSname = "DVFStream"
        newImage = SystemIcons.Application
        dtServerSettings = New DataTable("SERVERSETTINGS")
    End Sub

    <Fact>
    Public Sub S01_StartChecksSetupLicenceDatabaseFileServiceAndLogin()
        ' A machine where setup never ran: the start opens the wizard.
        H.DeleteValue("SAPwd")
        Assert.False(CheckMelranexRegitryEntries())
        ' What the wizard's Finish writes makes the start go on, and the start reads the sa password back.
        H.SetValue("SAPwd", H.Enc(SuiteDatabase.SaPassword))
        H.SetValue("Adminpwd", H.Enc(SuiteDatabase.DVSBSAPassword))
        H.SetValue("SQLInstanceName", "127.0.0.1," & fx.Db.Port)
        H.SetValue("DBName", SuiteDatabase.DBName)
        H.SetValue("DocsLocation", fx.Db.DataDir)
        Assert.True(CheckMelranexRegitryEntries())
        Assert.Equal(SuiteDatabase.SaPassword, H.Dec(SApwd))
        ' The licence check stays in force: the first start of a trial without its start values ends at LC9.
        Assert.True(IsTrialPeriodExpired())
        ' A stored DVSBSA password the server refuses leads to frmChangeSapwd; the file service answers on 3831.
        sqlInstanceName = "127.0.0.1," & fx.Db.Port
        DBName = SuiteDatabase.DBName
        DVsa = "not-the-password"
        SApwd = SuiteDatabase.SaPassword
        blnSQLhandleByUS = False
        fx.FileService()
        Dim ok As Boolean
        Dim seen = H.Answering(Sub() ok = checkSQL_FileServer(),
                               Function(f)
                                   Dim pwd = TryCast(f, frmChangeSapwd)
                                   If pwd Is Nothing Then Return DialogResult.OK
                                   pwd.txtPwd.Text = SuiteDatabase.DVSBSAPassword
                                   pwd.txtConfirm.Text = SuiteDatabase.DVSBSAPassword
                                   pwd.cmdOK.PerformClick()
                                   Return Nothing
                               End Function)
        Assert.Contains(seen, Function(s) s.StartsWith("frmChangeSapwd"))
        Assert.True(ok, String.Join(" / ", seen))
        Assert.Equal(SuiteDatabase.DVSBSAPassword, H.Dec(H.GetValue("DVSBSa")))
        ' The server login: the administrator with the password setup stored for UR0001.
        fx.Db.Exec("UPDATE USERMASTER SET PASSWARD=@P0 WHERE USERID='UR0001'", H.Enc("Admin#22"))
        Using login As New frmLogin
            H.Answering(Sub() login.ShowDialog(), Function(f)
                                                      If f IsNot login Then Return DialogResult.OK
                                                      login.txtUserName.Text = "admin"
                                                      login.txtPassword.Text = "Admin#22"
                                                      login.cmdLogin.PerformClick()
                                                      Return Nothing
                                                  End Function)
            Assert.Equal(DialogResult.OK, login.DialogResult)
        End Using
        Assert.Equal("UR0001", strUserId)
    End Sub

    <Fact>
    Public Sub S02_WizardOnAnExistingInstanceWritesTheRegistryAndSetsUpTheDatabase()
        fx.Db.Exec("EXEC sp_configure filestream_access_level, 2 RECONFIGURE")
        fx.SetServices()
        Dim db As String = fx.NewDatabase("SETUP22")
        Using frm As New frmSetup
            Dim seen = H.Answering(Sub()
                                       frm.Show()
                                       H.ChooseExisting(frm, fx.Db.Port, db)
                                       H.NextPage(frm)
                                       Assert.Same(frm.wpSummary, frm.setupWC.SelectedPage)
                                       Assert.Contains(db, frm.lblDatabase_summary.Text)
                                       H.NextPage(frm)
                                   End Sub, AddressOf H.FinishSetupStatus)
            Assert.Contains(seen, Function(s) s.Contains(Message("SE14")))
            Assert.Contains(seen, Function(s) s.StartsWith("setupStatus: OK"))
        End Using
        Assert.Equal("127.0.0.1," & fx.Db.Port, H.GetValue("SQLInstanceName"))
        Assert.Equal(db, H.GetValue("DBName"))
        Assert.Equal("False", H.GetValue("InstallDBbyUs"))
        Assert.Equal(SuiteDatabase.SaPassword, H.Dec(H.GetValue("SAPwd")))
        Assert.Equal(SuiteDatabase.DVSBSAPassword, H.Dec(H.GetValue("DVSBSa")))
        Assert.True(CInt(fx.ScalarIn(db, "SELECT COUNT(*) FROM sysobjects WHERE xtype='U'")) > 40)
        Assert.Equal(1, CInt(fx.ScalarIn(db, "SELECT COUNT(*) FROM sys.master_files WHERE database_id=DB_ID() AND type_desc='FILESTREAM'")))
        Assert.Equal(H.GetValue("Adminpwd"), CStr(fx.ScalarIn(db, "SELECT PASSWARD FROM USERMASTER WHERE USERID='UR0001'")))
    End Sub

    <Fact>
    Public Sub S03_SetupStatusCreatesTheDatabaseAndBackupTasks()
        fx.SetServices()
        Using sql As New StartSetupInstance(fx)
            Using frm As New setupStatus
                Dim seen = H.Answering(Sub() frm.ShowDialog(), AddressOf H.FinishSetupStatus)
                Assert.Contains(seen, Function(s) s.StartsWith("setupStatus: OK"))
            End Using
            Dim mdf As String = Path.Combine(sql.DocsLocation, "DB", "DVSB.mdf")
            Assert.True(File.Exists(mdf), mdf)
            Assert.True(CInt(sql.Scalar("SELECT COUNT(*) FROM sysobjects WHERE xtype='U'")) > 40)
            Assert.Equal(H.GetValue("Adminpwd"), CStr(sql.Scalar("SELECT PASSWARD FROM USERMASTER WHERE USERID='UR0001'")))
            For Each task As String In {"MelranexSB Full Backup", "MelranexSB Incremental Backup"}
                Assert.True(File.Exists(Path.Combine(SuiteDatabase.RegistryDir, "tasks", task & ".job")), task)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub S02_WizardRefusesShortOrUnmatchedPasswordsForeignTablesAndNoDocumentsLocation()
        Dim foreign As String = fx.NewDatabase("FOREIGN22")
        fx.ScalarIn(foreign, "CREATE TABLE INVOICES (ID INT)")
        Using frm As New frmSetup
            Dim seen = H.Answering(Sub()
                                       frm.Show()
                                       frm.rgdatabaseMelranexInstance.SelectedIndex = 0
                                       For Each pwd As String() In {New String() {"abc12", "abc12"}, New String() {"abc123", "abc124"}, New String() {"abc123", "abc123"}}
                                           frm.txtSApwd.Text = pwd(0)
                                           frm.txtSApwdreconfirm.Text = pwd(1)
                                           H.NextPage(frm)
                                           Assert.Same(frm.wpdatabase, frm.setupWC.SelectedPage)
                                       Next
                                       H.ChooseExisting(frm, fx.Db.Port, foreign)
                                       H.NextPage(frm)
                                       Assert.Same(frm.wpdatabase, frm.setupWC.SelectedPage)
                                   End Sub, Function(f) DialogResult.OK)
            For Each tag As String In {"SE22", "SE4", "SE5", "SE20"}
                Assert.Contains(seen, Function(s) s.Contains(Message(tag)))
            Next
        End Using
    End Sub

End Class
