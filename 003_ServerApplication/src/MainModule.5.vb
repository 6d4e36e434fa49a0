' Gathers shared server routines: a trial check and a license seat count whose state lives in
' encrypted HKLM values, SMTP alert settings copied from the SERVERSETTINGS table into
' SMTPSettings and the registry, and small checks for phone keys, e-mail addresses and
' domain-qualified user names. Most routines catch every exception, log it with WriteLogServer,
' show it in a message box only when show_error is set, and carry on with a fallback result.
' IsTrialPeriodExpired leaves leftDays and blnTrail set for later callers, and UserCount can end
' the whole process when active users exceed the licensed seats.
Imports System.Management
Imports System.IO
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports DVCommon

Partial Module MainModule

    ''' <summary>
    ''' Length of the trial in days; IsTrialPeriodExpired counts it from the stored install date and
    ''' also uses it as the upper bound for a plausible remaining-day count.
    ''' </summary>
    Public Const TRIAL_DAYS As Integer = 30
    ''' <summary>
    ''' Shared icon that LoadApplicationIcon assigns to each form; it has to be loaded before forms
    ''' call that routine.
    ''' </summary>
    Public newImage As System.Drawing.Icon
    ''' <summary>
    ''' Win32 call used by OptimizeMemory; passing -1 for both the minimum and the maximum asks
    ''' Windows to trim the process working set as far as it can.
    ''' </summary>
    Public Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Int32, ByVal max As Int32) As Boolean

    ''' <summary>
    ''' Days of trial remaining, set by IsTrialPeriodExpired only when the stored flag is "FALSE";
    ''' other paths leave the previous value.
    ''' </summary>
    Public leftDays As Int16

    ''' <summary>
    ''' Returns the time elapsed since dtStart as "hours:minutes:seconds", peeling off whole hours,
    ''' then whole minutes, then leftover seconds. A start time in the future gives negative hours
    ''' with zero minutes and seconds, and any exception makes it return Nothing.
    ''' </summary>
    Public Function DateDifference(ByVal dtStart As Date) As String
        Try

            Dim intHours, intMinutes, intSeconds As Long
            Dim dt1 As Date

            ' Minutes and seconds are computed only when the larger unit is not negative. For
            ' example, a start 90 seconds ago gives "0:1:30".
            intHours = DateDiff(DateInterval.Hour, dtStart, Now())
            If intHours >= 0 Then
                ' The start is advanced by the whole hours already counted, so the minute count
                ' measures only the remainder.
                dt1 = DateAdd(DateInterval.Hour, intHours, dtStart)
                intMinutes = DateDiff(DateInterval.Minute, dt1, Now())
                If intMinutes >= 0 Then
                    dt1 = DateAdd(DateInterval.Minute, intMinutes, dt1)
                    intSeconds = DateDiff(DateInterval.Second, dt1, Date.Now())
                End If
            End If


            Return intHours & ":" & intMinutes & ":" & intSeconds
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If

        End Try
    End Function

    ''' <summary>
    ''' Sets the form's icon to the shared newImage and then trims memory; any failure, including a
    ''' missing icon, is ignored without logging.
    ''' </summary>
    Public Sub LoadApplicationIcon(ByVal frm As Form)
        Try
            frm.Icon = newImage
            OptimizeMemory()
        Catch ex As Exception

        End Try
    End Sub


    Public Sub OptimizeMemory()

        Try
            Dim myProcess = Process.GetCurrentProcess()
            SetProcessWorkingSetSize(myProcess.Handle, -1, -1)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Returns True when the application must be treated as unlicensed. When the registry key is
    ''' missing it writes an encrypted install date, flag and counter and reports expired. Otherwise
    ''' a decrypted flag of "FALSE" means a running trial; every other flag value, any missing value
    ''' and any exception all give True.
    ''' </summary>
    Public Function IsTrialPeriodExpired() As Boolean
        Try
            Dim strStartDate As String
            Dim strEncrInstallDate As String
            Dim strInstallVersion As String
            Dim intMonth, intDate As Byte
            Dim intYear As Int16
            If My.Computer.Registry.LocalMachine.OpenSubKey("Software\SYSDSBK") Is Nothing Then
                'First Launch
                strEncrInstallDate = Encrypt(Format(Today, "MM/dd/yyyy"), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                My.Computer.Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("INSTALLDATE", strEncrInstallDate)
                strEncrInstallDate = Encrypt("TRUE", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                My.Computer.Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("INSTALLFLAG", strEncrInstallDate)
                strEncrInstallDate = Encrypt("0", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                My.Computer.Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("CNT", strEncrInstallDate)
                Return True
            Else

                ' Registry value names ignore case, so "InstallDate" reads the value written as
                ' "INSTALLDATE". The InstallVer value read below is not written by this routine.
                strStartDate = My.Computer.Registry.LocalMachine.OpenSubKey(("Software\SYSDSBK"), False).GetValue("InstallDate")
                strStartDate = Decrypt(strStartDate, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                strEncrInstallDate = My.Computer.Registry.LocalMachine.OpenSubKey(("Software\SYSDSBK"), False).GetValue("InstallFlag")
                strEncrInstallDate = Decrypt(strEncrInstallDate, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                strInstallVersion = My.Computer.Registry.LocalMachine.OpenSubKey(("Software\SYSDSBK"), False).GetValue("InstallVer")
                strInstallVersion = Decrypt(strInstallVersion, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                If strStartDate Is Nothing Or strEncrInstallDate Is Nothing Or strInstallVersion Is Nothing Then
                    Return True
                End If

                If strEncrInstallDate = "FALSE" Then
                    intMonth = strStartDate.Substring(0, 2)
                    intDate = strStartDate.Substring(3, 2)
                    intYear = strStartDate.Substring(6, 4)
                    ' Days from today to install date plus TRIAL_DAYS. For an install 10 days ago
                    ' this gives 20, which keeps the trial running.
                    leftDays = (DateDiff(DateInterval.Day, Date.Today, New Date(intYear, intMonth, intDate).AddDays(TRIAL_DAYS)))
                    ' Zero or less means the trial has run out; more than TRIAL_DAYS means the
                    ' install date lies in the future. Either case rewrites the flag to "TRUE", so
                    ' every later call takes the "TRUE" branch and stays expired.
                    If (leftDays <= 0 Or leftDays > TRIAL_DAYS) Then
                        strEncrInstallDate = Encrypt("TRUE", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                        My.Computer.Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("INSTALLFLAG", strEncrInstallDate)
                        Return True
                    End If
                    blnTrail = True
                    Return False
                ElseIf strEncrInstallDate = "TRUE" Then
                    Return True
                Else
                    Return True
                End If

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Returns False for digits, '#', '(', ')', '-', space and backspace (code 8), and True for
    ''' every other character, so True marks a key outside the phone-number set.
    ''' </summary>
    Public Function IsPhoneNumber(ByVal chKey As Char) As Boolean

        If (Asc(chKey) >= 48 And Asc(chKey) <= 57 Or Asc(chKey) = 35 Or Asc(chKey) = 40 Or Asc(chKey) = 41 Or Asc(chKey) = 45 Or Asc(chKey) = 8 Or Asc(chKey) = 32) Then
            IsPhoneNumber = False
        Else
            IsPhoneNumber = True
        End If
    End Function

    ''' <summary>
    ''' Works out the licensed seat count from the main registry key plus any extra keys and
    ''' compares it with the active users. If the database holds more users, the user configuration
    ''' dialog is shown, and the process ends unless that dialog returns OK. The function always
    ''' returns Nothing.
    ''' </summary>
    Public Function UserCount()
        Try
            Dim strArray(4) As String
            Dim i, j As Int16
            Dim k, m, noUser, totalUsers As Int16
            strNoOfUsers = 0
            strEncryptedKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY")
            ' The key is decrypted with CpuId as the passphrase, so a key only decrypts with the
            ' CpuId value it was made for.
            strDecryptedKey = Decrypt(strEncryptedKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            j = 0
            ' Splits the decrypted key into 5-character chunks in strArray(0) to strArray(4); a
            ' key longer than 25 characters overruns the array and ends in the Catch.
            For i = 1 To strDecryptedKey.Trim.Length Step 5
                strArray(j) = Mid(strDecryptedKey, i, 5)
                j = j + 1
            Next i
            If NFR = False Then
                'Enterprise
                If Not blnEnterpriseEdition Then
                    strNoOfUsers = Val(Chr(Asc(Mid(strArray(4), 4, 1)) - 20))
                    ' Each digit is read by taking one character at a fixed chunk position,
                    ' lowering its character code by the edition's offset and passing it to Val.
                    ' The four digits combine as d1*1000 + d2*100 + TRIAL_USER*d3 + d4, so digits
                    ' 0, 5, 0, 3 give 503.
                    strNoOfUsers = (strNoOfUsers * 1000) + (100 * Val(Chr(Asc(Mid(strArray(3), 4, 1)) - 20))) + (TRIAL_USER * Val(Chr(Asc(Mid(strArray(1), 5, 1)) - 20))) + Val(Chr(Asc(Mid(strArray(0), 4, 1)) - 20))
                ElseIf blnEnterpriseEdition Then
                    strNoOfUsers = Val(Chr(Asc(Mid(strArray(2), 3, 1)) - 18))
                    strNoOfUsers = (strNoOfUsers * 1000) + (100 * Val(Chr(Asc(Mid(strArray(1), 4, 1)) - 18))) + (TRIAL_USER * Val(Chr(Asc(Mid(strArray(3), 4, 1)) - 18))) + Val(Chr(Asc(Mid(strArray(4), 4, 1)) - 18))
                End If
            Else
                'NFR
                strNoOfUsers = Val(Chr(Asc(Mid(strArray(4), 5, 1)) - 21))
                strNoOfUsers = (strNoOfUsers * 1000) + (100 * Val(Chr(Asc(Mid(strArray(4), 4, 1)) - 21))) + (TRIAL_USER * Val(Chr(Asc(Mid(strArray(1), 1, 1)) - 21))) + Val(Chr(Asc(Mid(strArray(0), 3, 1)) - 21))
            End If
            ' "Key#" holds one more than the number of extra keys, so keys DVSB1 to DVSB(k-1) are
            ' read; a value of 0 or 1 adds nothing.
            k = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Key#")
            For i = 1 To k - 1
                strEncryptedKey = My.Computer.Registry.LocalMachine.OpenSubKey(("Software\Melranex\DVSB\Server")).GetValue("DVSB" & i)
                strDecryptedKey = Decrypt(strEncryptedKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                j = 0
                ' Each extra key is split and decoded with the same chunk positions and offsets as
                ' the main key for the current edition, and its seat count is added to totalUsers.
                For m = 1 To strDecryptedKey.Trim.Length Step 5
                    strArray(j) = Mid(strDecryptedKey, m, 5)
                    j = j + 1
                Next m
                If NFR = False Then
                    'Enterprise
                    If Not blnEnterpriseEdition Then
                        noUser = Val(Chr(Asc(Mid(strArray(4), 4, 1)) - 20))
                        totalUsers = totalUsers + ((noUser * 1000) + (100 * Val(Chr(Asc(Mid(strArray(3), 4, 1)) - 20)))) + (TRIAL_USER * Val(Chr(Asc(Mid(strArray(1), 5, 1)) - 20))) + Val(Chr(Asc(Mid(strArray(0), 4, 1)) - 20))
                    ElseIf blnEnterpriseEdition Then
                        noUser = Val(Chr(Asc(Mid(strArray(2), 3, 1)) - 18))
                        totalUsers = totalUsers + ((noUser * 1000) + (100 * Val(Chr(Asc(Mid(strArray(1), 4, 1)) - 18)))) + (TRIAL_USER * Val(Chr(Asc(Mid(strArray(3), 4, 1)) - 18))) + Val(Chr(Asc(Mid(strArray(4), 4, 1)) - 18))
                    End If
                Else
                    'NFR
                    noUser = Val(Chr(Asc(Mid(strArray(4), 5, 1)) - 21))
                    totalUsers = totalUsers + ((noUser * 1000) + (100 * Val(Chr(Asc(Mid(strArray(4), 4, 1)) - 21)))) + (TRIAL_USER * Val(Chr(Asc(Mid(strArray(1), 1, 1)) - 21))) + Val(Chr(Asc(Mid(strArray(0), 3, 1)) - 21))
                End If
            Next i
            strNoOfUsers = strNoOfUsers + totalUsers

            ' When noUserCreated fails it returns 0, so this check then passes.
            If noUserCreated() > strNoOfUsers Then
                Dim objNoLicense As New frmUserConfig(strNoOfUsers, True)
                If Not objNoLicense.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    End
                End If

            End If

            Return Nothing
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function

    Public Function noUserCreated() As Integer
        Try
            ' Counts USERMASTER rows whose DELFLAG is '1'; this count is what the seat limit is
            ' checked against.
            Dim i As Integer = objDB.cmdExecuteScalar("SELECT COUNT(USERID) FROM USERMASTER WHERE DELFLAG='1'", False)
            Return i
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Asks the ABSOLUTENAMEPATH stored procedure for a path, passing the first 10 characters of
    ''' the id as a CHAR(10) and stateDelete ("N" by default) as a CHAR(1). An id shorter than 10
    ''' characters throws in Substring, and any failure returns "False&gt;False" instead of a path.
    ''' </summary>
    Public Function GetPath(ByVal filefolderid As String, Optional ByVal stateDelete As String = "N") As String
        Dim path As String = ""

        Dim arrName, arrValue, arrType, arrOutput, arrDbType, arrSize As ArrayList
        Dim sParam As String
        Try
            arrName = New ArrayList()
            arrValue = New ArrayList()
            arrType = New ArrayList()
            arrOutput = New ArrayList()
            arrDbType = New ArrayList()
            arrSize = New ArrayList()
            arrName.Add("ID")
            arrValue.Add(filefolderid.Substring(0, 10))
            arrType.Add(1)
            arrDbType.Add(SqlDbType.Char)
            arrSize.Add(10)
            arrName.Add("STATE")
            arrValue.Add(stateDelete)
            arrType.Add(1)
            arrDbType.Add(SqlDbType.Char)
            arrSize.Add(1)
            sParam = objDB.storeProcedureScalar("DBO.[ABSOLUTENAMEPATH]", arrName, arrValue, arrType, arrOutput, arrDbType, arrSize)
            Return sParam

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            GetPath = "False>False"
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            ' Runs after the Return as well, so the shared command object is disposed on every
            ' call; objDB must be a clsSQLDBOperation or this cast throws.
            DirectCast(objDB, DBOperation.clsSQLDBOperation).sqlcmd.Dispose()
            arrName = Nothing
            arrValue = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Returns the MAC address of the first IP-enabled adapter that WMI lists, with the colons
    ''' removed, or an empty string when there is none. Every management object is disposed,
    ''' including those after a match.
    ''' </summary>
    Public Function GetMACAddress() As String
        Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        Dim MACAddress As String = String.Empty
        For Each mo As ManagementObject In moc
            If (MACAddress = String.Empty) Then
                If CBool(mo("IPEnabled")) Then MACAddress = mo("MacAddress").ToString()
            End If
            mo.Dispose()
        Next
        MACAddress = MACAddress.Replace(":", "")
        Return MACAddress
    End Function


    ''' <summary>
    ''' Cached copy of the SERVERSETTINGS rows whose TAGCATEGORY is 0; RefreshEmailAlertFlags
    ''' replaces it on each call.
    ''' </summary>
    Public dtServerSettings As DataTable

    ''' <summary>
    ''' Reloads the e-mail alert settings into SMTPSettings and mirrors most of them under the
    ''' server registry key. dtServerSettings must already hold a table, because its rows are
    ''' cleared before the query. A missing tag makes dr(0) throw, so settings before that tag are
    ''' applied and the rest keep their old values.
    ''' </summary>
    Public Sub RefreshEmailAlertFlags()
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing
        Try

            dtServerSettings.Rows.Clear()
            dtServerSettings = objDB.cmdDataTable("SELECT * FROM SERVERSETTINGS WHERE TAGCATEGORY=0")

            If dtServerSettings.Rows.Count > 0 Then
                Dim dr As DataRow()
                dr = dtServerSettings.Select("TAGNAME ='SMTPHOST'")
                SMTPSettings.SMTPHost = dr(0)("TAGVAL").ToString
                regKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                regKey.SetValue("SMTPHOST", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='SMTPPORTNO'")
                SMTPSettings.PortNo = dr(0)("TAGVAL").ToString
                regKey.SetValue("SMTPPORTNO", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='SMTPUSERNAME'")
                SMTPSettings.UserName = dr(0)("TAGVAL").ToString
                regKey.SetValue("SMTPUSERNAME", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='SMTPPWD'")
                If (dr(0)("TAGVAL").ToString <> "") Then
                    ' The password is stored encrypted in the table and decrypted only for
                    ' SMTPSettings; the registry gets the still-encrypted text.
                    SMTPSettings.Pwd = Decrypt(dr(0)("TAGVAL").ToString, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                Else
                    SMTPSettings.Pwd = ""
                End If

                regKey.SetValue("SMTPPWD", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='ENABLEDSSL'")
                ' Convert.ToBoolean accepts "True" or "False" in any case; other text throws and
                ' stops the refresh at this tag.
                SMTPSettings.EnabledSSL = Convert.ToBoolean(dr(0)("TAGVAL"))
                regKey.SetValue("SMTPENABLEDSSL", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='SENDEREMAIL'")
                SMTPSettings.SenderEmail = dr(0)("TAGVAL").ToString
                regKey.SetValue("SMTPSENDEREMAIL", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='SENDERNAME'")
                SMTPSettings.SenderName = dr(0)("TAGVAL").ToString
                regKey.SetValue("SMTPSENDERNAME", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='EMAILTO'")
                SMTPSettings.RecepientEmail = dr(0)("TAGVAL").ToString
                regKey.SetValue("SMTPEMAILTO", dr(0)("TAGVAL").ToString)
                dr = dtServerSettings.Select("TAGNAME ='ENABLEEMAILALERT'")
                SMTPSettings.EnableEmailAlerts = Convert.ToBoolean(dr(0)("TAGVAL"))
                regKey.SetValue("ENABLEEMAILALERT", dr(0)("TAGVAL").ToString)

                ' CLIENTSIDEALERT is kept in SMTPSettings only and is not written to the registry.
                dr = dtServerSettings.Select("TAGNAME ='CLIENTSIDEALERT'")
                SMTPSettings.ClientSideAlert = Convert.ToBoolean(dr(0)("TAGVAL"))
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            If regKey IsNot Nothing Then regKey.Close()
        End Try
    End Sub

    Public Function IsValidEmailAddress(ByVal adr As String) As Boolean
        Try

            Dim r As Regex
            Dim m As Match
            r = New Regex("^([\w-]+\.)*?[\w-]+@[\w-]+\.([\w-]+\.)*?[\w]+$")
            m = (r.Match(adr))
            Return m.Success
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
            Return False
        End Try

    End Function

    Public Function chkDomainAvailability(ByVal strDomainUserName As String) As Boolean
        Dim strDomainIPDNS As String
        strDomainIPDNS = Trim(strDomainUserName)
        Try
            If strDomainUserName.Contains("\") Then
                strDomainUserName = strDomainUserName.Substring(0, strDomainUserName.IndexOf("\"))

                ' The machine-name and localhost checks ignore case.
                If (String.Compare(strDomainUserName, System.Environment.MachineName, True) = 0) Then

                    Return False

                ElseIf (strDomainUserName = "127.0.0.1") Then

                    Return False

                ElseIf (strDomainUserName = "..") Then

                    Return False

                ElseIf (strDomainUserName = ".") Then

                    Return False

                ElseIf (String.Compare(strDomainUserName, "localhost", True) = 0) Then

                    Return False


                Else

                    Return True

                End If
            ElseIf strDomainUserName.Contains("@") Then
                Return True
            Else
                Return False

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error Then
                MessageBox.Show(ex.ToString())
            End If
            Return False
        End Try

    End Function
    ''' <summary>
    ''' GetComputerDomain throws when the machine is not joined to a domain, and that lands in the
    ''' Catch, which returns False without logging.
    ''' </summary>
    Public Function Isdomain() As Boolean
        Try
            If System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain.ToString = "" Then

                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function


End Module
