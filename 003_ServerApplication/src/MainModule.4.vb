' Shared server-side helpers: symmetric encryption of stored passwords, Active Directory binding,
' small database and file utilities, cursor handling, and start/stop control of the Windows
' services the server depends on. Encrypt and Decrypt must be called with identical passphrase,
' salt, hash name, iteration count, IV and key size, because the key is rederived from those
' values on each call; GetActiveDirectoryUser relies on this to read the AD password stored in the
' registry. Start_Service and Stop_Service drive the module-level ServiceController fields, which
' must be assigned before either runs. They set the SendServiceAlert registry value to TRUE after
' starting and to FALSE before stopping. Stop_Service calls clearConnection while objDB is still
' open and then disposes objDB, while Start_Service recreates objDB from a rebuilt connection
' string. Most routines log exceptions through WriteLogServer and, when show_error is set, also
' show them in a message box instead of rethrowing.
Imports System.IO
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports DVCommon
Partial Module MainModule
    ''' <summary>
    ''' Cursor saved by WaitCursor and put back by DefaultCursorSB. It holds only one value, so a
    ''' second WaitCursor before the restore saves the wait cursor itself and the original is lost.
    ''' </summary>
    Dim curCursor As Cursor
    ''' <summary>
    ''' Controllers for the services handled by Start_Service and Stop_Service. Those routines call
    ''' Refresh and Status on them directly, so each field must already hold a ServiceController
    ''' when its case runs. Otherwise the exception is logged and the rest of that call is skipped.
    ''' </summary>
    Public docsFileServer As ServiceController
    Public docsOCR As ServiceController
    Public docsSQL As ServiceController
    Public docsMISC As ServiceController
    ''' <summary>
    ''' Reassigned on every start_sqlbrowser call and disposed at the end of it, so it holds no
    ''' usable controller between calls.
    ''' </summary>
    Public sqlBrowser As ServiceController
    Public docsAlert As ServiceController
    Public docsFullText As ServiceController
    ''' <summary>
    ''' GetActiveDirectoryUser declares a ByRef parameter with the same name, which shadows this
    ''' field. That function therefore fills the caller's variable and not this one.
    ''' </summary>
    Private mySearcher As DirectorySearcher
#Region "Function To Encrypt Password"
    ''' <summary>
    ''' Encrypts UTF-8 text with Rijndael in CBC mode and returns Base64. The key is rederived on
    ''' each call from passPhrase, saltValue, hashAlgorithm and passwordIterations, so Decrypt must
    ''' receive the same values. keySize is in bits and must be a size Rijndael accepts (128, 192 or
    ''' 256). initVector must give 16 ASCII bytes to match the default 128-bit block. On any
    ''' exception the error is logged and the function returns Nothing.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            'convert strings into byte arrays
            'let us assume that strings only contain ASCII codes
            'if strings contain Unicode characters, use Unicode encoding
            Dim initVectorBytes As Byte()
            ' ASCII turns each non-ASCII character into '?', so different IV or salt strings
            ' outside ASCII can produce the same bytes.
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()
            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

            'convert out text into a byte array
            Dim plainTextBytes As Byte()
            ' The plaintext uses UTF-8, unlike the salt and IV, so any Unicode text round-trips as
            ' long as Decrypt also decodes with UTF-8.
            plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText)

            'first, we must create a password, from which the key will be derived
            'this password can be generated from the usual sources, such as a user
            'input or a password file
            Dim password As PasswordDeriveBytes
            password = New PasswordDeriveBytes(passPhrase, _
                                               saltValueBytes, _
                                               hashAlgorithm, _
                                               passwordIterations)

            'use the password to generate pseudo-random bytes for the encryption
            'key specify the size of the key in bytes (instead of bits)
            Dim keyBytes As Byte()
            ' keySize / 8 converts bits to bytes: 192 gives 24 key bytes and 256 gives 32. The /
            ' operator yields a Double that is converted to Integer for GetBytes, so a size not
            ' divisible by 8 gets rounded.
            keyBytes = password.GetBytes(keySize / 8)

            'create uninitialized Rijndael encryption objects
            Dim symmetricKey As RijndaelManaged
            ' Created with default settings, including a 128-bit block and PKCS7 padding. Because
            ' of the padding, ciphertext is always a whole number of 16-byte blocks: 5 plaintext
            ' bytes encrypt to 16 bytes, and 16 bytes encrypt to 32.
            symmetricKey = New RijndaelManaged

            'it is reasonable to set encryption mode to Cipher Block Chaining
            'which is the most commonly used mode
            symmetricKey.Mode = CipherMode.CBC

            'Generates encryptor from the existing Key Bytes and Initialization Vector. Key Size will be defined based on the number of the key bytes.
            Dim encryptor As ICryptoTransform
            encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

            'define memory stream which will be used to hold encrypted data
            Dim memoryStream As New MemoryStream

            'define cryptographic stream
            Dim cryptoStream As CryptoStream
            cryptoStream = New CryptoStream(memoryStream, _
                                            encryptor, _
                                            CryptoStreamMode.Write)

            'start encrypting
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

            'finish encrypting
            cryptoStream.FlushFinalBlock()

            'convert our encrypted data from a memory stream into a byte array
            Dim cipherTextBytes As Byte()
            ' Taken only after FlushFinalBlock has written the padded last block; reading the
            ' buffer earlier would miss that block.
            cipherTextBytes = memoryStream.ToArray()

            'close both streams
            memoryStream.Close()
            cryptoStream.Close()

            'convert encrypted data into a base64-encoded string
            Dim cipherText As String
            ' Base64 turns the binary ciphertext into text that can be stored in the registry; for
            ' example, 16 bytes become a 24-character string.
            cipherText = Convert.ToBase64String(cipherTextBytes)

            'return encrypted string
            Return cipherText
        Catch ex As Exception
            ' After the catch, control reaches End Function with no return value, so callers
            ' receive Nothing rather than an exception.
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function
#End Region
#Region "Active Directory "
    ''' <summary>
    ''' Builds an LDAP DirectoryEntry from the AD server, domain, user and encrypted password stored
    ''' under the server's registry key. It then binds that entry to test the credentials and, on
    ''' success, hands back a DirectorySearcher rooted at it through the ByRef argument. It returns
    ''' False if the bind fails (after a message box) or if anything else throws, such as a missing
    ''' registry key or value.
    ''' </summary>
    Public Function GetActiveDirectoryUser(ByRef mySearcher As DirectorySearcher) As Boolean
        Try
            Dim myEntry As New DirectoryEntry
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
            ' The dotted domain becomes LDAP components: "sales.local" splits into two parts, and
            ' the loop builds "/dc=sales,dc=local,".
            Dim strDomain() As String = regKey.GetValue("ADDomain").ToString.Split(".")
            Dim strdomain1 As String = "/"
            For i As Integer = 0 To strDomain.Length - 1
                strdomain1 = strdomain1 & "dc=" & strDomain(i) & ","
            Next
            strdomain1 = strdomain1.Substring(0, strdomain1.Length - 1)
            myEntry.Path = "LDAP://" & regKey.GetValue("ADServer") & strdomain1
            myEntry.Username = regKey.GetValue("ADUser")
            ' The stored value is Base64 ciphertext produced by Encrypt. These arguments must
            ' match the ones used when it was written; otherwise Decrypt logs the error and
            ' returns Nothing.
            myEntry.Password = Decrypt(regKey.GetValue("ADPwd"), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            End Using
            ' Secure makes the bind negotiate Windows authentication with the given user and
            ' password instead of performing a simple bind.
            myEntry.AuthenticationType = AuthenticationTypes.Secure
            mySearcher = New DirectorySearcher(myEntry)
            Try
                ' Reading NativeObject forces the real connection and bind, which DirectoryEntry
                ' otherwise delays. An exception here means the server, path or credentials were
                ' rejected.
                Dim myObject As Object = myEntry.NativeObject
            Catch ex As Exception
                XtraMessageBox.Show(Message("GU29"), CStr(strDVTitleServer), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks a user's own AD credentials by building the same LDAP path as GetActiveDirectoryUser
    ''' but binding as UNAME with UPWD. It returns True only when the bind succeeds. A bind failure
    ''' logs a fixed message and other errors log the exception; both cases return False without
    ''' showing anything.
    ''' </summary>
    Public Function ADUserAuthentication(ByVal UNAME As String, ByVal UPWD As String) As Boolean
        Dim dsADuser As New DataSet
        Try
            Using myEntry As New DirectoryEntry
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
            Dim strDomain() As String = regKey.GetValue("ADDomain").ToString.Split(".")
            Dim strdomain1 As String = "/"
            For i As Integer = 0 To strDomain.Length - 1
                strdomain1 = strdomain1 & "dc=" & strDomain(i) & ","
            Next
            strdomain1 = strdomain1.Substring(0, strdomain1.Length - 1)
            myEntry.Path = "LDAP://" & regKey.GetValue("ADServer") & strdomain1
            End Using
            myEntry.Username = UNAME
            myEntry.Password = UPWD
            myEntry.AuthenticationType = AuthenticationTypes.Secure
            Dim mySearcher As New DirectorySearcher(myEntry)
            Try
                ' Same forced bind as in GetActiveDirectoryUser; here it is the actual credential
                ' check.
                Dim myObject As Object = myEntry.NativeObject
            Catch ex As Exception
                WriteLogServer("Authentication Fail")
                Return False
            End Try
            End Using
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            Return False
        End Try
    End Function
#End Region
#Region "Function To Decrypt Password"
    ''' <summary>
    ''' Reverses Encrypt: Base64-decodes cipherText, rederives the key from the same passphrase,
    ''' salt, hash name, iteration count and key size, and decrypts with the same IV in CBC mode. It
    ''' sets the shared flag blnDecrypt to False on entry and to True when an exception occurs, so
    ''' callers can tell a failure from a real result; in that case the function returns Nothing.
    ''' Wrong key material usually surfaces as a padding exception when the stream is read.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            blnDecrypt = False
            'convert strings defining encryption key characteristics into byte arrays
            Dim initVectorBytes As Byte()
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()
            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

            'convert our cipher text into a byte array
            Dim cipherTextBytes As Byte()
            ' Throws FormatException for text that is not valid Base64, which takes the failure
            ' path and sets blnDecrypt.
            cipherTextBytes = Convert.FromBase64String(cipherText)

            'first, we must create a password, from which the key will be derived
            'this password can be generated from the usual sources, such as a user
            'input or a password file
            Dim password As PasswordDeriveBytes
            password = New PasswordDeriveBytes(passPhrase, _
                                               saltValueBytes, _
                                               hashAlgorithm, _
                                               passwordIterations)

            'use the password to generate pseudo-random bytes for the encryption
            'key specify the size of the key in bytes (instead of bits)
            Dim keyBytes As Byte()
            keyBytes = password.GetBytes(keySize / 8)

            'create uninitialized Rijndael encryption objects
            Dim symmetricKey As RijndaelManaged
            symmetricKey = New RijndaelManaged

            'it is reasonable to set encryption mode to Cipher Block Chaining
            'which is the most commonly used mode
            symmetricKey.Mode = CipherMode.CBC

            'Generates decryptor from the existing Key Bytes and Initialization Vector. Key Size will be defined based on the number of the key bytes.
            Dim decryptor As ICryptoTransform
            decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

            'define memory stream which will be used to hold encrypted data
            Dim memoryStream As MemoryStream
            memoryStream = New MemoryStream(cipherTextBytes)

            'Define cryptographic stream
            Dim cryptoStream As CryptoStream
            cryptoStream = New CryptoStream(memoryStream, _
                                            decryptor, _
                                            CryptoStreamMode.Read)

            'since at this point we don't know what the size of decrypted data
            'will be, allocate the buffer long enough to hold ciphertext;
            'plaintext is never longer than ciphertext
            Dim plainTextBytes As Byte()
            ' ReDim takes the upper bound, so the buffer is one byte longer than the ciphertext.
            ' Padding removal makes the plaintext shorter: 32 cipher bytes holding a 20-byte value
            ' yield 20 bytes read.
            ReDim plainTextBytes(cipherTextBytes.Length)

            'start decrypting
            Dim decryptedByteCount As Integer
            ' decryptedByteCount, not the buffer length, limits the string built below, so the
            ' unused tail of the buffer is ignored.
            decryptedByteCount = cryptoStream.Read(plainTextBytes, _
                                                   0, _
                                                   plainTextBytes.Length)

            'close both streams
            memoryStream.Close()
            cryptoStream.Close()

            'Converts decrypted data into a string
            'Let us assume that the original plaintext string was UTF8-encoded
            Dim plainText As String
            plainText = System.Text.Encoding.UTF8.GetString(plainTextBytes, _
                                                            0, _
                                                            decryptedByteCount)
            'Return decrypted string
            Return plainText
        Catch ex As Exception
            blnDecrypt = True
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
#End Region
#Region "Check Length of String "
    ''' <summary>
    ''' Returns True when the value is longer than 150 characters: 151 characters give True and 150
    ''' give False. An exception is logged, and the function then returns its default, False.
    ''' </summary>
    Public Function CheckPropertyValue(ByVal strVal As String) As Boolean
        Try

            If Not strVal.ToString Is Nothing Then
                If strVal.ToString.Length > 150 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function
#End Region
#Region "Max ID Of Specified Field"
    ''' <summary>
    ''' Returns the next ID for a column as MAX(fieldname) + 1, read through objDB. The field and
    ''' table names are placed into the SQL text as given, so they must be valid identifiers.
    ''' </summary>
    Public Function Max_ID(ByVal fieldname As String, ByVal tabname As String) As Long
        Dim id_ As Long
        Try
            id_ = objDB.cmdExecuteScalar("SELECT MAX(" & fieldname & ") FROM " & tabname, False)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Runs even after an exception, so the function always returns a value. A result of -1
            ' is treated as 0, and because id_ starts at 0, a failed query also yields 1. A
            ' maximum of 41 gives 42.
            If id_ = -1 Then id_ = 0
            Max_ID = id_ + 1
        End Try
    End Function
#End Region
#Region "Delete Folder"
    ''' <summary>
    ''' Deletes a folder tree depth-first. Each file has its attributes reset to Normal before
    ''' deletion so read-only or hidden files do not block it, subfolders are handled by recursion,
    ''' and the emptied folder is deleted last. Returns True on success.
    ''' </summary>
    Public Function DeleteFolder(ByVal dirName As String) As Boolean
        Try
            If Not dirName.EndsWith(Path.DirectorySeparatorChar) Then dirName &= Path.DirectorySeparatorChar
            Dim dirInfo As DirectoryInfo
            Dim thisDir As String
            Dim objectsInThisDir() As String = Directory.GetFileSystemEntries(dirName)
            For Each thisDir In objectsInThisDir
                If Directory.Exists(thisDir) Then
                    ' The recursive result is ignored. If a subfolder fails, that call logs its
                    ' own error, and the still non-empty folder then makes Directory.Delete below
                    ' throw, so this level returns False too.
                    DeleteFolder(thisDir)
                Else
                    If File.Exists(thisDir) Then
                        File.SetAttributes(thisDir, FileAttributes.Normal)
                        File.Delete(thisDir)
                    End If
                End If
            Next
            dirInfo = New DirectoryInfo(dirName)
            ' The folder's own read-only attribute is cleared before Directory.Delete, which needs
            ' no recursion here because every entry was already removed.
            dirInfo.Attributes = FileAttributes.Normal
            Directory.Delete(dirName)
            dirInfo = Nothing
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function
#End Region
#Region "Set/Reset Mouse Cursor "
    ''' <summary>
    ''' Saves the current cursor and shows the wait cursor; pair each call with DefaultCursorSB to
    ''' restore it.
    ''' </summary>
    Public Sub WaitCursor()
        Try
            curCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Restores whatever WaitCursor saved; if WaitCursor was never called, curCursor is Nothing.
    ''' </summary>
    Public Sub DefaultCursorSB()
        Try
            Cursor.Current = curCursor
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region "SQL Browser "
    ''' <summary>
    ''' Starts the SQL Browser service when blnSQLhandleByUS is set and the service is stopped,
    ''' blocking without a time limit until it runs. Any other state, such as running or pending, is
    ''' left alone.
    ''' </summary>
    Sub start_sqlbrowser()
        Try
            If blnSQLhandleByUS Then
                sqlBrowser = New ServiceController("SQLBrowser")
                sqlBrowser.Refresh()
                If sqlBrowser.Status = ServiceControllerStatus.Stopped Then
                    sqlBrowser.Start()
                    sqlBrowser.WaitForStatus(ServiceControllerStatus.Running)
                End If
                sqlBrowser.Dispose()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region "Restart FullText "
    ''' <summary>
    ''' Restarts the SQL full-text launcher service when blnSQLhandleByUS is set: it stops the
    ''' service if running, then starts it if stopped, waiting for each state with no time limit. A
    ''' service in a pending state passes both checks untouched.
    ''' </summary>
    Sub RestartFullText(Optional ByVal status As String = "RESTART")
        Try
            If blnSQLhandleByUS Then
                docsFullText = New ServiceController("MSSQLFDLauncher$MELRANEX")
                ' SpinWait busy-loops a number of iterations, not milliseconds, so this pause is
                ' very short and depends on the CPU.
                System.Threading.Thread.SpinWait(1000)
                ' Refresh is needed because Status returns the value cached at the last Refresh.
                docsFullText.Refresh()
                If docsFullText.Status = ServiceControllerStatus.Running Then
                    docsFullText.Stop()
                    docsFullText.WaitForStatus(ServiceControllerStatus.Stopped)
                End If
                ' Re-read after the stop so the start check sees Stopped instead of the cached
                ' Running.
                docsFullText.Refresh()
                If docsFullText.Status = ServiceControllerStatus.Stopped Then
                    docsFullText.Start()
                    docsFullText.WaitForStatus(ServiceControllerStatus.Running)
                End If

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region "Start Multiple Dependent Services "
    ''' <summary>
    ''' Starts one service, or all of them, if it is currently stopped and waits for it to run. For
    ''' SQL_Server and All it also rebuilds connectionString and creates a new objDB from it. The
    ''' SendServiceAlert registry value is set to TRUE in the Finally block, whether the start
    ''' succeeded or not.
    ''' </summary>
    Public Sub Start_Service(ByVal intIndex As Service)

        Try
            Try
                Select Case intIndex
                    Case Service.FileServer
                        'start docsFileServer
                        docsFileServer.Refresh()
                        If docsFileServer.Status = ServiceControllerStatus.Stopped Then
                            docsFileServer.Start()
                            docsFileServer.WaitForStatus(ServiceControllerStatus.Running)
                        End If

                    Case Service.Misc_Service
                        'start docsMISC
                        docsMISC.Refresh()
                        If docsMISC.Status = ServiceControllerStatus.Stopped Then
                            docsMISC.Start()
                            docsMISC.WaitForStatus(ServiceControllerStatus.Running)
                        End If

                    Case Service.OCRService
                        'start docsOCR
                        If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = True Then
                            docsOCR.Refresh()
                            If docsOCR.Status = ServiceControllerStatus.Stopped Then
                                docsOCR.Start()
                                docsOCR.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                            End If

                        End If
                    Case Service.SQL_Server
                        If blnSQLhandleByUS Then
                            'start docsSQL
                            docsSQL.Refresh()
                            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                                docsSQL.Start()
                                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
                            End If

                        End If

                        ' Set global variable for connection
                        connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=DVSBSA;password=" & DVsa
                        ' The connection string is rebuilt even when SQL Server is not managed
                        ' here. DoEvents keeps the UI responsive, followed by a one-second pause
                        ' before objDB is created below.
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(1000)
                    Case Service.DocsAlert
                        'start docsAlert
                        docsAlert.Refresh()
                        If docsAlert.Status = ServiceControllerStatus.Stopped Then
                            docsAlert.Start()
                            docsAlert.WaitForStatus(ServiceControllerStatus.Running)
                        End If

                    ' All starts SQL Server first so the connection string is in place, then the
                    ' file server, OCR (if enabled), misc and alert services. An exception at any
                    ' step, such as the OCR timeout, skips every later service in this call.
                    Case Service.All
                        If blnSQLhandleByUS Then
                            'start docsSQL
                            docsSQL.Refresh()
                            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                                docsSQL.Start()
                                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
                            End If
                        End If
                        ' Set global variable for connection
                        connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=DVSBSA;password=" & DVsa
                        Application.DoEvents()
                        System.Threading.Thread.Sleep(1000)
                        'start docsFileServer
                        docsFileServer.Refresh()
                        If docsFileServer.Status = ServiceControllerStatus.Stopped Then
                            docsFileServer.Start()
                            docsFileServer.WaitForStatus(ServiceControllerStatus.Running)
                        End If
                        If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = True Then
                            'start docsOCR
                            docsOCR.Refresh()
                            If docsOCR.Status = ServiceControllerStatus.Stopped Then
                                docsOCR.Start()
                                docsOCR.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                            End If
                        End If
                        'start docsMISC
                        docsMISC.Refresh()
                        If docsMISC.Status = ServiceControllerStatus.Stopped Then
                            docsMISC.Start()
                            docsMISC.WaitForStatus(ServiceControllerStatus.Running)
                        End If

                        'start docsAlert
                        docsAlert.Refresh()
                        If docsAlert.Status = ServiceControllerStatus.Stopped Then
                            docsAlert.Start()
                            docsAlert.WaitForStatus(ServiceControllerStatus.Running)
                        End If
                End Select
                ' Replaces objDB with a new instance on the fresh connection string; the
                ' one-second sleeps on either side run only for these two cases.
                If intIndex = Service.SQL_Server Or intIndex = Service.All Then
                    System.Threading.Thread.Sleep(1000)
                    objDB = New DBOperation.clsSQLDBOperation(connectionString)
                    System.Threading.Thread.Sleep(1000)
                End If
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try
        Finally
            ' Runs even when a start failed, so the flag reads TRUE after any Start_Service call;
            ' Stop_Service sets it back to FALSE. Opening the key writable fails if the key is
            ' missing or access is denied, and that exception is not caught here.
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SendServiceAlert", "TRUE")
        End Try
    End Sub
#End Region

#Region "Check users logged in and logging out forcibly "
    ''' <summary>
    ''' Forces out users recorded as logged in with LOGINFROM='0'. Each is marked logged out in
    ''' USERMASTER. For users on a different computer than this one, every SQL Server session from
    ''' that host in this database is killed. The name comparison ignores case, so sessions from
    ''' this machine, including the server's own, stay open. Errors are only logged.
    ''' </summary>
    Public Sub clearConnection()
        Try
            Dim strComputerName As String = My.Computer.Name.ToString()
            Dim dsTemp As DataSet = objDB.cmdDataset("SELECT USERNAME,COMPUTERNAME,IPADDRESS,LOGINTIME,USERID FROM USERMASTER WHERE LOGIN='1' AND LOGINFROM='0'")
            For i As Integer = 0 To dsTemp.Tables(0).Rows.Count - 1

                ' Column 4 is USERID and column 1 is COMPUTERNAME, following the order in the
                ' SELECT. Single quotes are doubled so the values stay inside their string
                ' literals.
                objDB.cmdExecuteNonQuery("UPDATE USERMASTER SET LOGIN='0' WHERE USERID='" & dsTemp.Tables(0).Rows(i)(4).ToString.Replace("'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                If String.Compare(strComputerName, dsTemp.Tables(0).Rows(i)(1).ToString, True) <> 0 Then
                    ' The batch concatenates one KILL per matching session into @SQL and runs it
                    ' with EXEC. For example, sessions 53 and 61 from that host give 'KILL 53;
                    ' KILL 61; '. If none match, @SQL stays NULL and EXEC runs nothing.
                    objDB.cmdExecuteNonQuery("DECLARE @SQL VARCHAR(8000) SELECT @SQL=COALESCE(@SQL,'')+'KILL '+CAST(SPID AS VARCHAR(10))+ '; ' FROM SYS.SYSPROCESSES WHERE DBID=DB_ID('" & DBName.Replace("'", "''") & "') AND HOSTNAME='" & dsTemp.Tables(0).Rows(i)(1).ToString.Replace("'", "''") & "' EXEC(@SQL)  ", Nothing, Nothing, Nothing, Nothing)
                End If
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Stops one service, or all of them, if it is running and waits for it to stop. For
    ''' FileServer, SQL_Server and All it first runs clearConnection, which needs objDB open. objDB
    ''' is then disposed for every index unless blnMainModule is True or blnSQLhandleByUS is False.
    ''' SendServiceAlert is set to FALSE before any service is stopped.
    ''' </summary>
    Public Sub Stop_Service(ByVal intIndex As Service, Optional ByVal blnMainModule As Boolean = False)
        Try
            If intIndex = Service.FileServer Or intIndex = Service.SQL_Server Or intIndex = Service.All Then
                clearConnection()
            End If

            If Not blnMainModule Then
                If blnSQLhandleByUS Then
                    objDB.Dispose()
                End If
            End If
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SendServiceAlert", "FALSE")
            Select Case intIndex
                Case Service.FileServer
                    'stop docsFileServer
                    System.Threading.Thread.SpinWait(1000)
                    docsFileServer.Refresh()
                    If docsFileServer.Status = ServiceControllerStatus.Running Then
                        docsFileServer.Stop()
                        docsFileServer.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If

                Case Service.Misc_Service

                    'stop docsMISC

                    System.Threading.Thread.SpinWait(1000)
                    docsMISC.Refresh()
                    If docsMISC.Status = ServiceControllerStatus.Running Then
                        docsMISC.Stop()
                        docsMISC.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If

                Case Service.OCRService
                    'stop docsOCR
                    System.Threading.Thread.SpinWait(1000)
                    ' As in Start_Service, OCR is skipped unless the OCRService registry value is
                    ' true, and its wait times out after 30 seconds.
                    If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = True Then
                        docsOCR.Refresh()
                        If docsOCR.Status = ServiceControllerStatus.Running Then
                            docsOCR.Stop()
                            docsOCR.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                        End If
                    End If

                Case Service.SQL_Server
                    System.Threading.Thread.SpinWait(1000)
                    If blnSQLhandleByUS Then
                        'stop docsSQL 

                        docsSQL.Refresh()
                        If docsSQL.Status = ServiceControllerStatus.Running Then
                            docsSQL.Stop()
                            docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
                        End If

                    End If
                Case Service.DocsAlert
                    'stop docsAlert
                    docsAlert.Refresh()
                    If docsAlert.Status = ServiceControllerStatus.Running Then
                        docsAlert.Stop()
                        docsAlert.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If

                ' All stops the file server, SQL Server, OCR, misc and alert services in that
                ' order. An exception, such as an OCR timeout, is logged and leaves the later
                ' services running.
                Case Service.All
                    System.Threading.Thread.SpinWait(1000)
                    'stop docsFileServer
                    docsFileServer.Refresh()
                    If docsFileServer.Status = ServiceControllerStatus.Running Then
                        docsFileServer.Stop()
                        docsFileServer.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If

                    If blnSQLhandleByUS Then
                        'stop docsSQL
                        System.Threading.Thread.SpinWait(1000)
                        docsSQL.Refresh()
                        If docsSQL.Status = ServiceControllerStatus.Running Then
                            docsSQL.Stop()
                            docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
                        End If

                    End If
                    If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = True Then
                        'stop docsOCR
                        System.Threading.Thread.SpinWait(1000)
                        docsOCR.Refresh()
                        If docsOCR.Status = ServiceControllerStatus.Running Then
                            docsOCR.Stop()
                            docsOCR.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                        End If
                    End If

                    'stop docsMISC
                    System.Threading.Thread.SpinWait(1000)
                    docsMISC.Refresh()
                    If docsMISC.Status = ServiceControllerStatus.Running Then
                        docsMISC.Stop()
                        docsMISC.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If

                    'stop docsAlert
                    docsAlert.Refresh()
                    If docsAlert.Status = ServiceControllerStatus.Running Then
                        docsAlert.Stop()
                        docsAlert.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If

            End Select
            System.Threading.Thread.SpinWait(1000)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Sub to stop Restorer optimization "

    Public Sub RestoreOptimization_StartService()
        Try

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Sub to start Restorer optimization "

    Public Sub RestoreOptimization_StopService()

        Try
            Try

            Catch ex As Exception
                If show_error Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

End Module
