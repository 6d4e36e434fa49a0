' Holds shared server-side helpers: a product key check, SQL Server queries against master for
' FILESTREAM, full-text, file paths and version, WMI calls for FILESTREAM and the processor ID,
' and the startup login flow. Login works through module-level state. ShowLogin stores the login
' form's window handle in the current user's registry so DocavaultRunning can later find and raise
' that window. ServerLogin sets objDB and strConnectMode (1 after the stored user passes the group
' check, 3 for silent or ignored login) and falls back to ShowLogin. Errors are written with
' WriteLogServer, shown as raw text only when show_error is set, and often followed by a localized
' warning from Message.
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports System.Threading
Imports System.Net.Mail
Imports Microsoft.Win32
Imports System.Text
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports DevExpress.XtraEditors
Imports System.Resources
Imports DevExpress.XtraGrid
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Management
Imports DevExpress.XtraTreeList

Imports System.Security.Cryptography
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Security.AccessControl
Imports DevExpress.XtraRichEdit
Imports System.Drawing.Drawing2D
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports UnRarNet
Imports System.ComponentModel.Design
Imports DVCommon


Partial Module MainModule

    ''' <summary>
    ''' Checks five 5-character key groups, passed in order, with no lookup. It tests only their
    ''' internal consistency and returns True when every check passes.
    ''' </summary>
    Public Function ValidateKeyMelranexEnterpriseWEB(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean

        Dim strEncryptKey, strOrigKey, xOrgKey, strNewKey, strData As String
        Dim iSum As Integer

        ' A blank or whitespace-only group fails here, before any position is read.
        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
            Return False
        End If

        ' Every group must be exactly 5 characters. The Mid calls below read positions up to 5, so
        ' this keeps every extracted character defined.
        If Not Len(strKey1) = 5 Or Not Len(strKey2) = 5 Or Not Len(strKey3) = 5 Or Not Len(strKey4) = 5 Or Not Len(strKey5) = 5 Then
            Return False
        End If

        'Logical Check
        If Not Mid(strKey2, 1, 1) = Mid(strKey3, 3, 1) Then
            Return False
        End If
        ' Second cross-group rule: the third character of group 4 must equal the fifth of group 5.
        ' The rule above ties group 2 to group 3 in the same way.
        If Not Mid(strKey4, 3, 1) = Mid(strKey5, 5, 1) Then
            Return False
        End If

        strData = strKey1 & strKey2 & strKey3 & strKey4 & strKey5
        ' Gathers ten characters from scattered fixed positions across all groups into strOrigKey.
        ' The groups are not read in order.
        strOrigKey = Mid(strKey5, 1, 1) & Mid(strKey3, 1, 2) & Mid(strKey2, 4, 1) & Mid(strKey4, 1, 2) & _
                     Mid(strKey4, 4, 1) & Mid(strKey1, 1, 2) & Mid(strKey5, 4, 1)

        ' Gathers ten other positions into strEncryptKey. It must later match a value derived from
        ' strOrigKey, so the two sets of positions check each other.
        strEncryptKey = Mid(strKey4, 5, 1) & Mid(strKey5, 2, 2) & Mid(strKey1, 3, 2) & Mid(strKey2, 2, 2) & _
                        Mid(strKey3, 4, 2) & Mid(strKey2, 5, 1)

        ' Four characters of strOrigKey, at positions 7, 3, 4 and 6, must have fixed character
        ' codes. Any mismatch rejects the key before the digit comparison.
        iSum = Asc(Mid(strOrigKey, 7, 1))
        If Not iSum = 77 Then Return False

        iSum = Asc(Mid(strOrigKey, 3, 1))
        If Not iSum = 71 Then Return False

        iSum = Asc(Mid(strOrigKey, 4, 1))
        If Not iSum = 72 Then Return False

        iSum = Asc(Mid(strOrigKey, 6, 1))
        If Not iSum = 76 Then Return False
        Dim i As Integer
        ' Reduces each character of strOrigKey to the last digit of its character code, so a
        ' character with code 65 contributes "5". xOrgKey ends up as ten digits.
        For i = 1 To Len(strOrigKey)
            xOrgKey = xOrgKey & Microsoft.VisualBasic.Right(CStr(Asc(Mid(strOrigKey, i, 1))), 1)
        Next

        For i = 1 To Len(xOrgKey)
            ' Maps each digit d to the character with code 80 + d, so in the example 5 becomes the
            ' character with code 85. Digits run from 0 to 9, so the results stay within codes 80
            ' to 89.
            strNewKey = strNewKey & Chr(80 + CInt(Mid(xOrgKey, i, 1)))
        Next

        ' The key is valid only if the ten derived characters equal strEncryptKey exactly,
        ' position by position.
        If Not strEncryptKey = strNewKey Then Return False

        Return True


    End Function
    ''' <summary>
    ''' Returns the characters of the text in reverse order. On failure, including a Nothing
    ''' argument, it shows the exception text and returns Nothing.
    ''' </summary>
    Public Function ReverseString(ByVal strOrigionalText As String) As String
        Try
            Dim reversedArray As Char()
            Dim finalrevresedstring As String
            reversedArray = strOrigionalText.ToCharArray()
            Array.Reverse(reversedArray)
            finalrevresedstring = New String(reversedArray)
            Return finalrevresedstring
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Function
    ''check filestream status
    Function chkFileStreamStatus(ByVal instName As String, ByVal saPwd As String, ByVal db As String, ByVal dbUser As String) As Integer
        ' Returns a FILESTREAM status code: 1 when the instance has it disabled, 2 when the named
        ' database already has a FILESTREAM file, 4 when it is enabled but the database has none,
        ' and 3 on any error. The connection always targets master with the given SQL login.
        Dim conn As SqlConnection = Nothing
        Dim cmd As SqlCommand
        Try
            Dim cSDB As String =
                      "Data Source=" & instName + ";" +
                      "Initial Catalog=master;User ID=" + dbUser + ";password=" + saPwd + ""
            conn = New SqlConnection(cSDB)
            conn.Open()
            cmd = New SqlCommand
            cmd.CommandText = "SELECT SERVERPROPERTY ('FilestreamConfiguredLevel') CONFIGLEVEL"
            cmd.Connection = conn
            Dim val As String
            val = cmd.ExecuteScalar.ToString
            ' val is text but is compared with 0 through implicit numeric conversion. A configured
            ' level of 0 ends here, before the database is checked.
            If val = 0 Then Return 1
            cmd = New SqlCommand
            cmd.CommandText = "SELECT COUNT(*) FROM SYS.master_files WHERE database_id = DB_ID(@db) and type_desc='FILESTREAM'"
            ' The name is passed as a parameter, so it needs no quoting. Nothing is sent as an
            ' empty string.
            cmd.Parameters.AddWithValue("@db", If(db, String.Empty))
            cmd.Connection = conn
            If cmd.ExecuteScalar > 0 Then Return 2
            Return 4
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            XtraMessageBox.Show(Message("SE36"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 3
        Finally
            ' Runs on every exit path, including the early Returns, so the connection is closed
            ' whether or not a query succeeded.
            If Not conn Is Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End If
        End Try
    End Function

    'check full text status

    Function chkFullTextStatus(ByVal instName As String, ByVal saPwd As String, ByVal dbUser As String) As Boolean
        ' Returns True when the instance reports the full-text component as installed. On a
        ' connection or query error it logs, warns and returns False, so False does not tell
        ' failure apart from absence.
        Dim conn As SqlConnection = Nothing
        Dim cmd As SqlCommand
        Try
            Dim cSDB As String =
                      "Data Source=" & instName + ";" +
                      "Initial Catalog=master;User ID=" + dbUser + ";password=" + saPwd + ""
            conn = New SqlConnection(cSDB)
            conn.Open()
            cmd = New SqlCommand
            cmd.CommandText = "SELECT FULLTEXTSERVICEPROPERTY('ISFULLTEXTINSTALLED')"
            cmd.Connection = conn

            ' The scalar is compared with 0 through implicit conversion, and any nonzero value
            ' counts as installed.
            If cmd.ExecuteScalar = 0 Then Return False Else Return True

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            XtraMessageBox.Show(Message("SE36"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Finally
            If Not conn Is Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns one value from sys.master_files for a database. With getFile "DB" this is the
    ''' physical path of its data file, and with "LOG" it is the name column of its log file. Any
    ''' other getFile leaves dbPath unset and returns Nothing. useDVSA switches from the caller's
    ''' credentials to the fixed service login with DVsa.
    ''' </summary>
    Public Function getDBPath(ByVal instName As String, ByVal saPwd As String, ByVal db As String, ByVal getFile As String, ByVal dbUser As String, Optional ByVal useDVSA As Boolean = False) As String
        Dim cmd As SqlCommand
        Dim conn As SqlConnection
        Dim strConn As String
        Try
            If Not useDVSA Then
                strConn = "Data Source=" & instName + ";" +
                      "Initial Catalog=master;User ID=" + dbUser + ";password=" + saPwd + ""
            Else
                strConn = "Data Source=" & instName + ";" +
                   "Initial Catalog=master;User ID=DVSBSA;password=" + DVsa + ""
            End If
            Dim dbPath As String
            conn = New SqlConnection(strConn)
            conn.Open()
            cmd = New SqlCommand
            If getFile = "LOG" Then
                cmd.CommandText = "SELECT name FROM  sys.master_files WHERE database_id = DB_ID(@db) and type_desc='LOG'"
                cmd.Parameters.AddWithValue("@db", If(db, String.Empty))
                cmd.Connection = conn
                ' ExecuteScalar reads only the first row, so a database with several files of that
                ' type yields just one. If nothing matches, ToString on the empty result throws
                ' and the catch path returns Nothing.
                dbPath = cmd.ExecuteScalar.ToString
            ElseIf getFile = "DB" Then
                cmd.CommandText = "SELECT physical_name FROM  sys.master_files WHERE database_id = DB_ID(@db) and type_desc='ROWS'"
                cmd.Parameters.AddWithValue("@db", If(db, String.Empty))
                cmd.Connection = conn
                dbPath = cmd.ExecuteScalar.ToString
            End If
            conn.Close()

            Return dbPath

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            If Not conn Is Nothing Then conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Asks the SQL Server WMI provider to enable FILESTREAM for the named instance, passing access
    ''' level 2 and a share name. True means only that no exception was thrown; the returned code is
    ''' converted to UInt32 but does not affect the result.
    ''' </summary>
    Public Function enableFileStream(ByVal instname As String) As Boolean
        Try
            Dim moObject, I_UInt32, moResult As Object
            ' The object path uses the ComputerManagement10 namespace, so it resolves only where
            ' that provider namespace exists.
            moObject = New ManagementObject("\root\Microsoft\SqlServer\ComputerManagement10:FilestreamSettings='" + instname + "'")
            moResult = moObject.InvokeMethod("EnableFilestream", New Object() {2, "MELRANEX"})
            I_UInt32 = CUInt(moResult)
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            Return False
        End Try
    End Function


    'getversion
    Public Function getDBVersion(ByVal instName As String, ByVal saPwd As String, ByVal dbUser As String) As Integer
        ' Returns the major version number of the instance, or 0 after logging and warning on
        ' failure.
        Dim cmd As SqlCommand
        Dim conn As SqlConnection
        Dim strConn As String
        Try
            ' The builder assembles the connection string, so special characters in the user ID or
            ' password are escaped instead of breaking the string.
            strConn = (New SqlConnectionStringBuilder With {.DataSource = instName, .InitialCatalog = "master", .UserID = dbUser, .Password = saPwd}).ConnectionString

            conn = New SqlConnection(strConn)
            conn.Open()
            cmd = New SqlCommand
            cmd.CommandText = "SELECT SERVERPROPERTY('productversion')"
            cmd.Connection = conn
            strConn = cmd.ExecuteScalar.ToString
            conn.Close()
            ' Keeps only the text before the first dot, so a product version such as "11.0.1"
            ' becomes 11.
            strConn = strConn.Substring(0, strConn.IndexOf("."))
            Dim version As Integer = Convert.ToInt32(strConn)
            Return version

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            XtraMessageBox.Show(Message("SE36"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 0
        End Try
    End Function



    ''' <summary>
    ''' Reads the ProcessorId of the first processor that WMI reports, retrying the query up to four
    ''' times if it throws. A successful query returns at once, even with an empty ID. If all four
    ''' attempts throw, a localized message is shown and the application ends.
    ''' </summary>
    Friend Function GetCpuid()
        Try
            Dim i As Int16
            For i = 0 To 3

                Try
                    Dim cpuInfo As String = String.Empty
                    Dim mc As New ManagementClass("Win32_Processor")
                    Dim moc As ManagementObjectCollection = mc.GetInstances()
                    For Each mo As ManagementObject In moc
                        ' Only the first instance is kept, so any further processors are skipped.
                        If cpuInfo = String.Empty Then
                            cpuInfo = mo.Properties("ProcessorId").Value.ToString()
                        End If

                    Next
                    Return cpuInfo
                Catch ex As Exception

                End Try
            Next
            ' The loop falls through only when every attempt threw. At that point i is 4, so this
            ' branch always runs in that case.
            If i > 3 Then
                XtraMessageBox.Show(Message("SR11"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Parses text in month/day/year order, split on "/", into a Date with no time part. Fewer than
    ''' three parts, non-numeric parts or an impossible date throw; the error is logged and the
    ''' default Date value is returned.
    ''' </summary>
    Function formatdate(ByVal strtemp As String) As Date
        Try

            Dim newstr() As String
            Dim month As String
            Dim day As String
            Dim year As String
            Dim curDate As Date

            newstr = strtemp.Split("/")

            month = newstr(0)
            day = newstr(1)
            year = newstr(2)

            ' The string parts convert to Integer implicitly. The constructor takes year, month,
            ' day, which differs from the input order.
            curDate = New DateTime(year, month, day)

            With curDate
                Return .Date
            End With

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function



#Region "Melranex Running"
    ''' <summary>
    ''' Looks for another running copy of this program for the same user. If the window handle saved
    ''' by ShowLogin still names a window, it restores that window and brings it forward. True means
    ''' an existing window was activated; False means none was found or no handle was stored.
    ''' </summary>
    Public Function DocavaultRunning() As Boolean
        Try
            ' GetProcessesByName includes the current process, so the stored-handle check below
            ' decides the result, not the process count.
            For Each App As Process In Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
                If App.StartInfo.EnvironmentVariables("username") = System.Environment.UserName Then
                    ' An empty stored handle stops the search at once with False. If the key is
                    ' missing, OpenSubKey gives Nothing, and the resulting exception is logged and
                    ' the function returns False.
                    If String.IsNullOrEmpty(Registry.CurrentUser.OpenSubKey("Software\Melranex\Server", False).GetValue("DVHandle")) Then
                        Return False
                    End If
                    Dim handle As Integer = CInt(Registry.CurrentUser.OpenSubKey("SOFTWARE\MELRANEX\Server", False).GetValue("DVHandle"))
                    If IsWindow(handle) = True Then
                        ShowWindow(handle, 1)
                        SetForegroundWindow(handle)
                        ' An alpha of 255 with flag 2 (LWA_ALPHA) makes a layered window fully
                        ' opaque again.
                        SetLayeredWindowAttributes(handle, 0, 255, 2)
                        Return True
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Function
#End Region



    ''' <summary>
    ''' Shows the login dialog modally and acts on its result. Abort ends the process, first
    ''' disposing tray and database objects when the login came from the notify path. Ignore sets
    ''' strConnectMode to 3. crossChk records whether the full login form was requested.
    ''' </summary>
    Sub ShowLogin(Optional ByVal showloginform As Boolean = True)
        crossChk = showloginform
        Try
            If showloginform = False Then
                objlogin = New frmLogin(False)
            Else
                objlogin = New frmLogin()
            End If
            Try
                ' Saves the dialog's window handle per user so DocavaultRunning can reactivate
                ' this window from another copy. A registry failure is ignored so the login still
                ' proceeds.
                Registry.CurrentUser.CreateSubKey("Software\Melranex\Server").SetValue("DVHandle", objlogin.Handle)
            Catch ex As Exception

            End Try
            If objlogin.ShowDialog = Windows.Forms.DialogResult.Abort Then
                If chkCallByNotify = True Then
                    Dim frm As New frmServer
                    frm.dvpNotifyIcon.Icon = Nothing
                    frm.dvpNotifyIcon.Dispose()
                    frm.Dispose()
                    objDB.Dispose()
                End If
                End
            ElseIf objlogin.DialogResult = Windows.Forms.DialogResult.Ignore Then
                strConnectMode = 3
            End If
            Exit Sub
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        Finally
            ' Disposes the form once the dialog returns, for every result that reaches this block.
            If Not objlogin Is Nothing Then
                objlogin.Dispose()
            End If
        End Try
    End Sub



    ''' <summary>
    ''' Connects with the fixed service login, then tries an automatic login for the user remembered
    ''' in the local machine registry. The user must exist with DELFLAG '1' and pass the group check
    ''' for strConnectMode to become 1. Otherwise a silent start sets mode 3 and an interactive
    ''' start opens ShowLogin.
    ''' </summary>
    Public Function ServerLogin(Optional ByVal blnCallFromNotify As Boolean = False) As Boolean

        chkCallByNotify = blnCallFromNotify

        Try
            ' Applies only on the notify path when the SQL service is managed by this program. A
            ' stopped service is started and awaited, then given one extra second before
            ' connecting.
            If blnCallFromNotify AndAlso blnSQLhandleByUS Then
                With docsSQL
                    .Refresh()
                    If .Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        .Start()
                        .WaitForStatus(ServiceProcess.ServiceControllerStatus.Running)
                        Application.DoEvents()
                        Thread.Sleep(1000)
                    End If
                End With
            End If
            connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=DVSBSA;password = " & DVsa
            objDB = New DBOperation.clsSQLDBOperation(connectionString)
            ' When objDB reports blnDBpwd, the password-change dialog runs and every service is
            ' stopped and started again before the stored user is read.
            If objDB.blnDBpwd = True Then
                objDB = Nothing
                Dim frm As New frmChangeSapwd
                frm.ShowDialog()
                Stop_Service(Service.All, False)
                Start_Service(Service.All)
            End If
            strUserId = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("UserID")
            ' A missing RemPass value converts to False, which leads to the silent mode 3 or the
            ' login prompt.
            Dim remPwd As Boolean = CBool(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("RemPass"))
            If remPwd = False Then ''Password is not stored.
                If blnSilent Then
                    strConnectMode = 3
                    Exit Function
                End If
                ShowLogin()
                Exit Function
            End If
            Dim authDs As DataSet
            ' The stored ID is embedded with single quotes doubled, so a quote in it cannot end
            ' the SQL string literal.
            authDs = objDB.cmdDataset("SELECT USERID,USERNAME FROM USERMASTER WHERE USERID='" & Replace(strUserId, "'", "''") & "' AND DELFLAG='1' ")
            If authDs.Tables(0).Rows.Count > 0 Then
                strUserName = authDs.Tables(0).Rows(0).Item("USERNAME")
                strUserId = authDs.Tables(0).Rows(0).Item("USERID")
                ' The result is compared as text with "-1". That value sends the user to the login
                ' dialog, or to mode 3 when silent; any other result accepts the auto-login as
                ' mode 1.
                If CStr(objDB.cmdExecuteScalar("SELECT USERID FROM USERGROUP WHERE USERID='" & Replace(strUserId, "'", "''") & "' AND GROUPID='GR0001'", False)) = "-1" Then ''Admin group check
                    If blnSilent Then strConnectMode = 3 Else ShowLogin() ''Login
                Else
                    strConnectMode = 1
                End If
            Else
                If blnSilent Then strConnectMode = 3 Else ShowLogin()
            End If
            objDB.sqlcmd.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes default registry settings for one module under the local machine key. BACKUP gets the
    ''' backup, restore and scheduled backup locations plus a file name; EXPORT gets the disc
    ''' burning options. Other module values match no case and change nothing. CreateSubKey opens an
    ''' existing key, so existing values are overwritten.
    ''' </summary>
    Sub ApplicationDefaultSettings(ByVal strModule As Modules)
        Try
            ' Upper-cases the enum name with the Cl_En culture, so the match does not depend on
            ' the user's culture.
            Select Case strModule.ToString.ToUpper(Cl_En) ''by default values Backup, Export, ..
                Case "BACKUP"
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("BackupLocation", System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments))
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("RestoreLocation", "")
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("schBackupFileName", "Melranex Backup")
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("schBackupLocation", System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments))
                Case "EXPORT"
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("BurningDevice", "-1")
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("FinalizeDisk", "false")
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("CDWriteSpeed", "")
                    Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DVDWriteSpeed", "")
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a localized string by tag through LocRM. An unknown tag gives Nothing, and an
    ''' exception is logged and also returns Nothing.
    ''' </summary>
    Public Function Message(ByVal tag As String) As String
        Try
            Message = LocRM.GetString(tag)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

#Region "Routines"

    ''' <summary>
    ''' Asks the USP_GETNEWSEQVAL stored procedure for the next value of the named sequence and
    ''' returns it trimmed. The parameters are described by five parallel lists in which index k of
    ''' each list belongs to the same parameter, so entries must be added to all of them in the same
    ''' order. It relies on objDB having been created by ServerLogin.
    ''' </summary>
    Public Function GETMAXNO(ByVal Seq_Name As String, ByVal prefix As String, ByVal totalLength As Short) As String
        Try
            Dim al As New ArrayList

            Dim vals As New ArrayList
            Dim ivals As New ArrayList
            Dim ovals As New ArrayList
            Dim sizes As New ArrayList

            al.Add("SEQNAME")
            vals.Add(Seq_Name)
            ' Direction code 1 marks the three inputs and 2 marks the output NEWVAL, matching the
            ' numeric values of ParameterDirection.Input and Output.
            ivals.Add(1)
            ovals.Add(SqlDbType.NVarChar)
            sizes.Add(255)

            al.Add("PREFIX")
            vals.Add(prefix)
            ivals.Add(1)
            ovals.Add(SqlDbType.NVarChar)
            sizes.Add(2)

            al.Add("TOTLENGTH")
            vals.Add(totalLength)
            ivals.Add(1)
            ovals.Add(SqlDbType.Int)
            sizes.Add(100)

            al.Add("NEWVAL")
            ' The output starts as DBNull, and its value is read back through recArr after the
            ' call.
            vals.Add(DBNull.Value)
            ivals.Add(2)
            ovals.Add(SqlDbType.VarChar)
            sizes.Add(50)

            Dim recArr As New ArrayList

            objDB.storeProcedureScalar("USP_GETNEWSEQVAL", al, vals, ivals, recArr, ovals, sizes)
            ' Item 0 of recArr is taken as the new value. On any failure the error is logged and
            ' the function returns Nothing.
            Return recArr.Item(0).ToString.Trim


        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function


#End Region

End Module
