Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports EmailAlertService

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The alert service class started as mono-service starts it (OnStart), against the SQL Server
''' stand-in, with an SMTP listener on loopback as the mail server of SERVERSETTINGS. The e-mail
''' timer is set to 60 minutes, so each test sees the first mail tick (at once) and the first
''' service watchdog pass; a job run again is called the way its timer calls it.
''' </summary>
Public Class EmailAlertTests
    Implements IClassFixture(Of SuiteDatabase), IDisposable

    Private ReadOnly db As SuiteDatabase
    Private service As Email

    Public Sub New(ByVal fixture As SuiteDatabase)
        db = fixture
        For Each table As String In {"EMAILALERTQUEUE", "EMAILALERT", "EMAILALERTEVENTS", "TASK", "TASKROUTING", "RTNCHECKINOUTRECORD", "EMAILTEMPLATE"}
            db.Exec("DELETE FROM " & table)
        Next
        db.Exec("DELETE FROM USERMASTER WHERE USERID LIKE 'T%'")
        db.Exec("UPDATE SERVERSETTINGS SET TAGVAL='False' WHERE TAGNAME='SERVICEDOWN'")
        SuiteDatabase.SetValue("EMAILCHECKFREQ", 60)
        SuiteDatabase.SetValue("SendServiceAlert", "FALSE")
        SuiteDatabase.SetValue("SMTPChanged", "FALSE")
        ' The two services the watchdog asks about, both running (they answer on the stand-in's port).
        RegisterService("MelranexOCRSB", db.Port)
        RegisterService("MelranexFileServer", db.Port)
    End Sub

    ''' <summary>A service in the ServiceController stand-in's folder; port 0 means stopped.</summary>
    Private Shared Sub RegisterService(ByVal name As String, ByVal port As Integer)
        Dim folder As String = Path.Combine(SuiteDatabase.RegistryDir, "services", name)
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "service.conf"), {"Name=" & name, "StartMode=Auto", "Command=true", "Port=" & If(port = 0, "", port.ToString())})
    End Sub

    Private Sub SmtpSettings(ByVal port As Integer)
        For Each tag As String() In {({"SMTPHOST", "127.0.0.1"}), ({"SMTPPORTNO", port.ToString()}), ({"SENDEREMAIL", "alerts@example.test"}),
                                     ({"SENDERNAME", "Melranex Alerts"}), ({"EMAILTO", "admin@example.test"}), ({"ENABLEEMAILALERT", "True"})}
            db.Exec("UPDATE SERVERSETTINGS SET TAGVAL=@P1 WHERE TAGNAME=@P0", tag(0), tag(1))
        Next
    End Sub

    Private Sub StartService()
        service = New Email
        GetType(ServiceBase).GetMethod("OnStart", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(service, New Object() {New String() {}})
        Dim thread As Threading.Thread = Field("EmailThread")
        Assert.True(thread IsNot Nothing, "OnStart did not start: " & SuiteDatabase.ServerLog())
        thread.Join()
    End Sub

    Private Function Field(ByVal name As String) As Object
        Return GetType(Email).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(service)
    End Function

    ''' <summary>Stops the timers and waits for a running pass to end.</summary>
    Private Sub StopTimers()
        For Each name As String In {"timerIndex", "serviceDownTimer"}
            Dim timer As Threading.Timer = Field(name)
            If timer IsNot Nothing Then timer.Dispose()
        Next
        Threading.Thread.Sleep(500)
        WaitFor(Function() Field("blnReadEmailInQueue") AndAlso Field("blnCheckdownService"), "a pass did not end")
    End Sub

    Private Sub RunJob(ByVal callback As String)
        GetType(Email).GetMethod(callback, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(service, New Object() {Nothing})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If service IsNot Nothing Then StopTimers()
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal message As String)
        Dim until As DateTime = Now.AddSeconds(60)
        Do Until condition()
            If Now > until Then Throw New TimeoutException(message & ": " & SuiteDatabase.ServerLog())
            Threading.Thread.Sleep(250)
        Loop
    End Sub

    ''' <summary>A registry value as this process sees it (the service class runs in it).</summary>
    Private Shared Function RegValue(ByVal name As String) As String
        Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SuiteDatabase.ServerKey).GetValue(name)
    End Function

    Private Function Status(ByVal srno As Integer) As String
        Return db.Scalar("SELECT SENDSTATUS FROM EMAILALERTQUEUE WHERE SRNO=" & srno).ToString()
    End Function

    Private Function Queue(ByVal emailFrom As String, ByVal emailTo As String) As Integer
        db.Exec("INSERT INTO EMAILALERTQUEUE (EMAILALERTID, EMAILFROM, EMAILTO, EMAILSUBJECT, EMAILBODY) VALUES ('SCHDBKP', @P0, @P1, 'Backup report', '<b>The backup ran.</b>')", emailFrom, emailTo)
        Return CInt(db.Scalar("SELECT MAX(SRNO) FROM EMAILALERTQUEUE"))
    End Function

    ''' <summary>The mail's text with quoted-printable soft breaks and escapes undone.</summary>
    Private Shared Function MailText(ByVal data As String) As String
        Dim plain As String = data.Replace("=" & vbCrLf, "")
        Return Text.RegularExpressions.Regex.Replace(plain, "=([0-9A-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
    End Function

    <Fact>
    Public Sub QueuedMailIsSentAndMarkedDone()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        Dim port As Integer = smtp.Port
        Dim srno As Integer = Queue("Records Desk♠records@example.test", "user@example.test")
        StartService()
        WaitFor(Function() Status(srno) <> "PENDING", "the queued mail stayed pending")
        smtp.WaitDone()
        Assert.Equal("DONE", Status(srno))
        Assert.Contains("records@example.test", smtp.MailFrom)
        Assert.Contains("<user@example.test>", smtp.Recipients)
        Assert.Contains("Subject: Backup report", smtp.Data)
        Assert.Contains("Records Desk", smtp.Data)
        Assert.Contains("The backup ran.", MailText(smtp.Data))
        ' OnStart copied the SMTP settings of SERVERSETTINGS into the registry.
        Assert.Equal("127.0.0.1", RegValue("SMTPHOST"))
        Assert.Equal(port.ToString(), RegValue("SMTPPORTNO"))
        Assert.Equal("True", RegValue("ENABLEEMAILALERT"))
    End Sub

    <Fact>
    Public Sub RefusedMailIsMarkedFailWithTheError()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        Dim srno As Integer = Queue("alerts@example.test", "refused@example.test")
        StartService()
        WaitFor(Function() Status(srno) <> "PENDING", "the queued mail stayed pending")
        smtp.WaitDone()
        Assert.Equal("FAIL", Status(srno))
        Assert.NotEqual("", db.Scalar("SELECT ERRMSG FROM EMAILALERTQUEUE WHERE SRNO=" & srno).ToString())
    End Sub

    <Fact>
    Public Sub DueAlertSendsADigestOfItsEvents()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        db.Exec("INSERT INTO USERMASTER (USERID, USERNAME, FULLNAME, EMAIL) VALUES ('T00001', 'ann', 'Ann Smith', 'ann@example.test')")
        db.Exec("INSERT INTO EMAILALERT (EMAILALERTID, EMAILALERTNAME, USERID, FREQUENCYTYPE, FREQUENCYDAY, FREQUENCYTIME) VALUES ('EA00000001', 'Contracts', 'T00001', '1', '', '09:00')")
        db.Exec("INSERT INTO EMAILALERTEVENTS (EMAILALERTID, FILEPATH, USERNAME, EVENTTIME, EVENT) VALUES ('EA00000001', 'Contracts\lease.pdf', 'bob', GETDATE(), 'Checked out')")
        db.Exec("INSERT INTO EMAILALERTEVENTS (EMAILALERTID, FILEPATH, USERNAME, EVENTTIME, EVENT) VALUES ('EA00000001', 'Contracts\lease.pdf', 'bob', GETDATE(), 'Viewed')")
        StartService()
        WaitFor(Function() CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTQUEUE WHERE SENDSTATUS<>'PENDING'")) = 1, "no digest sent")
        smtp.WaitDone()
        Dim body As String = MailText(smtp.Data)
        Assert.Contains("<ann@example.test>", smtp.Recipients)
        Assert.Contains("Subject: Melranex e-mail alert", smtp.Data)
        Assert.Contains("Ann Smith", body)
        Assert.Contains("Contracts\lease.pdf", body)
        Assert.Contains("Checked out", body)
        Assert.Contains("Viewed", body)
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTEVENTS")))
        Assert.True(CDate(db.Scalar("SELECT NEXTRUN FROM EMAILALERT WHERE EMAILALERTID='EA00000001'")) > Now)
        Assert.Equal("DONE", db.Scalar("SELECT SENDSTATUS FROM EMAILALERTQUEUE").ToString())
    End Sub

    <Fact>
    Public Sub DueAlertOfAnotherKindSendsItsDigestToTheRecipient()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        db.Exec("INSERT INTO USERMASTER (USERID, USERNAME, FULLNAME, EMAIL) VALUES ('T00003', 'dan', 'Dan Doe', 'dan@example.test')")
        db.Exec("INSERT INTO EMAILALERT (EMAILALERTID, EMAILALERTNAME, USERID, FREQUENCYTYPE, FREQUENCYDAY, FREQUENCYTIME) VALUES ('SA00000001', 'Deeds', 'T00003', '1', '', '09:00')")
        db.Exec("INSERT INTO EMAILALERTEVENTS (EMAILALERTID, FILEPATH, USERNAME, EVENTTIME, EVENT) VALUES ('SA00000001', 'Deeds\plot.pdf', 'bob', GETDATE(), 'Viewed')")
        StartService()
        WaitFor(Function() CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTQUEUE WHERE SENDSTATUS<>'PENDING'")) = 1, "no digest sent")
        smtp.WaitDone()
        Assert.Contains("<admin@example.test>", smtp.Recipients)
        Assert.Contains("Deeds\plot.pdf", MailText(smtp.Data))
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTEVENTS")))
    End Sub

    <Fact>
    Public Sub TaskReminderDueNowIsSentToItsOwner()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        db.Exec("INSERT INTO USERMASTER (USERID, USERNAME, FULLNAME, EMAIL, TASKEMAILALERT) VALUES ('T00002', 'carl', '', 'carl@example.test', 'TTT')")
        Dim reminder As DateTime = Now.AddMinutes(-2)
        db.Exec("INSERT INTO TASK (TASKID, TASKTITLE, OWNERID, DUEDATE, REMINDERDATE, REMINDERTIME) VALUES ('TK00000001', 'Sign the lease', 'T00002', @P0, @P1, @P2)",
                Today.AddDays(3), reminder.Date, reminder.ToString("HH:mm"))
        StartService()
        WaitFor(Function() CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTQUEUE WHERE SENDSTATUS<>'PENDING'")) = 1, "no reminder sent")
        smtp.WaitDone()
        Assert.Contains("<carl@example.test>", smtp.Recipients)
        Assert.Contains("Subject: Task reminder - Sign the lease", smtp.Data)
        Assert.Contains("carl,", MailText(smtp.Data))
        Assert.Equal(1, CInt(db.Scalar("SELECT EMAILALERTFLG FROM TASK WHERE TASKID='TK00000001'")))
    End Sub

    <Fact>
    Public Sub RecordDueReminderFillsTheTemplate()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        db.Exec("DELETE FROM CONTAINER WHERE FILEID='FL90000001'")
        db.Exec("DELETE FROM FOLDERSTRUCTURE WHERE FOLDERID='FT00000050'")
        db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID, FOLDERNAME) VALUES ('FT00000050', 'Records')")
        db.Exec("INSERT INTO CONTAINER (FILEID, FILENAME, FOLDERID) VALUES ('FL90000001', 'Deed 12.pdf', 'FT00000050')")
        db.Exec("INSERT INTO USERMASTER (USERID, USERNAME, FULLNAME, EMAIL) VALUES ('T00003', 'dora', 'Dora Lee', 'dora@example.test')")
        Dim due As DateTime = Today.AddDays(-1).AddHours(10)
        db.Exec("INSERT INTO RTNCHECKINOUTRECORD (FILEID, CHECKOUTDATE, CHECKOUTTO, RECORDDUEDATE, EMAILREMINDER, EMAILALERTFLG) VALUES ('FL90000001', @P0, 'T00003', @P1, 1, 0)", Today.AddDays(-10), due)
        db.Exec("INSERT INTO EMAILTEMPLATE (TEMPLATEID, TEMPLATETYPE, FROMNAME, FROMEMAIL, EMAILSUBJECT, EMAILBODY) VALUES ('ET0001', 1, 'Records Desk', 'records@example.test', @P0, @P1)",
                "Records due <DUE_DATE> for <USER_NAME>", "<p>Dear &lt;USER_NAME&gt;, these records were due on &lt;DUE_DATE&gt;:&lt;RECORDS_LIST&gt;</p>")
        StartService()
        WaitFor(Function() CInt(db.Scalar("SELECT COUNT(*) FROM EMAILALERTQUEUE WHERE SENDSTATUS<>'PENDING'")) = 1, "no reminder sent")
        smtp.WaitDone()
        Dim body As String = MailText(smtp.Data)
        Assert.Contains("<dora@example.test>", smtp.Recipients)
        Assert.Contains("records@example.test", smtp.MailFrom)
        Assert.Contains("Records Desk", smtp.Data)
        Assert.Contains("Subject: Records due " & due.ToShortDateString() & " for Dora Lee", smtp.Data)
        Assert.Contains("Dear Dora Lee, these records were due on " & due.ToShortDateString() & ":", body)
        Assert.Contains("1.Records\Deed 12.pdf", body)
        Assert.Equal(1, CInt(db.Scalar("SELECT EMAILALERTFLG FROM RTNCHECKINOUTRECORD WHERE FILEID='FL90000001'")))
    End Sub

    <Fact>
    Public Sub StoppedServiceIsReported()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        StartService()
        StopTimers()
        ' The OCR service stops; service alerts are on.
        RegisterService("MelranexOCRSB", 0)
        db.Exec("UPDATE SERVERSETTINGS SET TAGVAL='True' WHERE TAGNAME='SERVICEDOWN'")
        SuiteDatabase.SetValue("SendServiceAlert", "TRUE")
        RunJob("ServiceDown_TimerCallBack")
        smtp.WaitDone()
        Assert.Contains("<admin@example.test>", smtp.Recipients)
        Assert.Contains("Subject: Melranex service down", smtp.Data)
        Assert.Contains("The Melranex OCR service (MelranexOCRSB) has stopped.", MailText(smtp.Data))
    End Sub

    <Fact>
    Public Sub UnreachableDatabaseIsReported()
        Dim smtp As New SmtpListener
        SmtpSettings(smtp.Port)
        StartService()
        StopTimers()
        ' The watchdog's own connection now leads to a port where nothing listens.
        Dim deadPort As Integer = SqlServerStandIn.FreePort()
        GetType(Email).GetField("sqlcon", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(service, New SqlConnection("Data Source=127.0.0.1," & deadPort & ";connect timeout=2;User ID=DVSBSA;password=x"))
        SuiteDatabase.SetValue("SendServiceAlert", "TRUE")
        RunJob("ServiceDown_TimerCallBack")
        smtp.WaitDone()
        Assert.Contains("Subject: Melranex service down", smtp.Data)
        Assert.Contains("The Melranex database server cannot be reached.", MailText(smtp.Data))
    End Sub

    <Fact>
    Public Sub ChangedSmtpSettingsAreReloadedBeforeSending()
        Dim first As New SmtpListener
        SmtpSettings(first.Port)
        StartService()
        StopTimers()
        ' The server manager writes new settings into the registry and sets SMTPChanged.
        Dim second As New SmtpListener
        SuiteDatabase.SetValue("SMTPPORTNO", second.Port.ToString())
        SuiteDatabase.SetValue("SMTPChanged", "TRUE")
        Dim srno As Integer = Queue("alerts@example.test", "user@example.test")
        RunJob("tmrEmail_TimerCallBack")
        second.WaitDone()
        Assert.Equal("DONE", Status(srno))
        Assert.Contains("Subject: Backup report", second.Data)
        Assert.Equal("FALSE", RegValue("SMTPChanged"))
        first.WaitDone()
        Assert.Empty(first.Recipients)
    End Sub
End Class
