Imports System.IO
Imports System.Reflection

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' dvScheduleBackup.exe run as the task scheduler runs it (a process with "\F" or "\I") against the
''' SQL Server stand-in; the backup location is a temp folder of each test.
''' </summary>
Public Module BackupRun

    Public Function NewLocation(ByVal flag As String) As String
        Dim location As String = Path.Combine(Path.GetTempPath(), "bk_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(location)
        SuiteDatabase.SetValue("schBackupLocation", location)
        SuiteDatabase.SetValue("bkSets", 3)
        SuiteDatabase.SetValue("backupflag", flag)
        Return location
    End Function

    ''' <summary>Backup alerts on, success mails too (TAGPARAM "False"), and an empty queue.</summary>
    Public Sub AlertsOn(ByVal db As SuiteDatabase)
        db.Exec("UPDATE SERVERSETTINGS SET TAGVAL='True', TAGPARAM='False' WHERE TAGNAME='SCHDBKP'")
        db.Exec("UPDATE SERVERSETTINGS SET TAGVAL='backup@example.test' WHERE TAGNAME='SENDEREMAIL'")
        db.Exec("UPDATE SERVERSETTINGS SET TAGVAL='admin@example.test' WHERE TAGNAME='EMAILTO'")
        db.Exec("DELETE FROM EMAILALERTQUEUE")
    End Sub

    ''' <summary>Runs out/dvScheduleBackup.exe under Mono with the test's registry and waits for it.</summary>
    Public Sub Run(ByVal flag As String)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dvScheduleBackup.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ """ & flag & """")
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            Assert.True(p.WaitForExit(120000), "dvScheduleBackup.exe " & flag & " did not end")
        End Using
    End Sub

    ''' <summary>A backup set recorded in the registry as the current one, on a database without full backup.</summary>
    Public Function RecordedSet() As String
        Dim recorded As String = Path.Combine(NewLocation("sch"), "Melranex backup 01-Jan-2020 22.00")
        Directory.CreateDirectory(recorded)
        SuiteDatabase.SetValue("scheduleBackupLocation", recorded)
        Return recorded
    End Function

    Public Function Sets(ByVal location As String) As String()
        Return Directory.GetDirectories(location, "Melranex backup *")
    End Function
End Module

''' <summary>Each class of tests has a stand-in and database of its own, with backup alerts on.</summary>
Public MustInherit Class FreshDatabaseTests
    Implements IClassFixture(Of SuiteDatabase)

    Protected ReadOnly db As SuiteDatabase

    Public Sub New(ByVal fixture As SuiteDatabase)
        db = fixture
        AlertsOn(db)
    End Sub
End Class

Public Class ScheduleBackupTests
    Inherits FreshDatabaseTests

    Public Sub New(ByVal fixture As SuiteDatabase)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub FullBackupMakesAVerifiedSetPrunesOldSetsAndQueuesTheAlert()
        Dim location As String = NewLocation("sch")
        ' Four older sets: with bkSets 3 the oldest of the five goes.
        For i As Integer = 1 To 4
            Dim old As String = Path.Combine(location, "Melranex backup 0" & i & "-Jan-2020 22.00")
            Directory.CreateDirectory(old)
            Directory.SetCreationTime(old, New DateTime(2020, 1, i, 22, 0, 0))
            Directory.SetLastWriteTime(old, New DateTime(2020, 1, i, 22, 0, 0))
        Next
        Run("\F")

        Dim newSet As String = SuiteDatabase.GetValue("scheduleBackupLocation")
        Assert.True(newSet IsNot Nothing AndAlso Directory.Exists(newSet), SuiteDatabase.ServerLog())
        Assert.Equal("sch", SuiteDatabase.GetValue("backupflag"))
        Assert.Equal(newSet & "\Full", SuiteDatabase.GetValue("incrementalPathlocation"))
        Assert.NotNull(SuiteDatabase.GetValue("incrementalCreatedate"))
        Dim bak As String() = Directory.GetFiles(Path.Combine(newSet, "Full"), "Full Backup *.bak")
        Assert.Single(bak)
        Assert.True(New FileInfo(bak(0)).Length > 0)
        Assert.False(Directory.Exists(Path.Combine(location, "Melranex backup 01-Jan-2020 22.00")))
        Assert.Equal(4, Sets(location).Length)

        Dim queue As DataTable = db.Table("SELECT * FROM EMAILALERTQUEUE")
        Assert.Equal(1, queue.Rows.Count)
        Assert.Equal("SCHDBKP", queue.Rows(0)("EMAILALERTID").ToString().Trim())
        Assert.Equal("backup@example.test", queue.Rows(0)("EMAILFROM"))
        Assert.Equal("admin@example.test", queue.Rows(0)("EMAILTO"))
        Assert.Equal("Melranex scheduled backup", queue.Rows(0)("EMAILSUBJECT"))
        Assert.Contains("completed successfully", queue.Rows(0)("EMAILBODY").ToString())
        Assert.Contains("Full", queue.Rows(0)("EMAILBODY").ToString())
    End Sub

    <Fact>
    Public Sub DifferentialGoesIntoTheCurrentSetAndMovesTheBaseline()
        Dim location As String = NewLocation("sch")
        Run("\F")
        Dim fullSet As String = SuiteDatabase.GetValue("scheduleBackupLocation")
        Assert.True(fullSet IsNot Nothing, SuiteDatabase.ServerLog())
        db.Exec("DELETE FROM EMAILALERTQUEUE")

        Run("\I")
        Dim increment As String = SuiteDatabase.GetValue("lastIncrementalfolderpath")
        Assert.True(increment IsNot Nothing AndAlso increment.StartsWith(fullSet & "\Increment backup "), SuiteDatabase.ServerLog())
        Assert.Single(Directory.GetFiles(increment, "Differential Backup *.bak"))
        Assert.Equal(fullSet, SuiteDatabase.GetValue("scheduleBackupLocation"))
        Assert.Single(Sets(location))
        Dim queue As DataTable = db.Table("SELECT EMAILBODY FROM EMAILALERTQUEUE WHERE EMAILALERTID='SCHDBKP'")
        Assert.Equal(1, queue.Rows.Count)
        Assert.Contains("Incremental", queue.Rows(0)(0).ToString())
        Assert.Contains("completed successfully", queue.Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub DifferentialAfterAManualFullBackupTakesAFullSetFirst()
        Dim location As String = NewLocation("manual")
        Run("\I")
        Assert.Equal("sch", SuiteDatabase.GetValue("backupflag"))
        Dim fullSet As String = SuiteDatabase.GetValue("scheduleBackupLocation")
        Assert.Equal(Sets(location)(0), fullSet.Replace("\", "/"))
        Assert.Single(Directory.GetFiles(Path.Combine(fullSet, "Full"), "Full Backup *.bak"))
        Assert.Empty(Directory.GetDirectories(fullSet, "Increment backup *"))
        Assert.Equal(1, CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTQUEUE WHERE EMAILALERTID='SCHDBKP'")))
    End Sub
End Class

''' <summary>A database that has never had a full backup, on a stand-in of its own.</summary>
Public Class NoFullBackupTests
    Inherits FreshDatabaseTests

    Public Sub New(ByVal fixture As SuiteDatabase)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub DifferentialWithoutFullBackupRelaunchesWithAFullSetFirst()
        Dim recorded As String = RecordedSet()
        Run("\I")
        ' The first run sets the flag to manual and starts itself again with \I; that run takes the
        ' full set and puts the flag back.
        Dim until As DateTime = Now.AddSeconds(120)
        Do While SuiteDatabase.GetValue("scheduleBackupLocation") = recorded OrElse SuiteDatabase.GetValue("backupflag") <> "sch"
            Assert.True(Now < until, "no full set after the relaunch: " & SuiteDatabase.ServerLog())
            Threading.Thread.Sleep(500)
        Loop
        Dim fullSet As String = SuiteDatabase.GetValue("scheduleBackupLocation")
        Assert.Single(Directory.GetFiles(Path.Combine(fullSet, "Full"), "Full Backup *.bak"))
    End Sub
End Class

Public Class FailedBackupTests
    Inherits FreshDatabaseTests

    Public Sub New(ByVal fixture As SuiteDatabase)
        MyBase.New(fixture)
    End Sub

    ''' <summary>
    ''' A differential with no full backup to diff against, once the one retry is used up (run in
    ''' this process, so the relaunch is not taken): the increment folder goes, BR40 is logged and
    ''' the failure alert is queued.
    ''' </summary>
    <Fact>
    Public Sub DifferentialWithoutFullBackupFailsRemovesItsFolderLogsAndQueuesTheFailure()
        Dim recorded As String = RecordedSet()
        Dim program As Type = Type.GetType("SBScheduleBackup.main_module, dvScheduleBackup", True)
        program.GetField("attempt", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, True)
        program.GetMethod("main").Invoke(Nothing, New Object() {New String() {"\I"}})

        Assert.Empty(Directory.GetDirectories(recorded))
        Assert.Equal(recorded, SuiteDatabase.GetValue("scheduleBackupLocation"))
        Assert.Contains("The scheduled backup failed; no new backup was recorded.", SuiteDatabase.ServerLog())
        Dim queue As DataTable = db.Table("SELECT EMAILBODY FROM EMAILALERTQUEUE WHERE EMAILALERTID='SCHDBKP'")
        Assert.Equal(1, queue.Rows.Count)
        Assert.Contains("failed", queue.Rows(0)(0).ToString())
    End Sub

    ''' <summary>
    ''' A differential with the flag at manual whose full backup fails (its database is gone): the
    ''' new set's folder goes and the set the registry records stays.
    ''' </summary>
    <Fact>
    Public Sub ManualFlagWithAFailingFullBackupKeepsTheRecordedSet()
        Dim recorded As String = RecordedSet()
        SuiteDatabase.SetValue("backupflag", "manual")
        SuiteDatabase.SetValue("DBName", "NoSuchDatabase")
        Try
            Dim program As Type = Type.GetType("SBScheduleBackup.main_module, dvScheduleBackup", True)
            program.GetMethod("main").Invoke(Nothing, New Object() {New String() {"\I"}})
        Finally
            SuiteDatabase.SetValue("DBName", SuiteDatabase.DBName)
        End Try

        Assert.True(Directory.Exists(recorded))
        Assert.Equal({recorded}, Sets(Path.GetDirectoryName(recorded)))
    End Sub
End Class
