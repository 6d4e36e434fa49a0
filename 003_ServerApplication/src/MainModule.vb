' Checks that the server's SQL Server database and a local service on TCP port 3831 are reachable,
' reattaching the database files when needed, and validates the stored license key.
' checkSQL_FileServer drives the database path. It connects through clsSQLDBOperation, and the
' flags that object reports decide what follows: it may ask for the sa password again and restart
' services, or it may kill sessions (srvconnectionMain), detach (dbDetach) and reattach (dbAtach)
' the database, then restart SQL Server. A port probe then tells a stopped file service apart from
' a SQL failure. Module fields carry shared state: DBName, sqlInstanceName and SApwd are
' overwritten from the registry by different methods, and connForAtach, cmdAtach, srvConn and srv
' are reused across calls. IsRegister and ValidateKeyOCR check license keys given as five groups
' of five characters.
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Security
Imports System.ServiceProcess
Imports System.Management
Imports RecordManagement
Imports OpenVault
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo
Imports DBOperation
Imports System.Collections.Specialized
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports DVCommon

Partial Module MainModule
    ''' <summary>
    ''' Number of users granted on an unexpired trial; IsRegister copies it into strNoOfUsers.
    ''' </summary>
    Public Const TRIAL_USER As Integer = 10
    ''' <summary>
    ''' Assigned by checkSQL_FileServer, whose branches depend on this object's blnDBpwd, blnDBused
    ''' and blnConOpen flags and its sqlException.
    ''' </summary>
    Public objDB As clsSQLDBOperation
    Public connectionString As String
    ''' <summary>
    ''' Passphrase IsRegister uses to decrypt the stored license key, so a stored key decrypts
    ''' correctly only where this value is the same.
    ''' </summary>
    Public CpuId As String
    ''' <summary>
    ''' When True, checkSQL_FileServer may detach and reattach the database and restart the SQL
    ''' Server service itself if the database is reported as not in use.
    ''' </summary>
    Public blnSQLhandleByUS As Boolean

    ''' <summary>
    ''' Overwritten from the registry value DBName each time dbAtach runs, so later queries use the
    ''' registry name.
    ''' </summary>
    Public DBName As String
    ''' <summary>
    ''' The parameterless dbDetach replaces this with the registry value SQLInstanceName.
    ''' </summary>
    Public sqlInstanceName As String
    ''' <summary>
    ''' Refreshed by dbDetach(flag) from the decrypted registry value SAPwd; srvconnectionMain reads
    ''' whatever value is current when it runs.
    ''' </summary>
    Public SApwd As String

    ''' <summary>
    ''' Password for the DVSBSA login. When empty or Nothing, checkSQL_FileServer falls back to the
    ''' sa login. dbDetach(flag), dbAtach outside SETUP and the second attempt in srvconnectionMain
    ''' use DVSBSA with this value regardless.
    ''' </summary>
    Public DVsa As String

    ''' <summary>
    ''' Shared by dbDetach(flag) and dbAtach; each call assigns a new connection and disposes it in
    ''' its Finally block, so the two must not run concurrently.
    ''' </summary>
    Dim connForAtach As SqlConnection
    Dim cmdAtach As SqlCommand
    ''' <summary>
    ''' srv ends up holding the last server object created by srvConnectionMain or dbAtach.
    ''' </summary>
    Dim srvConn As ServerConnection
    Dim srv As Server

    ''' <summary>
    ''' Login used for the first session-killing attempt in srvconnectionMain.
    ''' </summary>
    Public dbUserName As String

    Public strEncryptedKey As String
    Public strDecryptedKey As String
    ''' <summary>
    ''' Licensed user count; IsRegister sets it to TRIAL_USER on a trial and calls UserCount after a
    ''' key is accepted.
    ''' </summary>
    Public strNoOfUsers As Short

    Public blnTrail As Boolean
    ''' <summary>
    ''' Read by IsRegister right after Decrypt; when True the key is treated as unreadable and LC5
    ''' is shown.
    ''' </summary>
    Public blnDecrypt As Boolean

    ''' <summary>
    ''' Name of a directory directly under the documents path that dbAtach requires, next to the DB
    ''' folder, before it will attach.
    ''' </summary>
    Public FSname As String

    ''' <summary>
    ''' Returns True only when the SQL connection opens and a TCP connection to port 3831 on
    ''' localhost succeeds. Any unexpected exception is logged, and the function then falls through
    ''' to its default of False.
    ''' </summary>
    Public Function checkSQL_FileServer() As Boolean
        Dim objControl As DevExpress.Utils.WaitDialogForm

        Try

            ' Login choice: an unset DVsa means the sa account is used. For example, DVsa =
            ' Nothing builds "...;User ID=sa;password=" followed by SApwd.
            If DVsa = "" Or DVsa Is Nothing Then
                connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=sa;password=" & SApwd
            Else
                connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=DVSBSA;password=" & DVsa
            End If
            objDB = New clsSQLDBOperation(connectionString)

            ' Cancelling the password dialog ends the whole process through End. On OK, all
            ' services are stopped and started again behind a wait dialog.
            If objDB.blnDBpwd = True Then  '' if opening connection then its PWD-R
                objDB = Nothing
                Dim objfrmChangeSapwd As New frmChangeSapwd
                If objfrmChangeSapwd.ShowDialog() = DialogResult.Cancel Then
                    End
                End If
                objControl = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New System.Drawing.Size(150, 50))
                objControl.Show()

                Stop_Service(Service.All, False) 'to stop the services
                Start_Service(Service.All)  'to start the services
                objControl.Dispose()

            ElseIf objDB.blnDBused = False And blnSQLhandleByUS = True Then
                Dim strPath As String = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation"), String)
                Dim blnDBdetach As Boolean
                srvconnectionMain()

                dbDetach(False)  'first we check USER db can detach or not
                blnDBdetach = dbAtach(sqlInstanceName, SApwd, strPath, "MAIN", "sa") 'for USER db
                ' A failed attach returns before SQL Server is restarted.
                If blnDBdetach = False Then Return False

                Stop_Service(Service.SQL_Server, False) 'to stop the services
                Start_Service(Service.SQL_Server)
            End If

            If objDB.blnConOpen = True Then
                '' 1)Checking socket connection- whether port are open or not to connect FILE server programatically 
                Dim socketError As Exception = Nothing
                ' The probe connects and closes at once; success alone shows something is
                ' listening on 3831, and no data is exchanged.
                Dim socket As New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
                Try

                    Dim ip As System.Net.IPAddress = System.Net.Dns.Resolve("localhost").AddressList(0)
                    Dim port As Int32 = 3831
                    Dim pEnd As System.Net.IPEndPoint = New System.Net.IPEndPoint(ip, port)
                    socket.Connect(pEnd)
                    If socket.Connected Then socket.Close()
                Catch ex As Exception
                    socketError = ex

                Finally
                    ' Close runs in Finally so the socket is released whether Connect succeeded or
                    ' threw.
                    socket.Close()
                End Try
                If socketError IsNot Nothing Then
                    Dim strEx As String = socketError.Message
                    ' The failure kind is recognised from the start of the exception text, matched
                    ' here against fixed English wording; any other wording falls to the SR5
                    ' message.
                    If strEx.StartsWith("No connection could be made because the target machine actively refused it") Then
                        XtraMessageBox.Show(Message("SR3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf strEx.StartsWith("A connection attempt failed because the connected party did not properly respond after a period of time, or established connection failed because connected host has failed to respond") Then
                        XtraMessageBox.Show(Message("SR4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        XtraMessageBox.Show(Message("SR5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Return False
                Else
                    Return True
                End If
            Else
                ' SQL connection failed, and the port probe decides what is reported. If the port
                ' answers, the SQL error itself is shown; if not, the file service machine is
                ' reported as unreachable.
                Dim socketError As Exception = Nothing
                Dim socket As New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
                Try 'check whether file service machine is on with sql or not
                    Dim ip As System.Net.IPAddress = System.Net.Dns.Resolve("localhost").AddressList(0)
                    Dim port As Int32 = 3831
                    Dim pEnd As System.Net.IPEndPoint = New System.Net.IPEndPoint(ip, port)
                    socket.Connect(pEnd)
                    If socket.Connected Then socket.Close()

                Catch ex As Exception
                    socketError = ex

                Finally
                    socket.Close()
                End Try

                If socketError Is Nothing Then
                    Dim strEx As String = objDB.sqlException.Message
                    ' InStr returns 0 when the resource text is absent, so any occurrence of the
                    ' network-request text selects SR6 instead of the raw SQL message.
                    If InStr(strEx, My.Resources.Err_NetworkRequest) <> 0 Then
                        XtraMessageBox.Show(Message("SR6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        XtraMessageBox.Show(strEx, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Return False
                Else
                    Dim strEx As String = socketError.Message
                    ' Unlike the first branch, these checks match the socket error against
                    ' resource strings.
                    If strEx.StartsWith(My.Resources.Err_ConnRefuse) Then
                        XtraMessageBox.Show(Message("SR8"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf strEx.StartsWith(My.Resources.Err_ConnAttempFail) Then
                        XtraMessageBox.Show(Message("SR9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        XtraMessageBox.Show(Message("SR10"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    Return False
                End If
            End If


        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            ' objControl is only assigned in the password branch; on other paths it is Nothing and
            ' nothing is disposed.
            If Not objControl Is Nothing Then objControl.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Kills every session on DBName in two attempts, first with dbUserName and SApwd, then with
    ''' DVSBSA and DVsa. Each attempt's failure is only logged, so one working login is enough and
    ''' the method never throws.
    ''' </summary>
    Private Sub srvconnectionMain()
        Try
            Dim sConn As ServerConnection = New ServerConnection(sqlInstanceName, dbUserName, SApwd)
            srv = New Server(sConn)
            Dim Cdb As Database = srv.Databases(DBName)
            ' KillAllProcesses is skipped when the instance has no database of that name.
            If Cdb IsNot Nothing Then
                srv.KillAllProcesses(DBName)
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
        Try
            Dim sConn As ServerConnection = New ServerConnection(sqlInstanceName, "DVSBSA", DVsa)
            srv = New Server(sConn)
            Dim Cdb As Database = srv.Databases(DBName)
            If Cdb IsNot Nothing Then
                srv.KillAllProcesses(DBName)
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Removes DBName from the instance named in the registry. It detaches the database when its
    ''' primary file still exists on disk, drops it when the file is gone, and returns early when no
    ''' such database exists. Errors are logged and not rethrown.
    ''' </summary>
    Sub dbDetach()
        '' read my.registry
        sqlInstanceName = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName"), String)

        ' Signs in as sa (Windows sign-in is not had under Mono) and takes the instance name from the registry, not from the
        ' current sqlInstanceName.
        Dim connection As New System.Data.SqlClient.SqlConnection("Data Source='" & sqlInstanceName & "';User ID=sa;Password='" & SApwd & "'")
        Dim command As System.Data.SqlClient.SqlCommand

        Try

            connection.Open()

            ' A Nothing DBName is passed as an empty name, which matches no rows and ends the
            ' method.
            command = New SqlCommand("SELECT COUNT(*) FROM SYS.DATABASES WHERE [NAME] = @DBName")
            command.Parameters.AddWithValue("@DBName", If(DBName, ""))
            command.Connection = connection

            If command.ExecuteScalar() = CInt(0) Then
                command.Dispose()
                connection.Dispose()
                ' Returning here still runs the Finally block, which disposes the same objects
                ' again.
                Return
                ' break out - no database of this name
            End If

            ' first, check if the MDF file exists, and if so, how 
            ' we should be setting this database 
            ' detach should be OK in this case 
            command = New SqlCommand()
            command.CommandText = "SELECT FILENAME FROM MASTER..SYSDATABASES WHERE NAME=@DBName"
            command.Parameters.AddWithValue("@DBName", If(DBName, ""))
            command.Connection = connection

            ' File.Exists checks this machine's file system, so the detach path is taken only when
            ' the recorded file path is visible here; otherwise the database is dropped.
            If File.Exists(CStr(command.ExecuteScalar())) Then

                command = New SqlCommand()
                command.CommandText = "EXEC master.dbo.sp_detach_db @dbname = @DBName, @keepfulltextindexfile=N'true'"
                command.Parameters.AddWithValue("@DBName", If(DBName, ""))

            Else

                command = New SqlCommand()
                ' An identifier cannot be a parameter, so the name is bracket-quoted with each "]"
                ' doubled; for example, a]b becomes [a]]b].
                command.CommandText = "DROP DATABASE [" & DBName.Replace("]", "]]") & "]"

            End If

            command.Connection = connection

            command.ExecuteNonQuery()
            command.Dispose()
            connection.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        Finally
            If command IsNot Nothing Then command.Dispose()
            connection.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Takes DBName offline and detaches it with the DVSBSA login. With flag False, the offline
    ''' step runs first and errors are logged and swallowed. With flag True, the offline step is
    ''' skipped and open or detach errors are rethrown to the caller.
    ''' </summary>
    Public Sub dbDetach(ByVal flag As Boolean)

        '' read my.registry
        SApwd = Decrypt(CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"), String), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        ' SApwd is decrypted from the registry before the connection is built, so a dbAtach call
        ' made afterwards by checkSQL_FileServer receives the refreshed value.
        connForAtach = New SqlConnection("Data Source='" + sqlInstanceName + "';User ID=DVSBSA;Password='" & DVsa & "'")

        Try
            cmdAtach = New SqlCommand
            Try
                connForAtach.Open()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error = True Then MessageBox.Show(ex.ToString)
                If flag = True Then
                    Throw ex
                End If
                Exit Sub
            End Try
            If flag = False Then
                Try
                    ' ROLLBACK IMMEDIATE rolls back open transactions and disconnects other
                    ' sessions so the detach that follows is not blocked. A failure here is
                    ' logged, and the detach is still attempted.
                    cmdAtach.CommandText = "ALTER DATABASE [" + DBName.Replace("]", "]]") + "] SET OFFLINE WITH ROLLBACK IMMEDIATE"
                    cmdAtach.Connection = connForAtach
                    cmdAtach.ExecuteNonQuery()
                Catch ex As Exception
                    WriteLogServer("Error while taking database to offline " & ex.ToString)
                    If show_error = True Then MessageBox.Show(ex.ToString)
                End Try
            End If
            cmdAtach.CommandText = "EXEC master.dbo.sp_detach_db @dbname = @DBName, @keepfulltextindexfile=N'true'"
            cmdAtach.Parameters.AddWithValue("@DBName", If(DBName, ""))
            cmdAtach.Connection = connForAtach
            Try
                cmdAtach.ExecuteNonQuery()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error = True Then MessageBox.Show(ex.ToString)
                If flag = True Then
                    Throw ex
                End If
                ' Exit Sub still passes through the outer Finally, which disposes the command and
                ' closes the connection.
                Exit Sub
            End Try

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            If flag = True Then
                Throw ex
            End If
            Exit Sub
        Finally
            cmdAtach.Dispose()
            connForAtach.Close()
            connForAtach.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Attaches DBName from the files under strPath and returns True on success. With callFrom
    ''' "SETUP" it logs in with DBuser and saPwd and shows no message on failure. Any other value
    ''' uses DVSBSA with DVsa, ignores saPwd and DBuser, and shows a message box.
    ''' </summary>
    Public Function dbAtach(ByVal instName As String, ByVal saPwd As String, ByVal strPath As String, ByVal callFrom As String, Optional ByVal DBuser As String = "sa") As Boolean
        DBName = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName"), String)
        If callFrom = "SETUP" Then
            connForAtach = New SqlConnection("Data Source='" & instName & "';Persist Security Info=True;User ID=" & DBuser & ";Password='" & saPwd & "'")
        Else
            connForAtach = New SqlConnection("Data Source='" & instName & "';Persist Security Info=True;User ID=DVSBSA;Password='" & DVsa & "'")
        End If
        Try
            Try
                ' This connection only confirms that the login works; the attach itself goes
                ' through the SMO Server created below.
                connForAtach.Open()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error = True Then MessageBox.Show(ex.ToString)

                Return False
            End Try
            ''this is used to attach a database to some server
            'This is added for basic task of quick setup build
            If callFrom = "SETUP" Then
                srvConn = New ServerConnection(instName, DBuser, saPwd)
            Else
                srvConn = New ServerConnection(instName, "DVSBSA", DVsa)
            End If
            'end of check for quick setup build
            srv = New Server(srvConn)

            '' first, attach our database files. 
            Dim strAttachDB As New StringCollection
            ' Example: strPath "D:\Docs", DBName "DV" and FSname "FS" require D:\Docs\DB\DV.mdf,
            ' D:\Docs\DB\DV_log.ldf and the directory D:\Docs\FS. All three must exist, or nothing
            ' is attached.
            Dim Mdfname As String = strPath + "\DB\" + DBName + ".mdf"
            Dim ldfname As String = strPath + "\DB\" + DBName + "_log.ldf"
            Dim directoryname As String = strPath + "\" + FSname

            If File.Exists(Mdfname) And File.Exists(ldfname) And Directory.Exists(directoryname) Then
                strAttachDB.Add(Mdfname)
                strAttachDB.Add(ldfname)
                strAttachDB.Add(directoryname)
            Else
                If callFrom = "SETUP" Then
                    Return (False)
                Else
                    XtraMessageBox.Show(Message("GN20"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return (False)
                End If

            End If
            cmdAtach = New SqlCommand

            ' The collection is passed in the order it was filled: data file, log file, then the
            ' directory.
            srv.AttachDatabase(DBName, strAttachDB, AttachOptions.RebuildLog)

            Return True
        Catch ex As Exception
            If callFrom = "SETUP" Then
            Else
                XtraMessageBox.Show(Message("GN21"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            Return False
        Finally
            ' This Finally runs on success and on every failure return, so the SMO connection and
            ' the login check connection are always released.
            If srvConn IsNot Nothing Then srvConn.Disconnect()
            connForAtach.Close()
            connForAtach.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the install runs on an unexpired trial or holds a key that one of three
    ''' validators accepts. Every other outcome, including an exception, returns the default False.
    ''' </summary>
    Private Function IsRegister() As Boolean
        Try


            ' No stored key means trial mode. An expired trial shows LC9 and returns False without
            ' setting a user count.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY") = "" Then

                If IsTrialPeriodExpired() = False Then

                    strNoOfUsers = TRIAL_USER
                    blnTrail = True

                Else '' Only in case of a trial version.
                    XtraMessageBox.Show(Message("LC9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnTrail = False
                    Exit Function
                End If
            Else

                strEncryptedKey = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY"), String)
                ' The key is decrypted with CpuId as the passphrase, binding a stored key to the
                ' value CpuId holds.
                strDecryptedKey = Decrypt(strEncryptedKey, CpuId, "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR_16>", 192)

                If blnDecrypt = True Then XtraMessageBox.Show(Message("LC5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function

                ' The decrypted key is split into five groups: characters 1–5, 6–10, and so on up
                ' to 25. A key shorter than 25 characters makes Substring throw, which lands in
                ' the outer Catch. The first validator is accepted only when blnEnterpriseEdition
                ' is False, and the three validators are tried in order.
                If ValidateKey(strDecryptedKey.Substring(0, 5), strDecryptedKey.Substring(5, 5), strDecryptedKey.Substring(10, 5), strDecryptedKey.Substring(15, 5), strDecryptedKey.Substring(20, 5)) = True And blnEnterpriseEdition = False Then
                    setEnterpriseSB(False)
                    UserCount()
                    blnTrail = False
                ElseIf ValidateKeyMelranexEnterprise(strDecryptedKey.Substring(0, 5), strDecryptedKey.Substring(5, 5), strDecryptedKey.Substring(10, 5), strDecryptedKey.Substring(15, 5), strDecryptedKey.Substring(20, 5)) = True Then
                    setEnterpriseSB(True)
                    UserCount()
                    blnTrail = False
                ElseIf ValidateKeyMelranexEnterpriseNFR(strDecryptedKey.Substring(0, 5), strDecryptedKey.Substring(5, 5), strDecryptedKey.Substring(10, 5), strDecryptedKey.Substring(15, 5), strDecryptedKey.Substring(20, 5)) = True Then
                    ''New flag and key added which is specifically used for melranex enterprise Nfr.
                    '' for setting a cap on backup size 
                    NFR = True
                    setEnterpriseSB(True)
                    UserCount()
                    blnTrail = False
                Else
                    Try
                        ' A key that no validator accepts is wiped. DVSBKEY and OCRKEY are
                        ' cleared, values DVSB1 to DVSB(Key#-1) are deleted and Key# is reset to
                        ' 1; for example, Key# = 4 deletes DVSB1, DVSB2 and DVSB3. A cleanup error
                        ' is only logged, and LC5 is still shown.
                        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("DVSBKEY", "")
                        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRKEY", "")

                        Dim Key_no As Integer = CType(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("Key#"), Integer)
                        For i As Integer = 1 To Key_no - 1
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("DVSB" & i)
                        Next
                        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("Key#", "1")
                    Catch ex As Exception
                        WriteLogServer(ex.ToString)
                    End Try
                    XtraMessageBox.Show(Message("LC5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Function

                End If
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Checks an OCR key given as five groups, using cross-group character rules and a derived
    ''' check string. It reads no registry or module state.
    ''' </summary>
    Public Function ValidateKeyOCR(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean

        Dim intResult As Integer
        Dim strKey As String
        Dim i As Integer
        Dim strKey6, strKey7 As String
        strKey1 = strKey1.Trim
        strKey2 = strKey2.Trim
        strKey3 = strKey3.Trim
        strKey4 = strKey4.Trim
        strKey5 = strKey5.Trim

        ' Groups are trimmed first, so surrounding spaces are allowed, but each trimmed group must
        ' be exactly five characters.
        If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then Return False
        If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
            Return False
        End If
        ' Key1 and Key5 checking ...
        If Mid(strKey1, 5, 1) <> Mid(strKey5, 1, 1) Then Return False
        'Key3 and key4 checking ...
        If Mid(strKey3, 4, 1) <> Mid(strKey5, 5, 1) Then Return False
        ' Together with the two checks above, this makes three characters shared between groups:
        ' key1's fifth equals key5's first, key3's fourth equals key5's fifth, and key3's fifth
        ' equals key4's fourth.
        If Mid(strKey3, 5, 1) <> Mid(strKey4, 4, 1) Then Return False


        strKey = strKey1 + strKey2 + strKey3 + strKey4 + strKey5


        ' Mid is 1-based. strPart1 takes ten characters (1+2+1+2+1+3) from the groups in this
        ' order, and strPart2 takes another ten (3+1+1+2+3).
        Dim strPart1 As String = Mid(strKey1, 4, 1) + Left(strKey1, 2) + Mid(strKey3, 5, 1) + Mid(strKey2, 4, 2) + Mid(strKey4, 5, 1) + Mid(strKey5, 2, 3)
        Dim strPart2 As String = Left(strKey2, 3) + Mid(strKey1, 3, 1) + Mid(strKey4, 1, 1) + Mid(strKey4, 2, 2) + Left(strKey3, 3)

        ' Positions 3, 5, 7 and 9 of strPart1 must hold fixed character codes. These positions
        ' come from key1's second, key2's fourth, key4's fifth and key5's third characters.
        intResult = Asc(Mid(strPart1, 3, 1))
        If intResult <> 77 Then Return False
        intResult = Asc(Mid(strPart1, 5, 1))
        If intResult <> 78 Then Return False

        intResult = Asc(Mid(strPart1, 7, 1))
        If intResult <> 75 Then Return False
        intResult = Asc(Mid(strPart1, 9, 1))
        If intResult <> 76 Then Return False

        For i = 1 To Len(strPart1)
            ' Each character contributes the last decimal digit of its code; for example, code 53
            ' gives "3". Ten characters give ten digits, and strKey6 starts as Nothing, which
            ' concatenation treats as empty.
            strKey6 = strKey6 + Strings.Right(Asc(Mid(strPart1, i, 1)), 1)
        Next
        For i = 1 To Len(strKey6)
            ' Each digit d becomes the character with code 69 + d, so digit 3 becomes code 72 and
            ' every result lies within codes 69 to 78.
            strKey7 = strKey7 & (Chr(69 + (CInt(Mid(strKey6, i, 1)))))
        Next

        ' The key is valid only when strPart2 matches this derived string character for character.
        If strPart2 <> strKey7 Then
            Return False
        Else
            Return True
        End If

    End Function
End Module
