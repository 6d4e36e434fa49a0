Imports System.IO
Imports Microsoft.Win32
Imports Server_Application
Imports Xunit

''' <summary>
''' The main window's jobs S17-S26 (shared/JOBS.md), and S11's move of the repository, which this
''' window's SQL Server installed by setup offers, used through frmServer as a user would, on the
''' SQL Server stand-in, behind the licence check.
''' </summary>
Public Class MainWindowS17S26Tests
    Implements IClassFixture(Of MainWindowS17S26Window)

    Private ReadOnly w As MainWindowS17S26Window

    Public Sub New(ByVal w As MainWindowS17S26Window)
        Me.w = w
    End Sub

    <Fact>
    Public Sub S17_VersionCountIsSavedAndDeletedFilesArePurged()
        w.Db.Exec("INSERT INTO CONTAINER (FILEID,FILENAME,FOLDERID,DOCUMENTTYPE,FILEDELETEFLAG,MODIFIEDDATE) VALUES ('FL9000001','old.txt','FD0000001','0','Y','2020-01-01')")
        w.Db.Exec("INSERT INTO CONTAINER (FILEID,FILENAME,FOLDERID,DOCUMENTTYPE,FILEDELETEFLAG,MODIFIEDDATE) VALUES ('FL9000002','kept.txt','FD0000001','0','N','2020-01-01')")
        Using f As frmServer = w.Open("OTHER"), d As New MainWindowS17S26Dialogs(Sub(dlg) CType(dlg, frmPurgeFiles).cmdPurge.PerformClick())
            f.txtVersion.Text = "3"
            MainWindowS17S26Dialogs.Raise(f.txtVersion, "OnKeyUp", New KeyEventArgs(Keys.D3))
            Assert.Equal("3", CStr(w.Db.Scalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='VERDEL'")))
            MainWindowS17S26Dialogs.Raise(f.btnFilePurge, "OnClick", EventArgs.Empty)
            Assert.Equal({"frmPurgeFiles"}, d.Windows)
            Assert.Equal(2, d.Messages.Count)
            Assert.EndsWith(" 1", d.Messages(1))
        End Using
        Assert.Equal(0, CInt(w.Db.Scalar("SELECT COUNT(*) FROM CONTAINER WHERE FILEID='FL9000001'")))
        Assert.Equal(1, CInt(w.Db.Scalar("SELECT COUNT(*) FROM CONTAINER WHERE FILEID='FL9000002'")))
    End Sub

    <Fact>
    Public Sub S18_LicenceShowsTheCountsAndRefusesKeysNotMade()
        Using f As frmServer = w.Open("LICENCE"), d As New MainWindowS17S26Dialogs(AddressOf TryKey)
            Assert.Equal("1", f.lblUserLogin.Text)
            f.cmdActivate.PerformClick()
            f.cmdOCRActivate.PerformClick()
            MainWindowS17S26Dialogs.Raise(f.gcLicense, "OnDoubleClick", EventArgs.Empty)
            f.lblDaysRemaing.Visible = True
            MainWindowS17S26Dialogs.Raise(f.lblDaysRemaing, "OnClick", EventArgs.Empty)
            Assert.Equal({"frmActivation", "frmActivation", "FrmKeyDetails", "frmExtendTrial"}, d.Windows)
            Assert.Equal({Message("LC5"), Message("LC5"), Message("LC5")}, d.Messages)
        End Using
        Assert.Null(Registry.LocalMachine.OpenSubKey(SuiteDatabase.ServerKey).GetValue("DVSBKEY"))
        Assert.Null(Registry.LocalMachine.OpenSubKey(SuiteDatabase.ServerKey).GetValue("OCRKey"))
    End Sub

    ''' <summary>Types names and a key no one made into the key dialogs, tries it once, then cancels.</summary>
    Private Shared Sub TryKey(ByVal dlg As Form)
        For Each t As DevExpress.XtraEditors.TextEdit In AllControls(dlg).OfType(Of DevExpress.XtraEditors.TextEdit)()
            t.Text = If(t.Name.ToLower().Contains("email"), "ann@example.com", "Ann")
        Next
        Dim key As Control = AllControls(dlg).FirstOrDefault(Function(c) c.Name = "txtkey")
        If key IsNot Nothing Then key.Text = "ABCDE-FGHIJ-KLMNO-PQRST-UVWXY"
        Dim buttons = AllControls(dlg).OfType(Of Button)().ToList()
        Dim activate As Button = buttons.FirstOrDefault(Function(b) b.Name = "CmdActivate")
        If activate IsNot Nothing Then
            activate.PerformClick()
            dlg.BeginInvoke(New Action(Sub() dlg.Close()))
        Else
            dlg.Close()
        End If
    End Sub

    ''' <summary>A value under the server key as this process sees it.</summary>
    Private Shared Function Reg(ByVal name As String) As String
        Return CStr(Registry.LocalMachine.OpenSubKey(SuiteDatabase.ServerKey).GetValue(name))
    End Function

    Friend Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    <Fact>
    Public Sub S18_PurchaseLinksHandTheUrlToTheSystem()
        Using f As frmServer = w.Open("LICENCE")
            f.hplnkPurchase.ShowBrowser()
        End Using
        Assert.Equal({"http://www.vendor.example/purchase.php"}, w.OpenedUrls())
    End Sub

    <Fact>
    Public Sub S19_OcrSettingsCountsAndDrillDown()
        w.Db.Exec("INSERT INTO CONTAINER (FILEID,FILENAME,FOLDERID,DOCUMENTTYPE,OCR_FLAG,DOCUMENTEXTENSION) VALUES ('FL9100001','scan.tif','FD0000001','0',1,'.tif')")
        Using f As frmServer = w.Open("OCR"), d As New MainWindowS17S26Dialogs(Sub(dlg) If TypeOf dlg Is frmWarningForm Then dlg.DialogResult = DialogResult.OK Else dlg.Close())
            f.rgOCRService.SelectedIndex = 0
            Assert.Equal("True", Reg("OCRService"))
            f.rgOCRService.SelectedIndex = 1
            Assert.Equal("False", Reg("OCRService"))
            f.teTo.EditValue = New DateTime(2026, 1, 1, 22, 30, 0)
            Assert.Equal("2", Reg("OCRRunMode"))
            Assert.Equal("22:30", Reg("OCRStart"))
            f.ceOCRPDF.Checked = True
            Assert.Equal("True", Reg("OCRPDFImports"))
            f.ceOCRVer.Checked = True
            Assert.Equal({"frmWarningForm"}, d.Windows)
            f.hlePendingOCR.ShowBrowser()
            Assert.Equal({"frmWarningForm", "frmOCRSummary"}, d.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub S20_BackupNowWritesAVerifiedBackup()
        Dim folder As String = BackupNow()
        Assert.Single(Directory.GetFiles(folder, "*.bak", SearchOption.AllDirectories))
        Assert.Equal("manual", Reg("backupflag"))
    End Sub

    ''' <summary>Backs up now into a new folder from the BR tab; returns the folder.</summary>
    Private Function BackupNow() As String
        Dim folder As String = w.TempFolder()
        Using f As frmServer = w.Open("BR"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.txtBackupLoc.Text = folder
            f.btnBackup.PerformClick()
            MainWindowS17S26Dialogs.WaitFor(Function() d.Messages.Count > 0, 60)
            Assert.Equal({Message("BR46")}, d.Messages)
        End Using
        Return folder
    End Function

    <Fact>
    Public Sub S20_BackupIsRefusedWhileAScheduledBackupRuns()
        Using sched As Process = w.FakeScheduledBackup(), f As frmServer = w.Open("BR"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.txtBackupLoc.Text = w.TempFolder()
            f.btnBackup.PerformClick()
            Assert.Equal({Message("BR55")}, d.Messages)
            sched.Kill()
            sched.WaitForExit()
        End Using
    End Sub

    <Fact>
    Public Sub S20_FullAndIncrementalBackupsAreScheduledAndCancelled()
        SuiteDatabase.SetValue("bkWarning", "True")
        Using f As frmServer = w.Open("BR"), d As New MainWindowS17S26Dialogs(AddressOf Schedule)
            f.txtBackupSchLoc.Text = w.TempFolder()
            f.btnFullbackup.PerformClick()
            f.brnIncBackup.PerformClick()
            Assert.Equal({"frmUserInformation", "ScheduleForm", "frmUserInformation", "ScheduleForm"}, d.Windows)
            Dim cron As String = w.Crontab()
            Assert.Contains("dvScheduleBackup.exe' '\F'", cron)
            Assert.Contains("dvScheduleBackup.exe' '\I'", cron)
            f.btnCancelMain.PerformClick()
            f.btnIncreCancel.PerformClick()
            Assert.DoesNotContain("dvScheduleBackup.exe", w.Crontab())
            Assert.True(f.hypLnkBackupWarning.Visible)
            f.hypLnkBackupWarning.ShowBrowser()
            Assert.Equal("FrmBackupWarning", d.Windows.Last())
            Assert.False(f.hypLnkBackupWarning.Visible)
        End Using
    End Sub

    ''' <summary>Runs the task under the signed-in account, keeps the offered schedule, asks not to be warned again.</summary>
    Private Shared Sub Schedule(ByVal dlg As Form)
        If TypeOf dlg Is frmUserInformation Then
            CType(dlg, frmUserInformation).chkSkipBackup.Checked = True
            CType(dlg, frmUserInformation).cmdOK.PerformClick()
        ElseIf TypeOf dlg Is FrmBackupWarning Then
            CType(dlg, FrmBackupWarning).chkDontShow.Checked = True
            CType(dlg, FrmBackupWarning).cmdOK.PerformClick()
        Else
            AllControls(dlg).OfType(Of Button)().First(Function(b) b.Name = "ok").PerformClick()
        End If
    End Sub

    <Fact>
    Public Sub S21_RestoreOfABackupThatFailsVerificationIsRefused()
        Dim folder As String = w.TempFolder()
        Dim full As String = Directory.CreateDirectory(Path.Combine(folder, "Melranex backup 01-Jan-2026 10.00", "Full")).FullName
        File.WriteAllText(Path.Combine(full, "01-Jan-2026 10.00.bak"), "not a backup")
        SuiteDatabase.SetValue("backupflag", "manual")
        SuiteDatabase.SetValue("Full_backuplocation", folder)
        Using f As frmServer = w.Open("RESTORE"), d As New MainWindowS17S26Dialogs(Sub(dlg) CType(dlg, frmRestoreLog).cmdOK.PerformClick())
            Assert.Equal(1, f.cmbFullRestoreFile.Properties.Items.Count)
            f.btnRestore.PerformClick()
            Assert.Equal({"frmRestoreLog"}, d.Windows)
        End Using
        Assert.Equal(1, CInt(w.Db.Scalar("SELECT COUNT(*) FROM USERMASTER WHERE USERID='UR0001'")))
    End Sub

    <Fact>
    Public Sub S21_FullThenIncrementalRestoreBringsTheBackedUpRowsBack()
        BackupNow()
        ' The documents folder as setup makes it, apart from SQL Server's own files.
        Dim docs As String = Directory.CreateDirectory(Path.Combine(w.TempFolder(), "DVSB Data", "DB")).Parent.FullName
        Directory.CreateDirectory(Path.Combine(docs, FSname))
        SuiteDatabase.SetValue("DocsLocation", docs)
        Try
            w.Db.Exec("DELETE FROM USERMASTER WHERE USERID='UR0001'")
            Restore(Nothing)
            Assert.True(File.Exists(Path.Combine(docs, "DB", "DVSB.mdf")))
            Assert.Equal(1, CInt(w.Db.Scalar("SELECT COUNT(*) FROM USERMASTER WHERE USERID='UR0001'")))

            ' A scheduled full backup, a change, a scheduled incremental one, then the row lost.
            SuiteDatabase.SetValue("schBackupLocation", w.TempFolder())
            SuiteDatabase.SetValue("backupflag", "sch")
            ScheduledBackup("\F")
            w.Db.Exec("UPDATE USERMASTER SET EMAIL='after.full@example.test' WHERE USERID='UR0001'")
            ScheduledBackup("\I")
            w.Db.Exec("DELETE FROM USERMASTER WHERE USERID='UR0001'")
            Restore(0)
            Assert.Equal("after.full@example.test", CStr(w.Db.Scalar("SELECT EMAIL FROM USERMASTER WHERE USERID='UR0001'")))
        Finally
            SuiteDatabase.SetValue("DocsLocation", w.Db.DataDir)
        End Try
    End Sub

    <Fact>
    Public Sub S11_MoveRepositoryCopiesTheDatabaseAndDocumentsThere()
        ' The repository as setup lays it out: "DVSB Data" holding DB (data and log files) and the store.
        Dim docs As String = Directory.CreateDirectory(Path.Combine(w.TempFolder(), "DVSB Data", "DB")).Parent.FullName
        Using con As New Data.SqlClient.SqlConnection(w.Db.ConnectionString("master", "sa", SuiteDatabase.SaPassword)), cmd As New Data.SqlClient.SqlCommand("ALTER DATABASE DVSB SET SINGLE_USER WITH ROLLBACK IMMEDIATE EXEC sp_detach_db 'DVSB'", con)
            con.Open()
            cmd.ExecuteNonQuery()
            For Each name As String In {"DVSB.mdf", "DVSB_log.ldf"}
                File.Move(Path.Combine(w.Db.DataDir, name), Path.Combine(docs, "DB", name))
            Next
            Directory.Move(Path.Combine(w.Db.DataDir, FSname), Path.Combine(docs, FSname))
            cmd.CommandText = "EXEC sp_attach_db 'DVSB', @P0, @P1"
            cmd.Parameters.AddWithValue("@P0", Path.Combine(docs, "DB", "DVSB.mdf"))
            cmd.Parameters.AddWithValue("@P1", Path.Combine(docs, "DB", "DVSB_log.ldf"))
            cmd.ExecuteNonQuery()
        End Using
        ' The detach ended every session: the pools and the program's connection start anew.
        Data.SqlClient.SqlConnection.ClearAllPools()
        objDB = New DBOperation.clsSQLDBOperation(connectionString)
        SuiteDatabase.SetValue("DocsLocation", docs)
        w.Db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID,FOLDERNAME) VALUES ('FD9300001','Moved')")
        Dim users As Integer = CInt(w.Db.Scalar("SELECT COUNT(*) FROM USERMASTER WHERE DELFLAG='1'"))
        Dim target As String = w.TempFolder()
        ' The folder is chosen in the folder browser, then the move is confirmed.
        Using f As frmServer = w.Open("REPOSITORY"), d As New MainWindowS17S26Dialogs(Sub(dlg) ChooseFolder(dlg, target))
            Assert.True(f.cmdRepLocation.Visible)
            f.cmdRepLocation.PerformClick()
            Assert.Equal({Message("ER7"), Message("ER10")}, d.Messages)
            ' The program joins the folder and "DVSB Data" with a backslash, which Mono maps.
            Assert.Equal(target & "\DVSB Data", f.txtRepository.Text)
            ' The move ended the window's session; the same window moves it on and lists the users.
            target = w.TempFolder()
            f.cmdRepLocation.PerformClick()
            Assert.Equal({Message("ER7"), Message("ER10"), Message("ER7"), Message("ER10")}, d.Messages)
            f.tpUsers.PageVisible = True : f.tcServer.SelectedTabPage = f.tpUsers
            Assert.Equal(users, f.gvUsers.RowCount)
        End Using
        Data.SqlClient.SqlConnection.ClearAllPools()
        Assert.Equal(target & "\DVSB Data", Reg("DocsLocation"))
        Dim moved As String = Path.Combine(target, "DVSB Data")
        Assert.Equal(Path.Combine(moved, "DB", "DVSB.mdf"), CStr(w.Db.Scalar("SELECT FILENAME FROM MASTER..SYSDATABASES WHERE NAME='DVSB'")))
        Assert.True(Directory.Exists(Path.Combine(moved, FSname)))
        Assert.Equal(1, CInt(w.Db.Scalar("SELECT COUNT(*) FROM FOLDERSTRUCTURE WHERE FOLDERID='FD9300001'")))
    End Sub

    ''' <summary>Chooses the folder in Mono's folder browser (the window FolderBrowserDialog shows) and presses OK.</summary>
    Private Shared Sub ChooseFolder(ByVal dlg As Form, ByVal folder As String)
        If dlg.GetType().Name <> "DialogForm" Then Return
        Dim browser As Object = dlg.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg)
        CType(browser, FolderBrowserDialog).SelectedPath = folder
        dlg.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>Restores the listed full set (and the given incremental one) from the RESTORE tab.</summary>
    Private Sub Restore(ByVal increment As Integer?)
        Using f As frmServer = w.Open("RESTORE"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            Assert.Equal(1, f.cmbFullRestoreFile.Properties.Items.Count)
            ' The set's increments are offered (the box is enabled) whatever order the folders are listed in.
            Assert.Equal(increment.HasValue, f.cmbIncRestoreFile.Enabled)
            If increment.HasValue Then f.cmbIncRestoreFile.SelectedIndex = increment.Value
            f.btnRestore.PerformClick()
            MainWindowS17S26Dialogs.WaitFor(Function() d.Messages.Count > 0, 120)
            Assert.Equal({Message("BR49")}, d.Messages)
            ' The restore thread ends by starting the services again (Start_Service marks the alert flag).
            SuiteDatabase.SetValue("SendServiceAlert", "")
            MainWindowS17S26Dialogs.WaitFor(Function() SuiteDatabase.GetValue("SendServiceAlert") = "TRUE")
        End Using
        ' The restore ended the test's pooled sessions, as SQL Server does.
        Data.SqlClient.SqlConnection.ClearAllPools()
    End Sub

    ''' <summary>dvScheduleBackup.exe run as the scheduled task runs it.</summary>
    Private Shared Sub ScheduledBackup(ByVal flag As String)
        Dim exe As String = SuiteDatabase.FindUp("out", "dvScheduleBackup.exe")
        Using p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ """ & flag & """") With {.UseShellExecute = False})
            Assert.True(p.WaitForExit(120000))
        End Using
        ' Mono keeps this process's view of the key: the set the program recorded is taken into it.
        SuiteDatabase.SetValue("scheduleBackupLocation", SuiteDatabase.GetValue("scheduleBackupLocation"))
    End Sub

    <Fact>
    Public Sub S22_SmtpSettingsTestMailAndAlerts()
        Dim smtp As New SmtpListener()
        Using f As frmServer = w.Open("EMAILSETUP"), d As New MainWindowS17S26Dialogs(Sub(dlg)
                                                                                        CType(dlg, frmRecepientAddress).txtEmail.Text = "admin@example.com"
                                                                                        dlg.DialogResult = DialogResult.OK
                                                                                    End Sub)
            f.btnSaveSMTP.PerformClick()
            f.txtSenderName.Text = "Server"
            f.txtSender.Text = "server@example.com"
            f.txtSMTPName.Text = "127.0.0.1"
            f.txtPortNo.Text = CStr(smtp.Port)
            f.txtSMTPUserName.Text = "mailer"
            f.txtSMTPPwd.Text = "secret"
            f.btnSaveSMTP.PerformClick()
            f.btnTest.PerformClick()
            smtp.WaitDone()
            Assert.Equal({Message("EA9"), Message("EA13")}, d.Messages)
            Assert.Contains("<admin@example.com>", smtp.Recipients)
        End Using
        Assert.Equal("127.0.0.1", CStr(w.Db.Scalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='SMTPHOST'")))
        Using f As frmServer = w.Open("EMAILALERT"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.chkEnableEmailAlerts.Checked = True
            f.txtEmailCheckFreq.Text = "15"
            MainWindowS17S26Dialogs.Raise(f.txtEmailCheckFreq, "OnValidating", New ComponentModel.CancelEventArgs())
            f.txtTO.Text = "alerts@example.com"
            f.chkAlertServiceDown.Checked = True
            f.btnApplyEmailAlert.PerformClick()
            f.chkClientSideAlert.Checked = True
            f.btnBroadcast.PerformClick()
            Assert.Equal({"frmBroadcastEmail"}, d.Windows)
        End Using
        Assert.Equal("15", Reg("EMAILCHECKFREQ"))
        Assert.Equal("alerts@example.com", CStr(w.Db.Scalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='EMAILTO'")))
        Assert.Equal("True", CStr(w.Db.Scalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='CLIENTSIDEALERT'")))
    End Sub

    <Fact>
    Public Sub S22_IncompleteSmtpSettingsAreRefused()
        Using f As frmServer = w.Open("EMAILSETUP"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.txtSender.Text = "server@example.com"
            f.txtSMTPName.Text = ""
            f.btnTest.PerformClick()
            Assert.Empty(d.Windows)
            Assert.Equal({Message("EA14")}, d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub S23_FullTextTrackingRebuildAndReload()
        Dim res = Global.Server_Application.My.Resources.Resources.ResourceManager
        Using f As frmServer = w.Open("FS"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            Assert.True(f.gvDocType.RowCount > 0)
            Assert.Equal(res.GetString("Full_Text_Lbl_Enable1"), f.lblEnableDisable.Text)
            f.cmdEnableDisable.PerformClick()
            f.cmdRebuild.PerformClick()
            f.cmdReload.PerformClick()
            Assert.Equal({Message("IN1")}, d.Messages.Take(1))
        End Using
        Using f As frmServer = w.Open("FS")
            Assert.Equal(res.GetString("Full_Text_Lbl_Disable1"), f.lblEnableDisable.Text)
            Assert.True(f.gvDocType.RowCount > 0)
            f.cmdEnableDisable.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub S24_ExportWritesTheRepositoryToAFolder()
        w.Db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID,FOLDERNAME) VALUES ('FD9200001','Cabinet')")
        w.Db.Exec("INSERT INTO CONTAINER (FILEID,FILENAME,FOLDERID,DOCUMENTTYPE,DOCUMENT) VALUES ('FL9200001','a.txt','FD9200001','0',0x68656C6C6F)")
        Dim folder As String = w.TempFolder()
        Using f As frmServer = w.Open("EX"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.txtExportLocation.Text = folder
            f.cmdExport.PerformClick()
        End Using
        Assert.Equal("hello", File.ReadAllText(Path.Combine(folder, "Melranex", "Cabinet", "a.txt")))
    End Sub

    <Fact>
    Public Sub S24_ScheduledExportNeedsAFolderAndTheAccountsPassword()
        Dim folder As String = w.TempFolder()
        Using f As frmServer = w.Open("EX"), d As New MainWindowS17S26Dialogs(
                Sub(dlg)
                    ChooseFolder(dlg, folder)
                    Dim account = TryCast(dlg, frmUserInformation)
                    If account Is Nothing Then Return
                    account.txtPassword.Text = "not the password"
                    account.cmdOK.PerformClick()
                    account.SimpleButton1.PerformClick()
                End Sub)
            f.txtScheExport.Text = ""
            f.cmdSetExpSchedule.PerformClick()
            f.cmdScheExpLocation.PerformClick()
            Assert.Equal(folder, Reg("schadvExportPath"))
            f.cmdSetExpSchedule.PerformClick()
            Assert.Equal({Message("EX1"), Message("BR17"), Message("UL1")}, d.Messages)
            Assert.Equal({"DialogForm", "frmUserInformation"}, d.Windows)
        End Using
        Assert.DoesNotContain("dvExport.exe", w.Crontab())
    End Sub

    <Fact>
    Public Sub S24_RetentionModuleOpens()
        Using f As frmServer = w.Open("RT"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.cmdRetentionOpen.PerformClick()
            MainWindowS17S26Dialogs.WaitFor(Function() d.Windows.Count > 0, 10)
            Assert.NotEmpty(d.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub S25_ReportsShowAPrintPreview()
        Using f As frmServer = w.Open("Reports"), d As New MainWindowS17S26Dialogs(Sub(dlg) dlg.Close())
            f.chkAssignProfile.SelectedIndex = 0
            For Each b As Button In {f.btnExtReport, f.btnCabinetReport, f.btnOCRReport, f.cmdOwnerReport, f.btnCheckedoutReport, f.btnAssignedProfileReport, f.btnVersionReport, f.btnCheckoutFileReport}
                Dim shown As Integer = d.Windows.Count
                b.PerformClick()
                MainWindowS17S26Dialogs.WaitFor(Function() d.Windows.Count > shown AndAlso Application.OpenForms.Count = 1, 10)
                Assert.True(d.Windows.Count = shown + 1, b.Name & " showed no preview")
            Next
            Assert.Equal(Enumerable.Repeat("PrintPreviewFormEx", 8), d.Windows)
        End Using
    End Sub

    <Fact>
    Public Sub S26_HelpLinksAndAbout()
        Using f As frmServer = w.Open("HP")
            f.lnkOnlineHelp.ShowBrowser()
            f.lnkFullText.ShowBrowser()
            Assert.Contains("5.7.1025", f.lblAbout.Text)
        End Using
        Dim urls As String() = w.OpenedUrls()
        Assert.Equal(2, urls.Length)
        Assert.Equal("http://www.vendor.example/redir/sb/fulltextindexing.TS.redir.htm", urls(1))
    End Sub

End Class
