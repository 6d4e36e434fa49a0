Imports DBOperation
Imports DVCommon
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlConnection
Imports System.Data.SqlClient.SqlCommand
Imports System.Data.SqlClient.SqlException
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32
Imports System.Globalization
Imports System.ServiceProcess
''' <summary>
''' Windows service that builds alert emails from database data, queues them in a database table and
''' sends the pending ones over SMTP, while separately watching two Windows services and the SQL
''' Server connection and mailing a one-time notice when one goes down. OnStart reads registry
''' settings, opens the database helper and starts EmailThreading, which arms two timers: a mail
''' cycle every EMAILCHECKFREQ minutes and a service check every 30 seconds. Each timer callback has
''' its own Boolean guard field so that a slow run is not overlapped by the next tick.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Email
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Thread that only arms the two timers and then ends; the timers keep firing on their own
    ''' after it exits.
    ''' </summary>
    Private EmailThread As Threading.Thread
    ''' <summary>
    ''' Filled in OnStart from the server registry key; DBName and sqlInstanceName go into both
    ''' connection strings.
    ''' </summary>
    Private sqlInstanceName, saPwd, DBName, connectionString As String
    Private objDB As clsSQLDBOperation
    ''' <summary>
    ''' Drives the mail cycle; its period is EMAILCHECKFREQ * 60000 ms and is reset whenever the
    ''' configured frequency changes.
    ''' </summary>
    Private timerIndex As Threading.Timer
    Private serviceDownTimer As Threading.Timer
    ''' <summary>
    ''' Separate connection with a 10 second connect timeout, used only to probe whether the
    ''' database answers.
    ''' </summary>
    Private sqlcon As SqlConnection
    ''' <summary>
    ''' Guard for tmrEmail_TimerCallBack: cleared while a mail cycle runs, so a tick arriving
    ''' mid-cycle does nothing.
    ''' </summary>
    Private blnReadEmailInQueue As Boolean = True
    ''' <summary>
    ''' Guard for ServiceDown_TimerCallBack, used the same way as blnReadEmailInQueue.
    ''' </summary>
    Private blnCheckdownService As Boolean = True
    ''' <summary>
    ''' Minutes between mail cycles; also widens the reminder window in AddTaskReminderAlerts to
    ''' EMAILCHECKFREQ + 1 minutes.
    ''' </summary>
    Private EMAILCHECKFREQ As Integer = 5
    Private docsFileServer As ServiceController
    Private docsOCR As ServiceController
    Private docsSQL As ServiceController
    ''' <summary>
    ''' True once a down alert has been sent for the current OCR outage; reset to False when the
    ''' service is seen running again, so each outage is reported once.
    ''' </summary>
    Private blnOCRservice As Boolean 'to maintain either to send alert
    Private blnDBservice As Boolean 'to maintain either to send alert
    Private blnFileServerService As Boolean 'to maintain either to send alert
    Private dbUserName As String
    Private DVsa As String
    ''' <summary>
    ''' Fixed en-US culture for ToUpper, so "true" from the registry still compares equal to "TRUE"
    ''' when the thread culture is tr-TR, where upper-casing i gives a dotted capital I.
    ''' </summary>
    Dim Cl As CultureInfo = New CultureInfo("en-US", True)
    Protected Overrides Sub OnStart(ByVal args() As String)
        Try
            ' When the configured culture is tr-TR, it is applied to the thread running OnStart,
            ' for both formatting and resource lookup.
            Dim Trcul As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            If Trcul = "tr-TR" Then
                Thread.CurrentThread.CurrentCulture = New CultureInfo("tr-TR", False)
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("tr-TR", False)
            End If
            sqlInstanceName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
            EMAILCHECKFREQ = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("EMAILCHECKFREQ")
            DBName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
            DVsa = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
            ' The stored database password is encrypted in the registry and is decrypted here with
            ' the same parameters used for the SMTP password.
            DVsa = Decrypt(DVsa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            ' Connect timeout 0 means the main helper waits without limit for a connection, unlike
            ' the 10 second probe connection built below.
            connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";connect timeout=0;MultipleActiveResultSets=True;User ID=DVSBSA;password=" & DVsa
            objDB = New clsSQLDBOperation(connectionString)
            ' When blnDBpwd returns True, the service logs the mismatch and stops starting up: no
            ' timers are created, so no mail is processed.
            If objDB.blnDBpwd() Then
                WriteLogServer("SA user password is not match")
                objDB = Nothing
                Return
            End If
            ' All three outage flags start False, so the first down state seen after startup is
            ' reported.
            blnOCRservice = False
            blnDBservice = False
            blnFileServerService = False
            Dim ConString As String = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";connect timeout=10;MultipleActiveResultSets=True;User ID=DVSBSA;password=" & DVsa
            sqlcon = New SqlConnection(ConString)
            ' Database settings are copied into the registry first and then read back by
            ' RefreshEmailAlertFlags, so after startup the registry and SMTPSettings agree with
            ' SERVERSETTINGS.
            SetEmailAlertFlagsToRegistry()
            RefreshEmailAlertFlags()
            ' Timers are armed on a separate thread so OnStart returns promptly to the service
            ' control manager.
            EmailThread = New Threading.Thread(AddressOf EmailThreading)
            EmailThread.Start()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub
    Protected Overrides Sub OnStop()
        ' Add code here to perform any tear-down necessary to stop your service.
    End Sub
    Public Sub EmailThreading()
        Try
            ' The timer is created disabled (Infinite due time) and only then started with
            ' Change(0, ...), so timerIndex is assigned before the callback can run;
            ' RefreshEmailAlertFlags, called from that callback, uses timerIndex.Change. With
            ' EMAILCHECKFREQ = 5 the period is 300000 ms.
            timerIndex = New Threading.Timer(AddressOf tmrEmail_TimerCallBack, Nothing, Timeout.Infinite, EMAILCHECKFREQ * 60000)
            timerIndex.Change(0, EMAILCHECKFREQ * 60000)
            ' Same disable-then-start pattern; the first check runs at once and then every 30000
            ' ms.
            serviceDownTimer = New Threading.Timer(AddressOf ServiceDown_TimerCallBack, Nothing, Timeout.Infinite, 30000) 'half minute to check service down
            serviceDownTimer.Change(0, 30000)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Decrypts a Base64 string: a key is derived with PasswordDeriveBytes from passPhrase, the
    ''' ASCII salt, the named hash and the iteration count; Rijndael in CBC mode then decrypts with
    ''' the ASCII bytes of initVector as IV. If any step throws, the exception is swallowed and resp
    ''' is returned unassigned, i.e. Nothing.
    ''' </summary>
    Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Dim resp As String
        Try
            Dim initVectorBytes As Byte()
            initVectorBytes = ASCIIEncoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte() = ASCIIEncoding.ASCII.GetBytes(saltValue)
            Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)
            Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)

            ' Key length in bytes comes from the bit size: 192 / 8 = 24 bytes.
            Dim keyBytes As Byte() = password.GetBytes(keySize / 8)
            Dim symmetricKey As RijndaelManaged = New RijndaelManaged()
            symmetricKey.Mode = CipherMode.CBC
            Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
            Dim memStream As MemoryStream = New MemoryStream(cipherTextBytes)
            Dim decryptStream As CryptoStream = New CryptoStream(memStream, decryptor, CryptoStreamMode.Read)
            ' VB array bounds are inclusive, so this buffer holds cipherTextBytes.Length + 1
            ' bytes; the plaintext is never longer than the ciphertext, so it fits.
            Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length) {}
            ' A single Read is taken as the whole plaintext; decryptedByteCount limits the UTF-8
            ' decoding below to the bytes actually written.
            Dim decryptedByteCount As Integer = decryptStream.Read(plainTextBytes, 0, plainTextBytes.Length)
            memStream.Close()
            decryptStream.Close()
            Dim plainText As String = System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
            resp = plainText
        Catch ex As Exception
        End Try
        Decrypt = resp
    End Function

    ''' <summary>
    ''' Queues one reminder mail per user or co-user who has due records. Each recipient's list
    ''' comes from RTNGETEMAILREMINDER, and the wording comes from the type-1 EMAILTEMPLATE row.
    ''' After a mail is queued, that user's open check-out records are flagged EMAILALERTFLG=1.
    ''' </summary>
    Private Sub AddRecordReminderAlert()
        Dim dtusers As New DataTable, dtRecdueList As New DataTable
        Dim paraname As New ArrayList
        Dim paravalue As New ArrayList
        Dim FromEmail As String = "", FromName As String = "", TemplateSubject As String = "", TemplateBody As String = "", EmailBody As String = ""
        Dim dtchkOutDetails As New DataTable
        Dim EmailSubject As String = ""
        Dim emailonrecordsqa As String = ""
        Try
            ' Normal users (active, DELFLAG '1') and co-users are merged into one list; co-user
            ' IDs are later told apart by their "CO" prefix.
            dtusers = objDB.cmdDataTable("SELECT USERID AS UID ,USERNAME AS USERNAME FROM USERMASTER WHERE DELFLAG='1' AND ACTIVE=1" & _
                                        "UNION SELECT COUSERID AS UID ,COUSERNAME AS USERNAME  FROM RTNCOUSERLIST ORDER BY USERNAME")
            For ct As Integer = 0 To dtusers.Rows.Count - 1
                ' paraname and paravalue are parallel lists matched by position, so each name and
                ' its value must be added together and in the same order.
                paraname.Clear()
                paravalue.Clear()
                paraname.Add("USERID")
                paravalue.Add(dtusers.Rows(ct).Item("UID"))
                ' The table is emptied before each call so rows from the previous user are not
                ' carried into this user's list.
                dtRecdueList.Clear()
                dtRecdueList.AcceptChanges()
                objDB.storeProcedureDataTable("RTNGETEMAILREMINDER", dtRecdueList, paraname, paravalue, Nothing)

                ' The loop body runs at most once because of Exit For; it fills the subject and
                ' body from the first due row only.
                For et As Integer = 0 To dtRecdueList.Rows.Count - 1

                    ' Co-user IDs start with "CO" and take their address from RTNCOUSERLIST; all
                    ' others use USERMASTER.EMAIL.
                    If dtusers.Rows(ct).Item("UID").ToString().StartsWith("CO") Then ' user type is co user or normal user
                        emailonrecordsqa = CType(objDB.cmdExecuteScalar("SELECT COUSEREMAIL FROM RTNCOUSERLIST WHERE COUSERID='" & dtusers.Rows(ct).Item("UID").ToString().Replace("'", "''") & "'", False), String)
                    Else
                        emailonrecordsqa = CType(objDB.cmdExecuteScalar("SELECT EMAIL FROM USERMASTER WHERE USERID='" & dtusers.Rows(ct).Item("UID").ToString().Replace("'", "''") & "'", False), String)
                    End If

                    ' The template is fetched once and reused for later users; it is queried again
                    ' only while the template query has returned no rows.
                    If dtchkOutDetails.Rows.Count = 0 Then
                        dtchkOutDetails = objDB.cmdDataTable("SELECT FROMNAME,FROMEMAIL,EMAILSUBJECT,EMAILBODY FROM EMAILTEMPLATE WHERE TEMPLATETYPE=1")
                        If dtchkOutDetails.Rows.Count > 0 Then
                            FromName = dtchkOutDetails.Rows(0).Item("FROMNAME").ToString()
                            FromEmail = dtchkOutDetails.Rows(0).Item("FROMEMAIL").ToString()
                            TemplateSubject = dtchkOutDetails.Rows(0).Item("EMAILSUBJECT").ToString()
                            TemplateBody = dtchkOutDetails.Rows(0).Item("EMAILBODY").ToString()
                        End If
                    End If
                    ' Subject placeholders are plain "<DUE_DATE>" and "<USER_NAME>", while the
                    ' body below looks for the HTML-escaped forms "&lt;...&gt;", because the
                    ' stored body text holds them encoded.
                    EmailSubject = TemplateSubject.Replace("<DUE_DATE>", Convert.ToDateTime(dtRecdueList.Rows(0).Item("RECORDDUEDATE")).ToShortDateString())
                    EmailSubject = EmailSubject.Replace("<USER_NAME>", dtRecdueList.Rows(0).Item("UNAME").ToString())
                    EmailBody = TemplateBody.Replace("&lt;USER_NAME&gt;", HtmlText(dtRecdueList.Rows(0).Item("UNAME")))
                    EmailBody = EmailBody.Replace("&lt;DUE_DATE&gt;", Convert.ToDateTime(dtRecdueList.Rows(0).Item("RECORDDUEDATE")).ToShortDateString())
                    Exit For
                Next
                Dim strfile As String = ""
                For rt As Integer = 0 To (dtRecdueList.Rows.Count - 1)
                    ' Builds a numbered list of file paths: two rows "a" and "b" give " </BR> 1.a
                    ' </BR> 2.b", which replaces &lt;RECORDS_LIST&gt;.
                    strfile = strfile + " </BR> " + (rt + 1).ToString() + "." + HtmlText(dtRecdueList.Rows(rt).Item("FILEPATH"))
                Next
                EmailBody = EmailBody.Replace("&lt;RECORDS_LIST&gt;", strfile)
                ' Nothing is queued and no records are flagged for a user with no due rows;
                ' EmailBody from such a pass is simply left unused.
                If dtRecdueList.Rows.Count > 0 Then
                    paraname.Clear()
                    paravalue.Clear()
                    paraname.Add("EMAILALERTID")
                    paravalue.Add(System.Guid.NewGuid())
                    paraname.Add("EMAILFROM")
                    ' Sender name and address are packed into one field around the "♠" separator;
                    ' SendEmailFromQueue splits them back apart.
                    paravalue.Add(FromName + "♠" + FromEmail)

                    paraname.Add("EMAILTO")
                    paravalue.Add(emailonrecordsqa)
                    paraname.Add("EMAILCC")
                    paravalue.Add(DBNull.Value)
                    paraname.Add("EMAILBCC")
                    paravalue.Add(DBNull.Value)
                    paraname.Add("EMAILSUBJECT")
                    paravalue.Add(EmailSubject)
                    paraname.Add("EMAILBODY")
                    paravalue.Add(EmailBody)
                    objDB.storeProcedureNonQuery("ADDEMAILALERTQUEUE", paraname, paravalue)
                    ' The vbTab serves only as whitespace between the two halves of the SQL text.
                    ' This update flags only rows still checked out to this user that had
                    ' reminders on and were not yet flagged.
                    objDB.cmdExecuteNonQuery("UPDATE RTNCHECKINOUTRECORD SET EMAILALERTFLG=1 WHERE EMAILREMINDER=1 AND (CHECKINDATE IS NULL OR CHECKINDATE ='')" & vbTab & _
                                                "AND CHECKOUTTO='" & dtusers.Rows(ct).Item("UID").ToString().Replace("'", "''") & "' AND EMAILALERTFLG=0", Nothing, Nothing, Nothing, Nothing)
                End If
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        Finally
            dtusers.Dispose()
            dtRecdueList.Dispose()
            dtchkOutDetails.Dispose()
            paraname = Nothing
            paravalue = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Main mail-cycle step. For each alert returned by GET_EMAILALERT, it first saves the alert's
    ''' schedule through UPDATEEMAILALERTSETTING. It then builds an HTML digest from the alert's
    ''' pending events and queues it through ADDEMAILALERTQUEUE. Task reminders and record reminders
    ''' are added afterwards. An exception anywhere outside the inner Try skips the remaining alerts
    ''' and both reminder passes until the next cycle.
    ''' </summary>
    Private Sub GetClientEmailAlert()
        Dim clsparas As New ArrayList
        Dim clsparasvalues As New ArrayList
        Dim dt As New DataTable
        Try
            dt.Clear()
            dt = objDB.storeProcedureDataTable("GET_EMAILALERT", clsparas, clsparasvalues, Nothing)

            Dim emlBody As String, emlFooter As String, emlContentBegin As String, emlContentEnd As String, EventSntnc As String, EmailBody As String
            If dt.Rows.Count > 0 Then
                ' The shared HTML wrapper and footer are built once per cycle and placed around
                ' each alert's body.
                emlContentBegin = "<html><body></br><table cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 75%;color: black""><tr><td>" & _
                                    "<table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 75%;color: black"">"
                emlFooter = "<BR><BR><table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 80%;color: black""><tr bgcolor=#dddddd>" & _
                            "<td align=left>" & My.Resources.Alert_Footer1 & "</td></tr></table>"
                emlContentEnd = "</table></td></tr>" & _
                                "<tr><td>" & emlFooter & "</td></tr></table></html></body> "
                For i As Integer = 0 To dt.Rows.Count - 1
                    clsparas.Clear()
                    clsparasvalues.Clear()
                    ' Saving the schedule has its own Try, so a failure here is logged and the
                    ' alert is still sent.
                    Try
                        clsparas.Add("EMAILALERTID")
                        clsparasvalues.Add(dt.Rows(i).Item("EMAILALERTID").ToString())
                        clsparas.Add("ANAME")
                        clsparasvalues.Add(dt.Rows(i).Item("EMAILALERTNAME").ToString())
                        clsparas.Add("FREQTYPE")
                        clsparasvalues.Add(dt.Rows(i).Item("FREQUENCYTYPE").ToString())
                        clsparas.Add("FREQDAY")
                        clsparasvalues.Add(dt.Rows(i).Item("FREQUENCYDAY").ToString())
                        clsparas.Add("FREQTIME")
                        clsparasvalues.Add(dt.Rows(i).Item("FREQUENCYTIME").ToString())
                        objDB.storeProcedureNonQuery("UPDATEEMAILALERTSETTING", clsparas, clsparasvalues)
                    Catch ex As Exception
                        WriteLogServer(ex.ToString())
                    End Try
                    clsparas.Clear()
                    clsparasvalues.Clear()
                    clsparas.Add("EMAILALERTID")
                    clsparasvalues.Add(dt.Rows(i).Item("EMAILALERTID").ToString())

                    Dim dt1 As New DataTable
                    objDB.storeProcedureDataTable("GET_EMAILALERTEVENTS", dt1, clsparas, clsparasvalues, Nothing)
                    ' An alert with no pending events produces no mail.
                    If dt1.Rows.Count = 0 Then
                        Continue For ' do not send empty template
                    End If
                    clsparas.Clear()
                    clsparasvalues.Clear()
                    EmailBody = ""
                    clsparas.Add("EMAILALERTID")
                    clsparasvalues.Add(dt.Rows(i).Item("EMAILALERTID").ToString())
                    clsparas.Add("EMAILFROM")
                    clsparasvalues.Add(SMTPSettings.SenderEmail)
                    ' Alert IDs starting with "EA" go to the address in the alert row; all others
                    ' go to the global recipient from SMTPSettings.
                    If dt.Rows(i).Item("EMAILALERTID").ToString.Substring(0, 2) = "EA" Then
                        clsparas.Add("EMAILTO")
                        clsparasvalues.Add(dt.Rows(i).Item("EMAIL").ToString())

                    Else
                        clsparas.Add("EMAILTO")
                        clsparasvalues.Add(SMTPSettings.RecepientEmail)
                    End If

                    clsparas.Add("EMAILCC")
                    clsparasvalues.Add(DBNull.Value)
                    clsparas.Add("EMAILBCC")
                    clsparasvalues.Add(DBNull.Value)

                    clsparas.Add("EMAILSUBJECT")
                    clsparasvalues.Add(My.Resources.Alert_Subject1)

                    EventSntnc = "<Font style=""font-family: verdana; font-size: 80%;color: black"">" & HtmlText(dt.Rows(i).Item("UNAME")) & ","
                    EventSntnc = EventSntnc + "<BR></BR><BR></BR>" + String.Format(My.Resources.Alert_Body1, HtmlText(dt.Rows(i).Item("EMAILALERTNAME"))) & "<BR></BR></font>"

                    ' CreateEmailAlertBody also deletes the alert's events once it has built the
                    ' HTML, so the same events are not mailed again on the next cycle.
                    emlBody = CreateEmailAlertBody(dt.Rows(i).Item("EMAILALERTID").ToString(), dt1)
                    If emlBody <> "" Then
                        EmailBody = EventSntnc + emlContentBegin + emlBody + emlContentEnd
                    Else
                        Continue For
                    End If

                    clsparas.Add("EMAILBODY")
                    clsparasvalues.Add(EmailBody)
                    objDB.storeProcedureNonQuery("ADDEMAILALERTQUEUE", clsparas, clsparasvalues)
                Next
            End If
            dt.Dispose()
            ' Reminder passes run only after every client alert has been handled, and only if
            ' nothing above threw.
            AddTaskReminderAlerts()
            AddRecordReminderAlert()

        Catch ex As Exception
            WriteLogServer(ex.ToString())
        Finally
            clsparas = Nothing
            clsparasvalues = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Renders the events in dt as HTML rows grouped by distinct FILEPATH: each path gets a bold
    ''' heading and a bordered table of user, time and event, plus a remarks column when
    ''' ModMain.ShowAuditRemarks is True. It then deletes the alert's events through
    ''' DELETEEMAILALERTEVENTS and returns the HTML. An empty table or any error returns "", which
    ''' the caller treats as "do not send".
    ''' </summary>
    Private Function CreateEmailAlertBody(ByVal EmailAlertID As String, ByRef dt As DataTable) As String
        Dim clsparas As New ArrayList, clsparasvalues As New ArrayList
        Try
            Dim strchkClientEmailAlerts As String
            Dim Br As String, tmpBr As String
            Dim clsr As String
            Dim cont As String
            Dim EventNormalDate As String
            Br = ""
            clsr = ""
            If dt.Rows.Count > 0 Then
                ' Distinct paths in the order first seen: events for paths A, A, B give two
                ' sections, A then B.
                Dim EventNormalDates = (From EventNormalDate0 In dt _
                 Select EventNormalDate0.Item("FILEPATH")).Distinct

                Dim heading As String
                Dim header As String
                For Each p As String In EventNormalDates
                    EventNormalDate = p
                    ' The heading row and the detail rows below must use the same ShowAuditRemarks
                    ' choice, or the column counts would not match.
                    If ModMain.ShowAuditRemarks = True Then
                        heading = "<tr><td colspan=3 align=left><br><i><b>" & HtmlText(EventNormalDate) & "</b></i></td></tr><tr><td><table width=100" & _
                                "% cellspacing=0 border=1 align=Left style=""font-family: verdana; font-size: 100%;color: black"">" & _
                                "<tr bgcolor=#dddddd>" & _
                                "<td align=center>" & My.Resources.User & "</td>" & _
                                "<td align=center>" & My.Resources.DateTime & "</td>" & _
                                "<td align=center>" & My.Resources.Event1 & "</td>" & _
                                "<td align=center>" & My.Resources.Remarks & "</td></tr>"
                    Else
                        heading = "<tr><td colspan=3 align=left><br><i><b>" & HtmlText(EventNormalDate) & "</b></i></td></tr><tr><td><table width=100" & _
                                "% cellspacing=0 border=1 align=Left style=""font-family: verdana; font-size: 100%;color: black"">" & _
                                "<tr bgcolor=#dddddd>" & _
                                "<td align=center>" & My.Resources.User & "</td>" & _
                                "<td align=center>" & My.Resources.DateTime & "</td>" & _
                                "<td align=center>" & My.Resources.Event1 & "</td></tr>"

                    End If

                    ' For each path, the rows are picked again from the full table by comparing
                    ' FILEPATH, so every event lands under its own path heading.
                    Dim Eventdetails = From EventDetail0 In dt Where _
                    EventDetail0.Item("FILEPATH") = EventNormalDate _
                    Select EventDetail0
                    If Not (Eventdetails Is Nothing) Then
                        header = ""
                        For Each EventDetail As DataRow In Eventdetails
                            If ModMain.ShowAuditRemarks = True Then
                                header = header + "<tr>" & _
                                                    "<td>&nbsp; " & HtmlText(EventDetail.Item("USERNAME")) & " &nbsp;</td>" & _
                                                    "<td>&nbsp; " & HtmlText(EventDetail.Item("EVENTTIME")) & " &nbsp;</td>" & _
                                                    "<td>&nbsp; " & HtmlText(EventDetail.Item("EVENT")) & " &nbsp;</td>" & _
                                                    "<td>&nbsp; " & HtmlText(EventDetail.Item("REMARKS")) & " &nbsp;</td>" & _
                                                    "</tr>"
                            Else
                                header = header + "<tr>" & _
                                   "<td>&nbsp; " & HtmlText(EventDetail.Item("USERNAME")) & " &nbsp;</td>" & _
                                   "<td>&nbsp; " & HtmlText(EventDetail.Item("EVENTTIME")) & " &nbsp;</td>" & _
                                   "<td>&nbsp; " & HtmlText(EventDetail.Item("EVENT")) & " &nbsp;</td>" & _
                                   "</tr>"
                            End If

                        Next
                    End If
                    cont = "</table> </td> </tr>"
                    tmpBr = "<tr><td></br></td></tr>"
                    ' Each section is closed with its table end and a spacer row before the next
                    ' path is appended.
                    Br = Br + heading + header + cont + tmpBr
                Next

                clsparas.Add("EMAILALERTID")
                clsparasvalues.Add(EmailAlertID)
                ' Runs only after every section is built; if an exception is thrown earlier, the
                ' events are kept for a later cycle.
                objDB.storeProcedureNonQuery("DELETEEMAILALERTEVENTS", clsparas, clsparasvalues)
                CreateEmailAlertBody = Br
            Else
                CreateEmailAlertBody = ""
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            CreateEmailAlertBody = ""
        Finally
            clsparas = Nothing
            clsparasvalues = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Checks each active user's tasks from GETTASKSFOREMAILALERT and passes to AddAlert only those
    ''' whose reminder time falls inside the latest check window.
    ''' </summary>
    Private Sub AddTaskReminderAlerts()
        Dim dt As New DataTable
        Dim dtUsers As New DataTable
        Dim paraname As New ArrayList
        Dim paravalue As New ArrayList
        Try
            'send reminder alerts for each user who didnt get any
            dtUsers = objDB.cmdDataTable("SELECT USERID FROM USERMASTER WHERE DELFLAG='1' AND ACTIVE=1")
            For d As Integer = 0 To dtUsers.Rows.Count - 1
                paraname.Clear()
                paravalue.Clear()
                paraname.Add("USERID")
                paravalue.Add(dtUsers.Rows(d).Item("USERID"))
                ' The table is emptied before each user so that tasks from the previous user are
                ' not processed again.
                dt.Clear()
                dt.AcceptChanges()
                objDB.storeProcedureDataTable("GETTASKSFOREMAILALERT", dt, paraname, paravalue, Nothing)

                With dt
                    Dim dt1 As DateTime
                    For i As Integer = 0 To .Rows.Count - 1
                        If .Rows(i).Item("REMINDERDATE") IsNot DBNull.Value Then
                            ' Date and time columns are joined as text and converted to a DateTime
                            ' under the current culture; rows without a reminder date are skipped
                            ' above.
                            dt1 = .Rows(i).Item("REMINDERDATE") & " " & .Rows(i).Item("REMINDERTIME")
                            If dt1 <= Date.Now Then
                                ' The window is EMAILCHECKFREQ + 1 minutes back from now: with a
                                ' frequency of 5 and a current time of 10:00, reminders between
                                ' 09:54 and 10:00 are queued, and one at 09:50 is skipped.
                                If dt1 >= DateAdd(DateInterval.Minute, (EMAILCHECKFREQ + 1) * -1, Date.Now) Then
                                    'it will not process all the treminders that are over due, 
                                    'because of it will add them to email queue twice reducing the frequency in register will keep doing this.
                                    'this will maintain that only due period reminders will go in queue
                                    'maintain not to send up previous reminders fromm resceduled reminders
                                    AddAlert(.Rows(i).Item("TASKID"), .Rows(i).Item("TASKTITLE"), .Rows(i).Item("DUEDATE"))
                                End If
                            End If
                        End If
                    Next
                End With
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        Finally
            dt.Dispose()
            dtUsers.Dispose()
            paraname = Nothing
            paravalue = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Queues reminder mail for one task. IDs starting with "TR" or "RS" are routed tasks: the
    ''' owner comes from TASKROUTING.OWNERID and the assignee from TASKROUTING.USERID. For other
    ''' tasks, owner and assignee are both TASK.OWNERID. Mail is queued only when the owner's
    ''' TASKEMAILALERT starts with "T". Afterwards the task is flagged EMAILALERTFLG=1 in the
    ''' matching table.
    ''' </summary>
    Private Sub AddAlert(ByVal taskid As String, ByVal tasktitle As String, ByVal duedt As DateTime)
        Dim paraname As New ArrayList
        Dim paravalue As New ArrayList
        Dim tusr As String, tTr As String
        Try
            ' A taskid shorter than two characters makes Substring throw; the exception is caught
            ' and logged, and nothing is queued for that task.
            If taskid.Substring(0, 2) = "TR" Or taskid.Substring(0, 2) = "RS" Then
                tusr = objDB.cmdExecuteScalar("SELECT OWNERID FROM TASKROUTING WHERE TASKID='" & taskid.Replace("'", "''") & "'", False).ToString()
                tTr = objDB.cmdExecuteScalar("SELECT USERID FROM TASKROUTING WHERE TASKID='" & taskid.Replace("'", "''") & "'", False).ToString()
            Else
                tusr = objDB.cmdExecuteScalar("SELECT OWNERID FROM TASK WHERE TASKID='" & taskid.Replace("'", "''") & "'", False).ToString()
                tTr = tusr
            End If
            ' Only the first character of TASKEMAILALERT is read; "T" means reminder mails are on
            ' for this owner.
            Dim ltrAlerts As String = objDB.cmdExecuteScalar("SELECT SUBSTRING(TASKEMAILALERT,1,1) FROM USERMASTER WHERE USERID='" & tusr.Replace("'", "''") & "'", False).ToString()
            If ltrAlerts = "T" Then 'reminder alerts are enabled
                paraname.Clear()
                paravalue.Clear()
                paraname.Add("EMAILALERTID")
                paravalue.Add(System.Guid.NewGuid().ToString())

                paraname.Add("EMAILFROM")
                paravalue.Add(SMTPSettings.SenderEmail)

                Dim toEmail As String

                paraname.Add("EMAILTO")
                toEmail = objDB.cmdExecuteScalar("SELECT EMAIL FROM USERMASTER WHERE USERID='" & tusr.Replace("'", "''") & "'", False).ToString()
                ' An address of "-1" ends the method at once, so neither the mail nor the
                ' EMAILALERTFLG update below happens.
                If toEmail <> "-1" Then
                    paravalue.Add(toEmail)
                Else
                    Exit Sub
                End If
                paraname.Add("EMAILCC")
                paravalue.Add(DBNull.Value)
                paraname.Add("EMAILBCC")
                paravalue.Add(DBNull.Value)

                paraname.Add("EMAILSUBJECT")
                paravalue.Add(My.Resources.TaskReminder + " - " + tasktitle)

                Dim asInfo As String, fnme As String, tofnme As String
                ' The display name is FULLNAME, or USERNAME when FULLNAME is null or empty; fnme
                ' is the owner and tofnme the assignee.
                fnme = objDB.cmdExecuteScalar("SELECT CASE WHEN FULLNAME IS NULL THEN USERNAME WHEN FULLNAME='' THEN USERNAME ELSE FULLNAME END UNAME FROM USERMASTER WHERE USERID='" & tusr.Replace("'", "''") & "'", False)

                tofnme = objDB.cmdExecuteScalar("SELECT CASE WHEN FULLNAME IS NULL THEN USERNAME WHEN FULLNAME='' THEN USERNAME ELSE FULLNAME END UNAME FROM USERMASTER WHERE USERID='" & tTr.Replace("'", "''") & "'", False)


                asInfo = "<html><body><table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 90%;color: black"">"
                asInfo = asInfo + "<tr><td align=left>"
                asInfo = asInfo + HtmlText(fnme) + ","
                asInfo = asInfo + "<BR> </BR><BR> </BR>" + My.Resources.ReminderAlert1
                asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.Task + "</B>"
                asInfo = asInfo + "<BR> </BR>" + HtmlText(tasktitle)
                asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.DueDate + "</B>"
                ' CStr formats the due date with the current thread culture.
                asInfo = asInfo + "<BR> </BR>" + CStr(duedt)
                ' "Assigned by" and "Assigned to" lines appear only for routed tasks.
                If taskid.Substring(0, 2) = "TR" Or taskid.Substring(0, 2) = "RS" Then
                    asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.AssignedBy + "</B>"
                    asInfo = asInfo + "<BR> </BR>" + HtmlText(fnme)
                    asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.AssignedTo + "</B>"
                    asInfo = asInfo + "<BR> </BR>" + HtmlText(tofnme)
                End If

                asInfo = asInfo + vbCrLf + vbCrLf + "<BR></BR><BR></BR>" & _
                    "<table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 85%;color: black"">" & _
                    "<tr bgcolor=#dddddd>" & _
                    "<td align=left>" + My.Resources.Task_EmailFooter + "</td></tr></table></td></tr></table></body></html>"
                paraname.Add("EMAILBODY")
                paravalue.Add(asInfo)

                objDB.storeProcedureNonQuery("ADDEMAILALERTQUEUE", paraname, paravalue)

                ' Routed tasks get a second, separate mail addressed to the assignee, with the
                ' same details and the assignee's name in the greeting.
                If taskid.Substring(0, 2) = "TR" Or taskid.Substring(0, 2) = "RS" Then
                    paraname.Clear()
                    paravalue.Clear()
                    paraname.Add("EMAILALERTID")
                    paravalue.Add(System.Guid.NewGuid().ToString())

                    paraname.Add("EMAILFROM")
                    paravalue.Add(SMTPSettings.SenderEmail)

                    paraname.Add("EMAILTO")

                    toEmail = objDB.cmdExecuteScalar("SELECT EMAIL FROM USERMASTER WHERE USERID='" & tTr.Replace("'", "''") & "'", False).ToString()
                    ' This exit comes after the owner's mail is already queued, so the task is
                    ' then left without the EMAILALERTFLG update.
                    If toEmail <> "-1" Then
                        paravalue.Add(toEmail)
                    Else
                        Exit Sub
                    End If
                    paraname.Add("EMAILCC")
                    paravalue.Add(DBNull.Value)
                    paraname.Add("EMAILBCC")
                    paravalue.Add(DBNull.Value)

                    paraname.Add("EMAILSUBJECT")
                    paravalue.Add(My.Resources.TaskReminder + " - " + tasktitle)
                    asInfo = "<html><body><table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 90%;color: black"">"
                    asInfo = asInfo + "<tr><td align=left>"
                    asInfo = asInfo + HtmlText(tofnme) + ","
                    asInfo = asInfo + "<BR> </BR><BR> </BR>" + My.Resources.ReminderAlert1
                    asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.Task + "</B>"
                    asInfo = asInfo + "<BR> </BR>" + HtmlText(tasktitle)
                    asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.DueDate + "</B>"
                    asInfo = asInfo + "<BR> </BR>" + CStr(duedt)
                    asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.AssignedBy + "</B>"
                    asInfo = asInfo + "<BR> </BR>" + HtmlText(fnme)
                    asInfo = asInfo + "<BR> </BR><BR> </BR><B>" + My.Resources.AssignedTo + "</B>"
                    asInfo = asInfo + "<BR> </BR>" + HtmlText(tofnme)

                    asInfo = asInfo + vbCrLf + vbCrLf + "<BR></BR><BR></BR>" & _
                    "<table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 85%;color: black"">" & _
                    "<tr bgcolor=#dddddd>" & _
                    "<td align=left>" + My.Resources.Task_EmailFooter + "</td></tr></table></td></tr></table></body></html>"
                    paraname.Add("EMAILBODY")
                    paravalue.Add(asInfo)

                    objDB.storeProcedureNonQuery("ADDEMAILALERTQUEUE", paraname, paravalue)

                End If

                If taskid.Substring(0, 2) = "TR" Or taskid.Substring(0, 2) = "RS" Then
                    objDB.cmdExecuteNonQuery("UPDATE TASKROUTING SET EMAILALERTFLG=1 WHERE TASKID='" & taskid.Replace("'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                Else
                    objDB.cmdExecuteNonQuery("UPDATE TASK SET EMAILALERTFLG=1 WHERE TASKID='" & taskid.Replace("'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                End If


            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        Finally
            paraname = Nothing
            paravalue = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends every PENDING row from GET_EMAILALERTQUEUE and writes each result back through
    ''' UPDATE_EMAILALERTQUEUE. DONE is written when SendEmail returns an empty string, and FAIL
    ''' with the returned text otherwise. Each row is updated right after its own send attempt.
    ''' </summary>
    Private Sub SendEmailFromQueue()
        Dim clsparas As New ArrayList
        Dim clsparasvalues As New ArrayList
        Dim dt As New DataTable
        Dim sendFl As String
        Try
            clsparas.Clear()
            clsparasvalues.Clear()
            clsparas.Add("SENDSTATUS")
            clsparasvalues.Add("PENDING")
            dt.Clear()
            dt = objDB.storeProcedureDataTable("GET_EMAILALERTQUEUE", clsparas, clsparasvalues, Nothing)

            Dim Ems() As String
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Rows from AddRecordReminderAlert store "name♠address"; Ems(1) is passed as the
                ' sender address and Ems(0) as the display name. Other rows use the whole field as
                ' the address and the configured SenderName.
                If dt.Rows(i).Item("EMAILFROM").ToString.Contains("♠") Then
                    Ems = dt.Rows(i).Item("EMAILFROM").ToString().Split("♠"c)
                    sendFl = DVCommon.clsSendEmail.SendEmail(dt.Rows(i).Item("EMAILTO").ToString(), dt.Rows(i).Item("EMAILBCC").ToString(), dt.Rows(i).Item("EMAILCC").ToString(), Ems(1), dt.Rows(i).Item("EMAILSUBJECT").ToString(), dt.Rows(i).Item("EMAILBODY").ToString(), Nothing, SMTPSettings.SMTPHost, SMTPSettings.PortNo, SMTPSettings.UserName, SMTPSettings.Pwd, SMTPSettings.EnabledSSL, Ems(0))
                Else
                    sendFl = DVCommon.clsSendEmail.SendEmail(dt.Rows(i).Item("EMAILTO").ToString(), dt.Rows(i).Item("EMAILBCC").ToString(), dt.Rows(i).Item("EMAILCC").ToString(), dt.Rows(i).Item("EMAILFROM").ToString(), dt.Rows(i).Item("EMAILSUBJECT").ToString(), dt.Rows(i).Item("EMAILBODY").ToString(), Nothing, SMTPSettings.SMTPHost, SMTPSettings.PortNo, SMTPSettings.UserName, SMTPSettings.Pwd, SMTPSettings.EnabledSSL, SMTPSettings.SenderName)

                End If
                clsparas.Clear()
                clsparasvalues.Clear()
                ' Three names are added first, then three values in the same order in either
                ' branch, keeping the parallel lists aligned.
                clsparas.Add("NEWSENDSTATUS")
                clsparas.Add("SRNO")
                clsparas.Add("ERRMSG")

                If sendFl = "" Then
                    clsparasvalues.Add("DONE")
                    clsparasvalues.Add(dt.Rows(i).Item("SRNO"))
                    clsparasvalues.Add(DBNull.Value)
                Else
                    clsparasvalues.Add("FAIL")
                    clsparasvalues.Add(dt.Rows(i).Item("SRNO"))
                    clsparasvalues.Add(sendFl)
                End If

                objDB.storeProcedureNonQuery("UPDATE_EMAILALERTQUEUE", clsparas, clsparasvalues)
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        Finally
            dt.Dispose()
            clsparas = Nothing
            clsparasvalues = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Mail-cycle timer tick. It reloads SMTP settings when the registry flag SMTPChanged is "TRUE"
    ''' and then resets it to "FALSE". If alerts are enabled and the connection opens, it builds new
    ''' alerts and then sends the queue. Finally always re-opens the guard, including after the
    ''' early Exit Sub.
    ''' </summary>
    Private Sub tmrEmail_TimerCallBack(ByVal state As Object)
        If blnReadEmailInQueue = True Then
            Try
                ' Closing the guard first makes any tick arriving during a long cycle fall through
                ' the outer If and do nothing.
                blnReadEmailInQueue = False
                If GetServerRegValue("SMTPChanged") = "TRUE" Then
                    RefreshEmailAlertFlags()
                    ' Opened writable only to reset SMTPChanged, so a settings change triggers one
                    ' reload.
                    Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                        regKey.SetValue("SMTPChanged", "FALSE")
                    End Using
                End If
                If SMTPSettings.EnableEmailAlerts = True Then
                    objDB.OpenConnection()
                    If objDB.blnConOpen = False Then
                        blnReadEmailInQueue = True
                        Exit Sub

                    End If
                    ' Queued alerts are created before sending, so mail made in this cycle also
                    ' goes out in this cycle.
                    GetClientEmailAlert()
                    SendEmailFromQueue()

                End If
            Catch ex As Exception
                WriteLogServer(ex.ToString())
            Finally
                blnReadEmailInQueue = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Every 30 seconds, checks the OCR service, the file server service and the database. A down
    ''' alert is mailed once per outage, and the per-service flag is cleared when the service is
    ''' seen running again. Alerts are sent straight through SendEmail rather than the queue, since
    ''' the queue itself lives in the database.
    ''' </summary>
    Private Sub ServiceDown_TimerCallBack(ByVal state As Object)
        If SMTPSettings.EnableEmailAlerts = False Then Exit Sub
        If blnCheckdownService Then
            Try
                blnCheckdownService = False
                ' Controllers are rebuilt each tick and the previous ones disposed; Refresh makes
                ' Status reflect the current state.
                If docsOCR IsNot Nothing Then docsOCR.Dispose()
                docsOCR = New ServiceController("MelranexOCRSB")
                docsOCR.Refresh()
                ' OCR service
                If docsOCR.Status = ServiceControllerStatus.Running Then
                    blnOCRservice = False
                End If
                ' Only Stopped counts as down; pending or paused states neither send an alert nor
                ' reset the flag.
                If blnOCRservice = False AndAlso (docsOCR.Status = ServiceControllerStatus.Stopped) Then
                    Try
                        ' Two switches must both allow service alerts: the registry value
                        ' SendServiceAlert must be "TRUE" and SERVERSETTINGS tag SERVICEDOWN must
                        ' be true. A missing registry value or failed query throws into the catch
                        ' below, and no alert is sent.
                        If GetServerRegValue("SendServiceAlert").ToString().ToUpper(Cl) = "TRUE" AndAlso Convert.ToBoolean(objDB.cmdExecuteScalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='SERVICEDOWN'", False)) = True Then
                            'service is down
                            'alert
                            SendServiceDownEmail(My.Resources.DVOCR_Service)
                            ' Set only after sending, so a failed check is retried on the next
                            ' tick.
                            blnOCRservice = True

                        End If
                    Catch ex As Exception
                        WriteLogServer(ex.ToString())
                    End Try
                End If
                If docsFileServer IsNot Nothing Then docsFileServer.Dispose()
                docsFileServer = New ServiceController("MelranexFileServer")
                docsFileServer.Refresh()
                ' File server service
                If docsFileServer.Status = ServiceControllerStatus.Running Then
                    blnFileServerService = False
                End If
                If blnFileServerService = False AndAlso (docsFileServer.Status = ServiceControllerStatus.Stopped) Then
                    Try
                        If GetServerRegValue("SendServiceAlert").ToString().ToUpper(Cl) = "TRUE" AndAlso Convert.ToBoolean(objDB.cmdExecuteScalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='SERVICEDOWN'", False)) = True Then
                            'service is down
                            'alert
                            SendServiceDownEmail(My.Resources.DVServer_service)
                            blnFileServerService = True
                        End If
                    Catch ex As Exception
                        WriteLogServer(ex.ToString())
                    End Try
                End If
                ' DB availability
                Try
                    ' A simple scalar query on the 10 second probe connection; success means the
                    ' database is up and clears the DB outage flag.
                    sqlcon.Open()
                    Dim Sqlcmd As New SqlCommand

                    Sqlcmd.CommandText = "SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='SERVICEDOWN'"
                    Sqlcmd.Connection = sqlcon
                    Sqlcmd.ExecuteScalar()
                    Sqlcmd.Dispose()
                    sqlcon.Close()
                    blnDBservice = False
                Catch ex As Exception
                    sqlcon.Close()
                    WriteLogServer(ex.ToString())
                    'DB down
                    'alert
                    If GetServerRegValue("SendServiceAlert").ToString().ToUpper(Cl) = "TRUE" AndAlso blnDBservice = False Then
                        SendServiceDownEmail(My.Resources.DVSQL_Service)

                        blnDBservice = True
                    End If
                End Try
            Catch ex As Exception
                WriteLogServer(ex.ToString())
            Finally
                blnCheckdownService = True
            End Try
        End If
    End Sub
    ''' <summary>
    ''' HTML-encodes any value for mail bodies; concatenating with String.Empty first turns Nothing
    ''' into an empty string before encoding.
    ''' </summary>
    Private Function HtmlText(ByVal value As Object) As String
        Return System.Net.WebUtility.HtmlEncode(String.Empty & value)
    End Function
    ''' <summary>
    ''' Opens the server key read-only and returns the raw value, which is Nothing when the name
    ''' does not exist; callers that call ToString on it then throw into their own handlers.
    ''' </summary>
    Private Function GetServerRegValue(ByVal name As String) As Object
        Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False)
            Return regKey.GetValue(name)
        End Using
    End Function
    ''' <summary>
    ''' Builds a short HTML notice naming the failed service and mails it directly to the global
    ''' recipient; a non-empty result from SendEmail is an error text and is logged.
    ''' </summary>
    Private Sub SendServiceDownEmail(ByVal ServiceType As String)
        Try

            Dim asInfo As String = "<table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 90%;color: black"">"
            asInfo = asInfo + "<tr><td align=left>"
            asInfo = asInfo + My.Resources.Email_Hello
            asInfo = asInfo + "<BR> </BR><BR> </BR>" + My.Resources.ServiceFail1
            asInfo = asInfo + "<BR> </BR><BR> </BR>" + ServiceType
            asInfo = asInfo + "<BR></BR><BR></BR>" & _
                "<table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 80%;color: black"">" & _
                "<tr bgcolor=#dddddd>" & _
                "<td align=left>" + My.Resources.ServiceFail2 + "</td></tr></table></td></tr></table>"

            Dim efl As String = DVCommon.clsSendEmail.SendEmail(SMTPSettings.RecepientEmail, "", "", SMTPSettings.SenderEmail, My.Resources.ServiceFail_Subject, asInfo, Nothing, SMTPSettings.SMTPHost, SMTPSettings.PortNo, SMTPSettings.UserName, SMTPSettings.Pwd, SMTPSettings.EnabledSSL, SMTPSettings.SenderName)
            If efl <> "" Then
                WriteLogServer(efl)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub
#Region "SMTP_Settings"
    ''' <summary>
    ''' Loads all SMTP settings from the registry into SMTPSettings, decrypting SMTPPWD. If
    ''' EMAILCHECKFREQ has changed, the mail timer restarts at once with the new period. An
    ''' exception leaves the fields after the failing one unchanged.
    ''' </summary>
    Private Sub RefreshEmailAlertFlags()
        Try
            SMTPSettings.SMTPHost = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPHOST")
            SMTPSettings.PortNo = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPPORTNO")
            SMTPSettings.UserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPUSERNAME")
            SMTPSettings.Pwd = Decrypt(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPPWD"), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            SMTPSettings.EnabledSSL = Convert.ToBoolean(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPENABLEDSSL"))
            SMTPSettings.SenderEmail = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPSENDEREMAIL")
            SMTPSettings.SenderName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPSENDERNAME")
            SMTPSettings.RecepientEmail = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SMTPEMAILTO")
            SMTPSettings.EnableEmailAlerts = Convert.ToBoolean(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("ENABLEEMAILALERT"))
            ' OnStart read EMAILCHECKFREQ from the same value just before the first call, so the
            ' branch is normally skipped until the frequency changes; timerIndex is created only
            ' later, in EmailThreading.
            If EMAILCHECKFREQ <> Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("EMAILCHECKFREQ") Then
                EMAILCHECKFREQ = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("EMAILCHECKFREQ")
                ' Due time 0 starts a cycle at once; for example, changing the frequency to 10
                ' gives a period of 600000 ms.
                timerIndex.Change(0, EMAILCHECKFREQ * 60000)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Copies SERVERSETTINGS rows with TAGCATEGORY=0 into both SMTPSettings and the registry.
    ''' Several names differ between the two: ENABLEDSSL, SENDEREMAIL, SENDERNAME and EMAILTO are
    ''' stored as SMTPENABLEDSSL, SMTPSENDEREMAIL, SMTPSENDERNAME and SMTPEMAILTO. A missing tag
    ''' leaves RowArr empty, so RowArr(0) throws; the exception is logged and the remaining tags are
    ''' skipped.
    ''' </summary>
    Private Sub SetEmailAlertFlagsToRegistry()
        Dim smtpFlags As DataTable = New DataTable
        Try
            smtpFlags.Rows.Clear()
            smtpFlags = objDB.cmdDataTable("SELECT * FROM SERVERSETTINGS WHERE TAGCATEGORY=0")
            If smtpFlags.Rows.Count > 0 Then
                Dim RowArr() As DataRow
                RowArr = smtpFlags.Select("TAGNAME ='SMTPHOST'")
                SMTPSettings.SMTPHost = RowArr(0).Item("TAGVAL").ToString()
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPHOST", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='SMTPPORTNO'")
                SMTPSettings.PortNo = RowArr(0).Item("TAGVAL").ToString()
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPPORTNO", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='SMTPUSERNAME'")
                SMTPSettings.UserName = RowArr(0).Item("TAGVAL").ToString()
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPUSERNAME", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='SMTPPWD'")
                ' The password is decrypted only for the in-memory setting; the registry receives
                ' the encrypted text, as RefreshEmailAlertFlags expects.
                SMTPSettings.Pwd = Decrypt(RowArr(0).Item("TAGVAL").ToString(), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPPWD", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='ENABLEDSSL'")
                SMTPSettings.EnabledSSL = Convert.ToBoolean(RowArr(0).Item("TAGVAL"))
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPENABLEDSSL", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='SENDEREMAIL'")
                SMTPSettings.SenderEmail = RowArr(0).Item("TAGVAL").ToString()
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPSENDEREMAIL", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='SENDERNAME'")
                SMTPSettings.SenderName = RowArr(0).Item("TAGVAL").ToString()
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPSENDERNAME", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='EMAILTO'")
                SMTPSettings.RecepientEmail = RowArr(0).Item("TAGVAL").ToString()
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPEMAILTO", RowArr(0).Item("TAGVAL").ToString())
                RowArr = smtpFlags.Select("TAGNAME ='ENABLEEMAILALERT'")
                SMTPSettings.EnableEmailAlerts = Convert.ToBoolean(RowArr(0).Item("TAGVAL"))
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("ENABLEEMAILALERT", RowArr(0).Item("TAGVAL").ToString())
                ' Same frequency check as in RefreshEmailAlertFlags; EMAILCHECKFREQ is read from
                ' the registry, not from SERVERSETTINGS.
                If EMAILCHECKFREQ <> Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("EMAILCHECKFREQ") Then
                    EMAILCHECKFREQ = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("EMAILCHECKFREQ")
                    timerIndex.Change(0, EMAILCHECKFREQ * 60000)
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        Finally
            smtpFlags.Dispose()
        End Try
    End Sub
#End Region

    'Service overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes designer components first; Finally makes sure the base class is disposed even
        ' if that throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        ' The process hosts this single service; Run blocks until the service control manager
        ' stops it.
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' Creates the one service instance whose OnStart and OnStop the service control manager
        ' will call.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Email}

        ' Hands control to the service control manager.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ServiceName = "MelranexAlerts"
    End Sub

End Class
