Imports System.IO
Imports Server_Application
Imports R = Server_Application.My.Resources.Resources
Imports F = ServerApplication.Tests.MainWindowS10S16Fixture

''' <summary>Jobs S10-S16 of the server manager's main window (shared/JOBS.md), through the window.</summary>
Public Class MainWindowS10S16Tests
    Implements IClassFixture(Of MainWindowS10S16Fixture)

    Private ReadOnly fx As MainWindowS10S16Fixture

    Public Sub New(ByVal fixture As MainWindowS10S16Fixture)
        fx = fixture
        strConnectMode = "1"
        strUserId = "UR0001"
        strNoOfUsers = TRIAL_USER
    End Sub

    Private Shared Sub Focus(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView, ByVal column As String, ByVal value As Object)
        For i As Integer = 0 To view.RowCount - 1
            If CStr(view.GetRowCellValue(i, column)) = CStr(value) Then
                view.FocusedRowHandle = i
                view.SelectRow(i)
                Return
            End If
        Next
        Throw New InvalidOperationException(value & " not in the grid")
    End Sub

    ' ---- S10 services ----

    <Fact>
    Public Sub S10_StartAndStopAllServices()
        Using frm As frmServer = fx.OpenWindow("Services")
            frm.btnStartAll.PerformClick()
            Assert.Equal(4, CInt(F.Service("MelranexJobs").Status))
            Assert.Equal(4, CInt(F.Service("MelranexFileServer").Status))
            Assert.Equal(R.ServiceStatus_Running, CStr(frm.gvServices.GetRowCellValue(0, "Status")))
            Dim seen = F.Answering(Sub() frm.btnStopAll.PerformClick(), Function(d) DialogResult.Yes)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("SR1")))
            Assert.Equal(1, CInt(F.Service("MelranexJobs").Status))
            Assert.Equal(R.ServiceStatus_Stopped, CStr(frm.gvServices.GetRowCellValue(0, "Status")))
        End Using
    End Sub

    <Fact>
    Public Sub S10_StartStopRestartOneService()
        Using frm As frmServer = fx.OpenWindow("Services")
            frm.gvServices.FocusedRowHandle = 2
            F.Handler(frm, "btnStart_Click")
            Assert.Equal(4, CInt(F.Service("MelranexJobs").Status))
            ' Start on a row already running changes nothing and leaves no wait cursor behind.
            frm.gvServices.FocusedRowHandle = 2
            F.Handler(frm, "btnStart_Click")
            Assert.NotEqual(Cursors.WaitCursor, Cursor.Current)
            frm.gvServices.FocusedRowHandle = 2
            F.Answering(Sub() F.Handler(frm, "btnRestart_Click"), Function(d) DialogResult.Yes)
            Assert.Equal(4, CInt(F.Service("MelranexJobs").Status))
            ' Stop as a pointer does: after a refresh with another row focused, the Jobs row's Stop cell is clicked.
            frm.gvServices.FocusedRowHandle = 0
            frm.service_status()
            Dim shown As DataGridView = frm.gcServices.Controls.OfType(Of DataGridView)().First()
            ' The icon columns show at their MinWidth or wider, and the row fits the grid: no horizontal scrolling.
            For Each icon In {"Change", "Start", "Stopped", "Restart"}
                Assert.InRange(shown.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName = icon).Width, frm.gvServices.Columns(icon).MinWidth, 100)
            Next
            Assert.InRange(shown.Columns.Cast(Of DataGridViewColumn)().Sum(Function(c) c.Width), 1, shown.ClientSize.Width - If(shown.RowHeadersVisible, shown.RowHeadersWidth, 0))
            Dim stopCell As DataGridViewCell = shown.Rows(2).Cells.Cast(Of DataGridViewCell)().First(Function(c) c.OwningColumn.DataPropertyName = "Stopped")
            shown.CurrentCell = stopCell
            Dim seen = F.Answering(Sub() GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(shown, {New DataGridViewCellEventArgs(stopCell.ColumnIndex, 2)}), Function(d) DialogResult.Yes)
            Assert.Single(seen)
            Assert.Equal(1, CInt(F.Service("MelranexJobs").Status))
        End Using
    End Sub

    <Fact>
    Public Sub S10_ChangeLogonOfAService()
        Using frm As frmServer = fx.OpenWindow("Services")
            frm.gvServices.FocusedRowHandle = 2
            Dim seen = F.Answering(Sub() F.Handler(frm, "btnChangeLogon_Click"), Function(d) DialogResult.Cancel)
            Assert.Contains(seen, Function(s) s.StartsWith("frmSrvChangeLogon"))
        End Using
    End Sub

    <Fact>
    Public Sub S10_LogOutAndInAgain()
        fx.Db.Exec("UPDATE USERMASTER SET PASSWARD=@P0 WHERE USERID='UR0001'", DVCommon.ModMain.Encrypt("Adm#1", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
        Using frm As frmServer = fx.OpenWindow("Services")
            Assert.True(frm.dvpNotifyIcon.Visible)
            Dim modeWhileAsked As String = Nothing
            Dim seen = F.Answering(Sub() frm.btnLogout.PerformClick(),
                                   Function(d)
                                       Dim login = TryCast(d, frmLogin)
                                       If login Is Nothing Then Return DialogResult.OK
                                       modeWhileAsked = CStr(strConnectMode)
                                       login.txtUserName.Text = "admin" : login.txtPassword.Text = "Adm#1"
                                       F.Click(login.cmdLogin)
                                       Return Nothing
                                   End Function)
            Assert.Equal("3", modeWhileAsked)
            Assert.Equal("1", CStr(strConnectMode))
            Assert.Equal("False", F.Reg("RemPass"))
            Assert.True(frm.Visible, String.Join(" / ", seen))
        End Using
    End Sub

    ' ---- S11 repository ----

    <Fact>
    Public Sub S11_RepositorySettingsAndOptimisationInterval()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node15)
            Assert.Contains(fx.Db.Port.ToString, frm.txtDatabase.Text)
            Assert.Equal(SuiteDatabase.DBName, frm.lblDatabase_summary.Text)
            Assert.Equal(Path.GetDirectoryName(fx.Db.DataDir), frm.txtDocsLocation1.Text)
            frm.cmbOptInterval.SelectedIndex = 1
            Application.DoEvents()
            Assert.Equal("30", F.Reg("optimizeDays"))
        End Using
    End Sub

    <Fact>
    Public Sub S11_ChangeTheDatabaseConnection()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node15)
            Dim seen = F.Answering(Sub() frm.btnDatabse.PerformClick(),
                        Function(d)
                            Dim c = TryCast(d, frmDBChange)
                            If c Is Nothing Then Return DialogResult.OK
                            c.txtInstanceName.Text = "127.0.0.1," & fx.Db.Port : c.txtDBUser.Text = "sa" : c.txtpwd.Text = SuiteDatabase.SaPassword
                            F.Handler(c, "lnkVerify_OpenLink")
                            c.ledatabase.EditValue = SuiteDatabase.DBName
                            F.Click(c.btnOk)
                            Return Nothing
                        End Function)
            Assert.True(F.Reg("DBUser") = "sa", String.Join(" / ", seen))
            Assert.Equal(SuiteDatabase.SaPassword, DVsa)
            Assert.Contains("User ID=DVSBSA;password=" & SuiteDatabase.SaPassword, connectionString)
            Assert.Equal(1, CInt(objDB.cmdExecuteScalar("SELECT COUNT(*) FROM USERMASTER WHERE USERID='UR0001'", False)))
        End Using
    End Sub

    <Fact>
    Public Sub S11_ChangeDatabaseRefusesALoginOrADatabaseThatFails()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node15)
            Dim seen = F.Answering(Sub() frm.btnDatabse.PerformClick(),
                        Function(d)
                            Dim c = TryCast(d, frmDBChange)
                            If c Is Nothing Then Return DialogResult.OK
                            ' Run after this answer returns, so that the timer answers the message boxes the steps show.
                            c.BeginInvoke(New MethodInvoker(Sub()
                                                                c.txtInstanceName.Text = "127.0.0.1," & fx.Db.Port : c.txtDBUser.Text = "sa" : c.txtpwd.Text = "pw;rd"
                                                                F.Handler(c, "hlSAValidate_OpenLink")
                                                                c.txtpwd.Text = SuiteDatabase.SaPassword
                                                                F.Handler(c, "lnkVerify_OpenLink")
                                                                c.ledatabase.EditValue = "master"
                                                                F.Handler(c, "btnOk_Click")
                                                                c.DialogResult = DialogResult.Cancel
                                                            End Sub))
                            Return Nothing
                        End Function)
            Assert.Equal(1, seen.LongCount(Function(s) s.Contains(F.Msg("SE12"))))
            Assert.Equal(2, seen.LongCount(Function(s) s.Contains(F.Msg("CR3"))))
            Assert.Equal(SuiteDatabase.DBName, F.Reg("DBName"))
        End Using
    End Sub

    <Fact>
    Public Sub S11_StartWithWindows()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node15)
            frm.chkStartup.Checked = True
            Dim run As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Dim hklmRun As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Dim value As String = CStr(If(hklmRun?.GetValue("DVSMBSvr"), run?.GetValue("DVSMBSvr")))
            Assert.Contains("dvSvrMgr.exe", value)
            Assert.Contains("""S""", value)
        End Using
    End Sub

    ' ---- S12 users, groups, directory ----

    <Fact>
    Public Sub S12_AddEditAndDeleteAUser()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node4)
            F.Answering(Sub() frm.cmdAddUser.PerformClick(),
                        Function(d)
                            Dim u = TryCast(d, frmUser)
                            If u Is Nothing Then Return DialogResult.OK
                            u.txtUserName.Text = "clerk" : u.txtFullName.Text = "A Clerk" : u.txtPassword.Text = "pw1" : u.txtConfirm.Text = "pw1"
                            F.Click(u.cmdOK)
                            Return Nothing
                        End Function)
            Dim uid As String = CStr(fx.Db.Scalar("SELECT USERID FROM USERMASTER WHERE USERNAME='clerk' AND DELFLAG='1'"))
            Assert.NotNull(uid)
            Focus(frm.gvUsers, "USERID", uid)
            F.Answering(Sub() frm.cmdEditUser.PerformClick(),
                        Function(d)
                            Dim u = TryCast(d, frmUser)
                            If u Is Nothing Then Return DialogResult.OK
                            u.txtFullName.Text = "The Clerk"
                            F.Click(u.cmdOK)
                            Return Nothing
                        End Function)
            Assert.Equal("The Clerk", CStr(fx.Db.Scalar("SELECT FULLNAME FROM USERMASTER WHERE USERID='" & uid & "'")))
            fx.Db.Exec("UPDATE USERMASTER SET LOGIN='1', COMPUTERNAME='far-pc' WHERE USERID IN ('UR0001', @P0)", uid)
            Focus(frm.gvUsers, "USERID", uid)
            F.Answering(Sub() frm.cmdDeleteUser.PerformClick(), Function(d) DialogResult.Yes)
            Assert.Equal("0", CStr(fx.Db.Scalar("SELECT DELFLAG FROM USERMASTER WHERE USERID='" & uid & "'")))
            Assert.Equal("0", CStr(fx.Db.Scalar("SELECT LOGIN FROM USERMASTER WHERE USERID='" & uid & "'")))
            Assert.Equal("1", CStr(fx.Db.Scalar("SELECT LOGIN FROM USERMASTER WHERE USERID='UR0001'")))
            fx.Db.Exec("UPDATE USERMASTER SET LOGIN='0' WHERE USERID='UR0001'")
        End Using
    End Sub

    <Fact>
    Public Sub S12_AdministratorCannotBeDeleted()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node4)
            Focus(frm.gvUsers, "USERID", "UR0001")
            Dim seen = F.Answering(Sub() frm.cmdDeleteUser.PerformClick(), Function(d) DialogResult.OK)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("GU16")))
            Assert.Equal("1", CStr(fx.Db.Scalar("SELECT DELFLAG FROM USERMASTER WHERE USERID='UR0001'")))
        End Using
    End Sub

    <Fact>
    Public Sub S12_UserLimitRefusesAnotherUser()
        strNoOfUsers = CShort(fx.Db.Scalar("SELECT COUNT(*) FROM USERMASTER WHERE DELFLAG='1'"))
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node4)
            Dim seen = F.Answering(Sub() frm.cmdAddUser.PerformClick(), Function(d) DialogResult.OK)
            Assert.Equal(1, seen.Count)
            Assert.Contains(F.Msg("GU18"), seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub S12_AddEditAndDeleteAGroup()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node5)
            F.Answering(Sub() frm.cmdAddGroup.PerformClick(),
                        Function(d)
                            Dim g = TryCast(d, frmGroup)
                            If g Is Nothing Then Return DialogResult.OK
                            g.txtGroupName.Text = "Clerks" : g.txtGroupDesc.Text = "front desk"
                            F.Click(g.cmdOK)
                            Return Nothing
                        End Function)
            Dim gid As String = CStr(fx.Db.Scalar("SELECT GROUPID FROM GROUPMASTER WHERE GROUPNAME='Clerks'"))
            Assert.NotNull(gid)
            Focus(frm.gvGroup, "GROUPID", gid)
            F.Answering(Sub() frm.cmdEditGroup.PerformClick(),
                        Function(d)
                            Dim g = TryCast(d, frmGroup)
                            If g Is Nothing Then Return DialogResult.OK
                            g.txtGroupDesc.Text = "back office"
                            F.Click(g.cmdOK)
                            Return Nothing
                        End Function)
            Assert.Equal("back office", CStr(fx.Db.Scalar("SELECT GROUPDESC FROM GROUPMASTER WHERE GROUPID='" & gid & "'")))
            Focus(frm.gvGroup, "GROUPID", gid)
            F.Answering(Sub() frm.cmdDeleteGroup.PerformClick(), Function(d) DialogResult.Yes)
            Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM GROUPMASTER WHERE GROUPID='" & gid & "'")))
            Focus(frm.gvGroup, "GROUPID", "GR0001")
            Dim seen = F.Answering(Sub() frm.cmdDeleteGroup.PerformClick(), Function(d) DialogResult.OK)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("GU1")))
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM GROUPMASTER WHERE GROUPID='GR0001'")))
        End Using
    End Sub

    <Fact>
    Public Sub S12_DirectoryUsersNeedTheDirectoryEnabledAndReachable()
        SuiteDatabase.SetValue("ADEnabled", "False")
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node4)
            frm.tcUsers.SelectedTabPage = frm.tpADUsers
            Dim seen = F.Answering(Sub() frm.cmdAddADUsers.PerformClick(), Function(d) DialogResult.OK)
            Assert.True(seen.Any(Function(s) s.Contains(F.Msg("GU27"))), frm.cmdAddADUsers.Visible & " " & frm.cmdAddADUsers.Enabled & " " & String.Join(" / ", seen))
            F.Visit(frm, R.frmServer_trvLeft_Node6)
            Dim ad As frmActivedirectoySetting = Nothing
            seen = F.Answering(Sub() frm.chkEnableAD.Checked = True,
                               Function(d)
                                   If TypeOf d Is frmActivedirectoySetting Then
                                       ad = DirectCast(d, frmActivedirectoySetting)
                                       ad.txtDomain.Text = "example.test" : ad.txtServer.Text = "127.0.0.1" : ad.txtPort.Text = "1"
                                       ad.txtUser.Text = "reader" : ad.txtPwd.Text = "pw"
                                       F.Click(ad.cmdOK)
                                       Return Nothing
                                   End If
                                   ' The directory refused the bind: the settings dialog is left with Cancel.
                                   ad.BeginInvoke(New MethodInvoker(Sub() ad.cmdCancel.PerformClick()))
                                   Return DialogResult.OK
                               End Function)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("GU29")))
            Assert.False(frm.chkEnableAD.Checked)
            Assert.Equal("False", F.Reg("ADEnabled"))
        End Using
    End Sub

    <Fact>
    Public Sub S12_DirectoryIsConnectedItsUsersAddedAndItIsTurnedOff()
        SuiteDatabase.SetValue("ADEnabled", "False")
        Using dir As New DirectoryServer(), frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node6)
            Dim seen = F.Answering(Sub() frm.chkEnableAD.Checked = True,
                                   Function(d)
                                       Dim ad = TryCast(d, frmActivedirectoySetting)
                                       If ad Is Nothing Then Return DialogResult.OK
                                       ad.txtDomain.Text = "example.test" : ad.txtServer.Text = "127.0.0.1" : ad.txtPort.Text = dir.Port.ToString
                                       ad.txtUser.Text = DirectoryServer.Admin : ad.txtPwd.Text = DirectoryServer.AdminPassword
                                       F.Click(ad.cmdOK)
                                       Return Nothing
                                   End Function)
            Assert.True(F.Reg("ADEnabled") = "True", String.Join(" / ", seen))
            Assert.Equal("127.0.0.1", frm.lblADServertxt.Text)
            ' The directory's users but those the repository has already (admin) are offered.
            F.Visit(frm, R.frmServer_trvLeft_Node4)
            frm.tcUsers.SelectedTabPage = frm.tpADUsers
            Dim offered As New List(Of String)
            seen = F.Answering(Sub() frm.cmdAddADUsers.PerformClick(),
                               Function(d)
                                   Dim add = TryCast(d, frmAddADUsers)
                                   If add Is Nothing Then Return DialogResult.Yes
                                   For h As Integer = 0 To add.gvADUsers.RowCount - 1
                                       offered.Add(CStr(add.gvADUsers.GetRowCellValue(h, "USERNAME")))
                                   Next
                                   F.Click(add.cmdAdd)
                                   Return Nothing
                               End Function)
            Assert.Equal({"ann"}, offered)
            Dim added As DataTable = fx.Db.Table("SELECT FULLNAME,EMAIL,AUTHENTICATION FROM USERMASTER WHERE USERNAME='ann' AND DELFLAG='1'")
            Assert.Equal({"Ann Lee", "ann@example.test", "1"}, added.Rows(0).ItemArray.Select(Function(v) v.ToString()))
            ' Turning the directory off forgets its settings.
            F.Visit(frm, R.frmServer_trvLeft_Node6)
            F.Answering(Sub() frm.chkEnableAD.Checked = False, Function(d) DialogResult.OK)
            Assert.Equal("False", F.Reg("ADEnabled"))
            Assert.Equal("", F.Reg("ADServer"))
        End Using
    End Sub

    ' ---- S13 profiles and indexes ----

    <Fact>
    Public Sub S13_AddIndexAndProfileThenDeleteThem()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node7)
            frm.tcProfileProperty.SelectedTabPage = frm.XtraTabPage3
            Dim seen = F.Answering(Sub() frm.cmdAddProp.PerformClick(),
                        Function(d)
                            Dim p = TryCast(d, frmAddProperties)
                            If p Is Nothing Then Return DialogResult.OK
                            p.txtProperty.Text = "Invoice No" : p.rdgprop.SelectedIndex = 0 : p.cmbData.SelectedIndex = 0
                            F.Click(p.cmdSave)
                            Return Nothing
                        End Function)
            Dim pid As String = CStr(fx.Db.Scalar("SELECT PROPERTYID FROM PROPERTIES WHERE UPPER(PROPERTYNAME)='INVOICE NO'"))
            Assert.True(pid IsNot Nothing, String.Join(" / ", seen))
            frm.tcProfileProperty.SelectedTabPage = frm.XtraTabPage1
            seen = F.Answering(Sub() frm.cmdAddProf.PerformClick(),
                        Function(d)
                            Dim p = TryCast(d, frmAddProfile)
                            If p Is Nothing Then Return DialogResult.OK
                            p.txtProfile.Text = "Invoices"
                            Focus(p.gvAvailProp, "PROPERTYID", pid)
                            p.cmdAdd.PerformClick()
                            F.Click(p.cmdSave)
                            Return Nothing
                        End Function)
            Dim prf As String = CStr(fx.Db.Scalar("SELECT PROFILEID FROM PROFILE WHERE PROFILENAME='Invoices'"))
            Assert.True(prf IsNot Nothing, String.Join(" / ", seen))
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM PROFILEPROPERTIES WHERE PROFILEID='" & prf & "' AND PROPERTYID='" & pid & "'")))

            Focus(frm.gvProfile, "PROFILEID", prf)
            F.Answering(Sub() frm.cmdEditProf.PerformClick(),
                        Function(d)
                            Dim p = TryCast(d, frmAddProfile)
                            If p Is Nothing Then Return DialogResult.OK
                            p.txtDescr.Text = "Supplier invoices"
                            F.Click(p.cmdSave)
                            Return Nothing
                        End Function)
            Assert.Equal("Supplier invoices", CStr(fx.Db.Scalar("SELECT PROFILEDESC FROM PROFILE WHERE PROFILEID='" & prf & "'")))

            ' An index a profile uses is refused.
            frm.tcProfileProperty.SelectedTabPage = frm.XtraTabPage3
            Focus(frm.gvProperty, "PROPERTYID", pid)
            seen = F.Answering(Sub() frm.cmdDelProp.PerformClick(), Function(d) DialogResult.OK)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("PP3")))

            ' A profile in use asks first; Cancel keeps it, OK gives its folders the default profile.
            fx.Db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID, FOLDERNAME, PROFID) VALUES ('FD9000001', 'Box', @P0)", prf)
            frm.tcProfileProperty.SelectedTabPage = frm.XtraTabPage1
            Focus(frm.gvProfile, "PROFILEID", prf)
            seen = F.Answering(Sub() frm.cmdDeleteProf.PerformClick(), Function(d) DialogResult.Cancel)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("PP1")))
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM PROFILE WHERE PROFILEID='" & prf & "'")))
            Focus(frm.gvProfile, "PROFILEID", prf)
            F.Answering(Sub() frm.cmdDeleteProf.PerformClick(), Function(d) DialogResult.OK)
            Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM PROFILE WHERE PROFILEID='" & prf & "'")))
            Assert.Equal("PF0001", CStr(fx.Db.Scalar("SELECT PROFID FROM FOLDERSTRUCTURE WHERE FOLDERID='FD9000001'")))

            frm.tcProfileProperty.SelectedTabPage = frm.XtraTabPage3
            Focus(frm.gvProperty, "PROPERTYID", pid)
            seen = F.Answering(Sub() frm.cmdDelProp.PerformClick(), Function(d) DialogResult.Yes)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("PP12")))
            Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM PROPERTIES WHERE PROPERTYID='" & pid & "'")))
        End Using
    End Sub

    <Fact>
    Public Sub S13_DefaultProfileCannotBeDeleted()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node7)
            Focus(frm.gvProfile, "PROFILEID", "PF0001")
            Dim seen = F.Answering(Sub() frm.cmdDeleteProf.PerformClick(), Function(d) DialogResult.OK)
            Assert.Contains(seen, Function(s) s.Contains(String.Format(F.Msg("PP7"), "Default")))
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM PROFILE WHERE PROFILEID='PF0001'")))
        End Using
    End Sub

    ' ---- S14 connected users ----

    <Fact>
    Public Sub S14_ListAndDisconnectAUser()
        fx.Db.Exec("INSERT INTO USERMASTER (USERID, USERNAME, DELFLAG, LOGIN, LOGINFROM, COMPUTERNAME, LOGINTIME) VALUES ('UR0900', 'remote', '1', '1', '0', 'far-pc', GETDATE())")
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node8)
            Focus(frm.gvUserList, "USERID", "UR0900")
            F.Answering(Sub() frm.btnDelete.PerformClick(), Function(d) DialogResult.Yes)
            Assert.Equal("0", CStr(fx.Db.Scalar("SELECT LOGIN FROM USERMASTER WHERE USERID='UR0900'")))
            Assert.Equal(0, frm.gvUserList.RowCount)
        End Using
    End Sub

    ' ---- S15 watch folders ----

    <Fact>
    Public Sub S15_DeleteAWatchFolderUnlessItHoldsFiles()
        fx.Db.Exec("INSERT INTO WATCHFOLDER (FOLDERNAME, FOLDERPATH, LOCAL_GLOBALWATCHFOLDER, USERID, CHECKMINUTES) VALUES ('Scans', '/tmp/scans', 1, 'UR0001', 1)")
        fx.Db.Exec("INSERT INTO WATCHFOLDER (FOLDERNAME, FOLDERPATH, LOCAL_GLOBALWATCHFOLDER, USERID, CHECKMINUTES) VALUES ('Busy', '/tmp/busy', 1, 'UR0001', 1)")
        Dim busy As Integer = CInt(fx.Db.Scalar("SELECT WFID FROM WATCHFOLDER WHERE FOLDERNAME='Busy'"))
        fx.Db.Exec("INSERT INTO WATCHFILEFOLDERSTRUCTURE (FFID, WFID, FFNAME, FOLDERHEADER) VALUES ('WF90000001', @P0, 'a.pdf', 'WF90000000')", busy)
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node9)
            Focus(frm.gvSWF, "FOLDERNAME", "Busy")
            Dim seen = F.Answering(Sub() frm.cmdDelWatchFolder.PerformClick(), Function(d) DialogResult.OK)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("WF9")))
            Focus(frm.gvSWF, "FOLDERNAME", "Scans")
            F.Answering(Sub() frm.cmdDelWatchFolder.PerformClick(), Function(d) DialogResult.Yes)
            Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM WATCHFOLDER WHERE FOLDERNAME='Scans'")))
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM WATCHFOLDER WHERE FOLDERNAME='Busy'")))
        End Using
    End Sub

    <Fact>
    Public Sub S10_TrayMenuStopsAndStartsTheServices()
        Using frm As frmServer = fx.OpenWindow("Services")
            F.Answering(Sub() F.Handler(frm, "popStopSer_ItemClick"), Function(d) DialogResult.Yes)
            Assert.Equal(1, CInt(F.Service("MelranexFileServer").Status))
            F.Answering(Sub() F.Handler(frm, "popStartSer_ItemClick"), Function(d) DialogResult.Yes)
            frm.Close()
            Assert.False(frm.Visible)
            F.Handler(frm, "dvpNotifyIcon_DoubleClick")
            Assert.True(frm.Visible)
            Assert.Equal(4, CInt(F.Service("MelranexFileServer").Status))
            Assert.Equal(4, CInt(F.Service("MelranexAlerts").Status))
        End Using
    End Sub

    <Fact>
    Public Sub S11_ChooseASkin()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node15)
            Dim skin As String = CStr(frm.gvThemes.GetRowCellValue(1, "SkinName"))
            frm.gvThemes.FocusedRowHandle = 1
            F.Handler(frm, "gvThemes_KeyDown", New KeyEventArgs(Keys.Enter), frm.gvThemes)
            F.Handler(frm, "popUpConThemes_Closed", Nothing, frm.popUpConThemes)
            Assert.Equal(skin.Replace("Default", "DevExpress"), F.Reg("Skin"))
        End Using
    End Sub

    <Fact>
    Public Sub S13_ExportAProfilesDocumentListToEachFormat()
        fx.Db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID, FOLDERNAME, PROFID) VALUES ('FD9000100', 'Ledger', 'PF0001')")
        Dim dir As String = Path.Combine(fx.Db.DataDir, "export")
        Directory.CreateDirectory(dir)
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node7)
            frm.tcProfileProperty.SelectedTabPage = frm.tcExportTo
            frm.cmbProfile.SelectedIndex = frm.cmbProfile.Properties.Items.IndexOf("Default")
            frm.FBDRepLocation.SelectedPath = dir
            For Each ext As String In {"csv", "pdf", "xls", "xlsx", "xml"}
                frm.cmbExportType.SelectedIndex = Array.IndexOf({"csv", "pdf", "xls", "xlsx", "xml"}, ext)
                Dim seen = F.Answering(Sub() frm.btnExportTo.PerformClick(), Function(d) DialogResult.OK)
                Assert.Contains(seen, Function(s) s.Contains(F.Msg("A270")))
                Assert.True(File.Exists(Path.Combine(dir, R.ExportFileName.Trim & "Default." & ext)), ext & ": " & String.Join(", ", Directory.GetFiles(dir)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub S15_NewAndEditAWatchFolder()
        fx.Db.Exec("INSERT INTO PROPERTIES (PROPERTYID, PROPERTYNAME, DATATYPE, PROPERTYFLAG) VALUES ('PR9001', 'Batch', 'TEXT', '1'), ('PR9002', 'Area', 'TEXT', '1')")
        Dim source As String = Path.Combine(fx.Db.DataDir, "inbox")
        Directory.CreateDirectory(source)
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node9)
            Dim seen = F.Answering(Sub() frm.cmdNewWatchFolder.PerformClick(),
                        Function(d)
                            Dim pick = TryCast(d, frmPropertySelect)
                            If pick IsNot Nothing Then
                                For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In pick.trvProperty.Nodes
                                    n.Checked = CStr(n("PROPERTYID")).StartsWith("PR900")
                                Next
                                F.Click(pick.btnOk)
                                Return Nothing
                            End If
                            Dim w = TryCast(d, frmWatchFolderWizard)
                            If w Is Nothing Then Return DialogResult.OK
                            w.txtName.Text = "Inbox" : w.txtwatchfolderpath.Text = source : w.RbtnDestOpt.SelectedIndex = 0
                            F.Click(w.btnNext)
                            F.Click(w.btnAdd, 700)
                            F.Click(w.btnFinish, 2500)
                            Return Nothing
                        End Function)
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM WATCHFOLDER WHERE FOLDERNAME='Inbox' AND INCLUDESUBFOL=1")))
            Assert.Equal(1, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM WATCHFOLDERPROPERTY P, WATCHFOLDER W WHERE P.WFID=W.WFID AND W.FOLDERNAME='Inbox' AND P.PROPERTYID='PR9001'")))
            Assert.True(frm.gvSWF.LocateByValue("FOLDERNAME", "Inbox") >= 0, String.Join(" / ", seen))
            Focus(frm.gvSWF, "FOLDERNAME", "Inbox")
            seen = F.Answering(Sub() frm.cmdEditWatchFolder.PerformClick(),
                        Function(d)
                            Dim w = TryCast(d, frmWatchFolderWizard)
                            If w Is Nothing Then Return DialogResult.OK
                            w.chkIncludeSubFolder.Checked = False
                            F.Click(w.btnNext)
                            ' Sorted by name downwards, Area shows last: Delete removes that row.
                            w.gvProperty.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
                            w.gvProperty.FocusedRowHandle = w.gvProperty.LocateByValue("PROPERTYNAME", "Area")
                            F.Click(w.btnDelete, 500)
                            F.Click(w.btnFinish, 1000)
                            Return Nothing
                        End Function)
            Assert.True(1 = CInt(fx.Db.Scalar("SELECT COUNT(*) FROM WATCHFOLDER WHERE FOLDERNAME='Inbox' AND INCLUDESUBFOL=0")), String.Join(" / ", seen))
            Assert.Equal({"PR9001"}, fx.Db.Table("SELECT P.PROPERTYID FROM WATCHFOLDERPROPERTY P, WATCHFOLDER W WHERE P.WFID=W.WFID AND W.FOLDERNAME='Inbox'").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
        End Using
    End Sub

    ' ---- S16 audit trail ----

    <Fact>
    Public Sub S16_QueryTheAuditTrailByEvent()
        Dim item20 As String = R.frmAudit_Events_Items19
        fx.Db.Exec("INSERT INTO AUDITEVENT (USERID, USERNAME, EVENT, FILEPATH, EVENTTIME) VALUES ('UR0001', 'admin', @P0, 'Melranex\a.pdf', GETDATE())", item20)
        fx.Db.Exec("INSERT INTO AUDITEVENT (USERID, USERNAME, EVENT, FILEPATH, EVENTTIME) VALUES ('UR0001', 'admin', @P0, 'Melranex\b.pdf', GETDATE())", R.frmAudit_Events_Items1)
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node10)
            For i As Integer = 0 To frm.chkAudit.Properties.Items.Count - 1
                If CStr(frm.chkAudit.Properties.Items(i).Description) = item20 Then frm.chkAudit.Properties.Items(i).CheckState = CheckState.Checked
            Next
            Dim rows As Integer = -1
            F.Answering(Sub() frm.btnAuditQuery.PerformClick(),
                        Function(d)
                            Dim a = TryCast(d, frmAuditNew)
                            If a IsNot Nothing Then rows = a.gvAudit.RowCount
                            Return DialogResult.OK
                        End Function)
            Assert.Equal(1, rows)
        End Using
    End Sub

    <Fact>
    Public Sub S16_PickTheWholeRepositoryWithTheOpenVaultPicker()
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node10)
            Dim seen = F.Answering(Sub() frm.btnAuditBrowse.PerformClick(),
                                   Function(d)
                                       Dim ov = TryCast(d, OpenVault.frmOpenvault)
                                       If ov Is Nothing Then Return DialogResult.OK
                                       F.Click(ov.btnOk)
                                       Return Nothing
                                   End Function)
            Assert.True(frm.txtDocsLocation.Text = "Melranex", String.Join(" / ", seen))
        End Using
    End Sub

    <Fact>
    Public Sub S16_PurgeTheAuditTrail()
        fx.Db.Exec("INSERT INTO AUDITEVENT (USERID, USERNAME, EVENT, EVENTTIME) VALUES ('UR0001', 'admin', 'old', '2001-01-01')")
        fx.Db.Exec("INSERT INTO PERMANENTDELTRAIL (USERID, EVENTTIME) VALUES ('UR0001', '2001-01-01')")
        Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node10)
            Dim seen = F.Answering(Sub() frm.btnAuditPurge.PerformClick(),
                        Function(d)
                            Dim p = TryCast(d, frmPurgeAudit)
                            If p Is Nothing Then Return DialogResult.Yes
                            p.dtpPurgeDate.DateTime = New Date(2002, 1, 1)
                            F.Click(p.cmdPurge)
                            Return Nothing
                        End Function)
            Assert.Contains(seen, Function(s) s.Contains(F.Msg("PU2")))
            Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM AUDITEVENT WHERE EVENT='old'")))
            Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM PERMANENTDELTRAIL WHERE EVENTTIME < '2002-01-01'")))
        End Using
    End Sub

    ''' <summary>Under a day-first culture, the purge date reaches the database as the date picked.</summary>
    <Fact>
    Public Sub S16_PurgeTheAuditTrailUnderADayFirstCulture()
        fx.Db.Exec("INSERT INTO AUDITEVENT (USERID, USERNAME, EVENT, EVENTTIME) VALUES ('UR0001', 'admin', 'mid-January', '2002-01-15')")
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Using frm As frmServer = fx.OpenWindow(R.frmServer_trvLeft_Node10)
                F.Answering(Sub() frm.btnAuditPurge.PerformClick(),
                            Function(d)
                                Dim p = TryCast(d, frmPurgeAudit)
                                If p Is Nothing Then Return DialogResult.Yes
                                p.dtpPurgeDate.DateTime = New Date(2002, 2, 1)
                                F.Click(p.cmdPurge)
                                Return Nothing
                            End Function)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(0, CInt(fx.Db.Scalar("SELECT COUNT(*) FROM AUDITEVENT WHERE EVENT='mid-January'")))
    End Sub

End Class
