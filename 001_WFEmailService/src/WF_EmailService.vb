' Runs as a Windows service that imports files from watch folders into a SQL Server database.
' OnStart reads the connection settings from the registry, decrypts the password with Decrypt,
' licenses the class-level GdPicture objects and starts a thread whose only job is to create a
' timer that calls GetDet every 60 seconds. GetDet reads the WATCHFOLDER rows and lists each
' folder's files. For each file it tests access with a rename, builds a thumbnail with
' CreateThumbnailNew and reads the bytes. It then stores the file through the INSERTINTOWF or
' NEWFILE stored procedure and recycles, moves or leaves the source. State shared across ticks
' lives in class fields: objDB, dsFF and the blnWatchFolder flag, which makes a tick do nothing
' while the previous scan is still running.
Imports System.Drawing
Imports System.IO
Imports DBOperation
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Security.AccessControl
Imports System.Threading
Imports System.Text
Imports System.Globalization
Imports System.ServiceProcess
Imports System.Environment
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports GdPicture
Imports System.Security.Permissions
Imports DVCommon.ModMain
Imports System.Data.DataColumn
Partial Public Class WF_Email
    Inherits System.ServiceProcess.ServiceBase


#Region "Variable Declaration"
    Public Const CONSTWIDTH As Integer = 180
    ''' <summary>
    ''' Besides serving as a thumbnail height, CONSTHEIGHT is passed in GetDet as the parameter size
    ''' of FFNAME and PHYPATH, so changing it also changes those sizes.
    ''' </summary>
    Public Const CONSTHEIGHT As Integer = 250
    ''' <summary>
    ''' WT and HT are the width and height passed to CreateThumbnailNew for every imported file, so
    ''' each thumbnail is requested at 180 by 250.
    ''' </summary>
    Public WT As Single = 180
    Public HT As Single = 250

    ''' <summary>
    ''' Licensed in OnStart and used by ReleaseGDPImage together with m_main_Img; CreateThumbnailNew
    ''' builds its own imaging objects instead of sharing this one.
    ''' </summary>
    Dim oGdPictureImaging As New GdPicture.GdPictureImaging
    Dim m_main_Img As Integer
    Private ThumbnailID As Int32

    Dim WFThread As Thread
    Dim strDocsPath As String
    Dim sqlInstanceName As String
    Dim DBName As String
    Dim connectionString As String
    Dim objDB As clsSQLDBOperation
    ''' <summary>
    ''' Holds the WATCHFOLDER rows of the current tick. The DataSet lives across ticks, which is why
    ''' GetDet clears its rows before each refill.
    ''' </summary>
    Dim dsFF As New DataSet
    ''' <summary>
    ''' Replaced by GridTable on every tick; GetDirWithFile adds rows to it.
    ''' </summary>
    Dim dtTable As New DataTable
    Dim timerIndex As System.Threading.Timer
    Dim serviceDownTimer As System.Threading.Timer
    ''' <summary>
    ''' Created in WFThreading and drives GetDet once a minute.
    ''' </summary>
    Dim WatchTimer As System.Threading.Timer
    Dim sqlcon As SqlConnection
    Dim blnCheckdownService As Boolean = True
    ''' <summary>
    ''' True while no scan is running. GetDet sets it False on entry and back to True in its Finally
    ''' block, so a timer tick that lands during a long scan returns at once instead of starting a
    ''' second scan over the same files.
    ''' </summary>
    Dim blnWatchFolder As Boolean = True
    Dim dbUserName As String
    Dim DVsa As String
    Dim docsFileServer As System.ServiceProcess.ServiceController
    Dim docsOCR As System.ServiceProcess.ServiceController
    Dim docsSQL As System.ServiceProcess.ServiceController
    Dim blnOCRservice As Boolean
    Dim blnDBservice As Boolean
    Dim blnFileServerService As Boolean

    ''' <summary>
    ''' Operation codes and flag bits for SHFileOperation. MoveToRecycleBinSuppress ORs four of
    ''' them: &amp;H400 Or &amp;H10 Or &amp;H4 Or &amp;H40 gives &amp;H454, while the delete code
    ''' &amp;H3 goes into wFunc instead of the flags.
    ''' </summary>
    Private Enum FO_Func As System.Int16
        FO_COPY = &H2
        FO_DELETE = &H3
        FO_MOVE = &H1
        FO_SILENT = &H4
        FOF_ALLOWUNDO = &H40
        FOF_NOCONFIRMATION = &H10
        FOF_NOCONFIRMMKDIR = &H200
        FOF_NOERRORUI = &H400
    End Enum

    ''' <summary>
    ''' This is the Unicode entry point, so path strings are marshalled as UTF-16.
    ''' </summary>
    Private Declare Unicode Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationW" (ByRef lpFileOp As SHFILEOPSTRUCT) As IntPtr
    ''' <summary>
    ''' Fixed en-US culture for every ToUpper call in this class, so the matches on "DV_IMPORTED",
    ''' ".PDF" and "TIF" do not depend on the server's culture. Under a Turkish culture, for
    ''' example, a lowercase i upper-cases to a dotted capital and "dv_imported" would no longer
    ''' match.
    ''' </summary>
    Dim Cl As CultureInfo = New CultureInfo("en-US", True)
    Dim _saPwd As Object
    Private Property saPwd() As Object
        Get
            Return _saPwd
        End Get
        Set(ByVal value As Object)
            _saPwd = value
        End Set
    End Property
#End Region
#Region "Declare structure for deleting folder or file to recycle bin"
    ''' <summary>
    ''' Sequential layout with Unicode strings, so the fields marshal in declaration order to the
    ''' SHFileOperationW call declared above.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure SHFILEOPSTRUCT
        Dim hwnd As IntPtr
        Dim wFunc As IntPtr
        Public pFrom As String
        Public pTo As String
        Dim fFlags As Integer
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As IntPtr
        Dim lpszProgressTitle As String
    End Structure

#End Region


#Region "Delete Folder in Recyclebin"

    ''' <summary>
    ''' One Shared structure serves every call and every instance. Each call rewrites wFunc, pFrom,
    ''' pTo and fFlags, while the other fields keep whatever the previous call left in them.
    ''' </summary>
    Shared ShFile As SHFILEOPSTRUCT
    ''' <summary>
    ''' Sends a single path to the shell's delete operation with undo allowed, which puts it in the
    ''' Recycle Bin instead of removing it outright, and shows no dialogs. It returns True on
    ''' success. Failures are logged and return False, and the callers in GetDet do not look at the
    ''' result.
    ''' </summary>
    Private Function MoveToRecycleBinSuppress(ByVal src As String) As Boolean
        Try
            ' 3 is the delete code, the same value as FO_Func.FO_DELETE.
            ShFile.wFunc = 3
            ' pFrom is a list of null-terminated paths closed by an extra null. The added
            ' vbNullChar plus the terminator that string marshalling appends form that double
            ' null, so "D:\In\a.pdf" goes out as a one-entry list.
            ShFile.pFrom = src + vbNullChar
            ShFile.pTo = vbNullChar
            ' No error UI and no confirmation keep a service with no desktop from waiting on a
            ' dialog that nobody can answer.
            ShFile.fFlags = FO_Func.FOF_NOERRORUI Or FO_Func.FOF_NOCONFIRMATION Or FO_Func.FO_SILENT Or FO_Func.FOF_ALLOWUNDO

            ' A nonzero result from the shell is logged and returned as False.
            If (SHFileOperation(ShFile).ToInt64() And &HFFFFFFFFL) <> 0 Then
                WriteLogServer("Recycle failed for " & src)
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            Return False
        End Try
    End Function

#End Region
#Region "Check Whether File is in Use"

    ''' <summary>
    ''' Tries to open the file for read-write with no sharing. Success closes the stream and returns
    ''' True, meaning no other handle blocked the exclusive open. Any exception, such as a sharing
    ''' violation, is logged and returns False. GetDet calls this in a wait loop before recycling a
    ''' file.
    ''' </summary>
    Private Function check_file_InUse(ByVal s1 As String) As Boolean
        Try
            ' FileShare.None fails while any other process holds the file open, and this test
            ' relies on that.
            Dim fs As FileStream = File.Open(s1, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            fs.Close()
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            Return False
        End Try
    End Function

#End Region
    Dim oGDPViewver As New GdViewer
    Dim gdpicpdf As New GdPicture.GdPicturePDF
    ''' <summary>
    ''' Reads the settings, checks the database login and only then starts the worker thread. If the
    ''' password check fails or any step throws, the method returns without starting the thread, so
    ''' GetDet never runs until the service is started again.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Try

            ' Base of the document store. Paths below are built as strDocsPath & "\WF\", which
            ' with this value gives "C:\\WF\...". GetDet collapses the doubled backslash with
            ' Replace("\\", "\") before storing PHYPATH.
            strDocsPath = "C:\"

            ' Using closes the key at the end of the block. If the key does not exist, OpenSubKey
            ' returns Nothing and the first GetValue throws into the Catch below.
            Using srvKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
                sqlInstanceName = srvKey.GetValue("SQLInstanceName")
                DBName = srvKey.GetValue("DBName")
                DVsa = srvKey.GetValue("DVSBSa")
                ' The stored value is Base64 ciphertext. Decrypt turns it back into text using
                ' fixed derivation inputs: MD5, 9 iterations and a 192-bit key.
                DVsa = Decrypt(DVsa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                dbUserName = srvKey.GetValue("DBUser")
            End Using
            ' connect timeout=0 makes SqlClient wait without limit when opening a connection, and
            ' MultipleActiveResultSets lets several commands work on one open connection. The
            ' login name is fixed in this string; the DBUser value read above is not part of it.
            connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";connect timeout=0;MultipleActiveResultSets=True;User ID=DVSBSA;password=" & DVsa
            objDB = New clsSQLDBOperation(connectionString)
            ' blnDBpwd is treated as a login-failure flag. When it is True the service logs, drops
            ' objDB and stays idle with no worker thread.
            If (objDB.blnDBpwd) Then
                WriteLogServer("SA user password is not match")
                objDB = Nothing
                Exit Sub
            End If
            blnOCRservice = False
            blnDBservice = False
            blnFileServerService = False
            sqlcon = New SqlConnection(connectionString)
            ' Licenses the class-level GdPicture objects. CreateThumbnailNew registers its own
            ' objects separately, so these calls do not cover it.
            oGdPictureImaging.SetLicenseNumberUpgrade("GDPICTURE_OLD_LICENSE_KEY", "GDPICTURE_LICENSE_KEY")
            oGdPictureImaging.SetLicenseNumberOCRTesseract("GDPICTURE_LICENSE_KEY")
            gdpicpdf.SetLicenseNumber("GDPICTURE_LICENSE_KEY")
            oGDPViewver.SetLicenseNumberUpgrade("GDPICTURE_OLD_LICENSE_KEY", "GDPICTURE_LICENSE_KEY")

            ' The thread only creates the timer and then ends. The scans run on the thread-pool
            ' threads that System.Threading.Timer uses for its callbacks.
            WFThread = New Thread(AddressOf WFThreading)
            WFThread.Start()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' When the runtime reports that it is shutting down, writes SendServiceAlert = "FALSE" to the
    ''' server key; any other stop leaves the value as it was. Opening the key for writing can fail
    ''' for lack of rights, and every failure here is ignored.
    ''' </summary>
    Protected Overrides Sub OnStop()
        Try
            If System.Environment.HasShutdownStarted = True Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SendServiceAlert", "FALSE")
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Decrypt The string"
    ''' <summary>
    ''' Decrypts Base64 ciphertext made with a password-derived key. PasswordDeriveBytes derives
    ''' keySize / 8 bytes from passPhrase and saltValue using the named hash and iteration count.
    ''' RijndaelManaged in CBC mode then decrypts with the ASCII bytes of initVector as the IV. With
    ''' the OnStart arguments, 192 / 8 gives a 24-byte key. Any exception is swallowed and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, _
                                 ByVal passPhrase As String, _
                                 ByVal saltValue As String, _
                                 ByVal hashAlgorithm As String, _
                                 ByVal passwordIterations As Integer, _
                                 ByVal initVector As String, _
                                 ByVal keySize As Integer) _
                         As String
        Try
            Dim initVectorBytes As Byte()
            ' The IV must match RijndaelManaged's default 16-byte block, so initVector has to be
            ' 16 ASCII characters. Any other length throws in CreateDecryptor and ends in the
            ' empty Catch.
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()
            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)
            Dim cipherTextBytes As Byte()
            cipherTextBytes = System.Convert.FromBase64String(cipherText)
            Dim password As PasswordDeriveBytes

            password = New PasswordDeriveBytes(passPhrase, _
                                               saltValueBytes, _
                                               hashAlgorithm, _
                                               passwordIterations)
            Dim keyBytes As Byte()
            ' keySize / 8 is a floating-point division; 192 / 8 = 24.0, which converts to a
            ' 24-byte key.
            keyBytes = password.GetBytes(keySize / 8)

            Dim symmetricKey As New RijndaelManaged
            symmetricKey.Mode = CipherMode.CBC
            Dim decryptor As ICryptoTransform
            decryptor = symmetricKey.CreateDecryptor(keyBytes, _
                                                     initVectorBytes)

            Dim memoryStream As New System.IO.MemoryStream(cipherTextBytes)
            Dim cryptoStream As CryptoStream
            cryptoStream = New CryptoStream(memoryStream, _
                                            decryptor, _
                                            CryptoStreamMode.Read)

            ' A VB array bound is the upper index, so this buffer has Length + 1 bytes. Decrypted
            ' text is never longer than its ciphertext, so this buffer always has room for it.
            Dim plainTextBytes(cipherTextBytes.Length) As Byte
            Dim decryptedByteCount As Integer
            ' One Read is made, and its returned count, not the buffer size, limits the bytes
            ' decoded below, so the spare space at the end of the buffer never becomes text.
            decryptedByteCount = cryptoStream.Read(plainTextBytes, _
                                                   0, _
                                                   plainTextBytes.Length)

            memoryStream.Close()

            cryptoStream.Close()


            Dim plainText As String
            plainText = System.Text.Encoding.UTF8.GetString(plainTextBytes, _
                                                            0, _
                                                            decryptedByteCount)
            Return plainText
        Catch ex As Exception

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Creates the timer disabled (due time -1), then starts it with Change: the first GetDet call
    ''' runs at once and the next ones every 60,000 ms. GetDet takes no argument; VB's relaxed
    ''' delegate conversion lets it stand in for TimerCallback, and the state object the timer
    ''' passes is dropped.
    ''' </summary>
    Public Sub WFThreading()
        Try
            Me.WatchTimer = New System.Threading.Timer(New TimerCallback(AddressOf GetDet), Nothing, -1, 60000)
            WatchTimer.Change(0, 60 * 1000)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole file into an array sized to its length; for a 1,024-byte file, New
    ''' Byte(1023) gives 1,024 elements. A missing or locked file throws to the caller. In GetDet
    ''' that happens before any transaction begins and is logged by the per-file handler.
    ''' </summary>
    Public Function GetBytesFromFile(ByVal fullFilePath As String) As Byte()
        Dim fs As FileStream = File.OpenRead(fullFilePath)
        Dim bytes As Byte() = New Byte(fs.Length - 1) {}
        fs.Read(bytes, 0, Convert.ToInt64(fs.Length))
        fs.Close()
        Return bytes
    End Function
#Region "WF"
    ''' <summary>
    ''' Runs one scan of all watch folders. Each WATCHFOLDER row is either deleted because it is
    ''' marked, or, when due, has its files listed and imported one by one, after which the creation
    ''' time reached is written to LASTMODIFYDATETIME. Rows with a LOCATION go through
    ''' CREATEFOLDERPATH and NEWFILE into the folder tree; rows without one go through INSERTINTOWF.
    ''' Errors are logged per file or per row, so one bad file or folder does not stop the rest of
    ''' the scan.
    ''' </summary>
    Public Sub GetDet()
        Dim dsDestfol As DataSet
        Dim dtProperty As DataTable
        Dim filExist As Boolean = False
        If (blnWatchFolder = True) Then
            Try
                blnWatchFolder = False
                ' If the connection cannot be opened the tick ends. The Finally block still runs,
                ' and the next tick tries again a minute later.
                objDB.OpenConnection()
                If objDB.blnConOpen = False Then
                    blnWatchFolder = True
                    Exit Sub

                End If
                ' Maps a folder path relative to the watch folder to the database ID of its
                ' folder, so CREATEFOLDERPATH runs once per subfolder in a row's scan. It starts
                ' with FOLDERNAME mapped to LOCATION and is emptied at the end of each row.
                Dim hsWFID As New Hashtable
                ' The previous tick's rows are cleared so the refill starts from an empty table,
                ' and only rows with LOCAL_GLOBALWATCHFOLDER = 1 are read. Tables(0) and
                ' Tables("WF") are used interchangeably below, which relies on "WF" being the
                ' first table in dsFF.
                If dsFF.Tables.Contains("WF") Then
                    dsFF.Tables(0).Clear()
                End If
                objDB.cmdDataset("SELECT * FROM WATCHFOLDER WHERE LOCAL_GLOBALWATCHFOLDER = 1", dsFF, "WF")

                ' Gives GetDirWithFile a fresh, empty 26-column table on every tick.
                dtTable = GridTable()

                For j As Integer = 0 To dsFF.Tables(0).Rows.Count - 1
                    Try
                        Try
                            ' WF_DELETED_MARKED is compared with the text "True". A marked row is
                            ' removed from WATCHFOLDER, its tree under strDocsPath\WF\FOLDERNAME
                            ' is deleted with all contents, and the loop moves to the next row
                            ' without scanning. If the folder delete fails, the database row is
                            ' already gone and only the log entry remains.
                            If (dsFF.Tables(0).Rows(j).Item("WF_DELETED_MARKED") = "True") Then
                                objDB.cmdExecuteNonQuery("DELETE FROM WATCHFOLDER WHERE WFID='" & dsFF.Tables(0).Rows(j).Item("WFID").ToString & "'")
                                Try
                                    If Directory.Exists(strDocsPath & "\WF\" & dsFF.Tables(0).Rows(j).Item("FOLDERNAME").ToString) Then
                                        Directory.Delete(strDocsPath & "\WF\" & dsFF.Tables(0).Rows(j).Item("FOLDERNAME").ToString, True)

                                    End If
                                Catch ex As Exception
                                    WriteLogServer("Error While deleting the physical WF " & ex.ToString())
                                End Try
                                Continue For
                            End If
                        Catch ex As Exception
                            WriteLogServer("Error while deleting WF from DB " & ex.ToString())
                            Continue For
                        End Try
                        ' Starts at the scan time and is overwritten with each handled file's
                        ' creation time; this is the value stored in LASTMODIFYDATETIME.
                        Dim dtcheck As DateTime = Now
                        filExist = False
                        ' Keep-original folders are scanned only when due: never scanned before,
                        ' or at least CHECKMINUTES minutes since LASTMODIFYDATETIME. For example,
                        ' with a last value of 10:00 and CHECKMINUTES 15, at 10:14 DateDiff gives
                        ' 14 and the row is skipped, while at 10:15 it gives 15 and the scan runs.
                        ' The stored value is a file's creation time, so a folder whose newest
                        ' file is old is due on every tick. Other folders are scanned on every
                        ' tick.
                        If dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = True Then
                            If dsFF.Tables(0).Rows(j).Item("LASTMODIFYDATETIME") Is System.DBNull.Value Then
                                filExist = True
                            ElseIf (DateDiff(DateInterval.Minute, dsFF.Tables(0).Rows(j).Item("LASTMODIFYDATETIME"), Now) >= dsFF.Tables(0).Rows(j).Item("CHECKMINUTES")) Then
                                filExist = True
                            Else
                                filExist = False
                            End If
                        Else
                            filExist = True
                        End If
                        If (filExist = True) Then
                            ' FOLDERPATH is the source folder being watched; FOLDERNAME is the
                            ' branch under strDocsPath\WF that destination paths are built in.
                            Dim strPath As String = dsFF.Tables(0).Rows(j).Item("FOLDERPATH")
                            Dim strWFName As String = dsFF.Tables(0).Rows(j).Item("FOLDERNAME")
                            Dim destLocation As String
                            Dim WFID As Integer = dsFF.Tables(0).Rows(j).Item("WFID")

                            Dim dirInfo As New DirectoryInfo(strPath)

                            Dim Arr() As System.IO.FileInfo
                            ' A missing source folder skips the row without touching
                            ' LASTMODIFYDATETIME.
                            If (dsFF.Tables("WF").Rows(j).Item("INCLUDESUBFOL") = True) Then
                                If (dirInfo.Exists = True) Then
                                    Arr = dirInfo.GetFiles("*.*", System.IO.SearchOption.AllDirectories)
                                Else
                                    Continue For
                                End If
                            Else
                                If (dirInfo.Exists = True) Then
                                    Arr = dirInfo.GetFiles("*.*", System.IO.SearchOption.TopDirectoryOnly)
                                Else
                                    Continue For
                                End If
                            End If
                            Dim fns As Object
                            ' Picks the files and orders them oldest creation time first, so the
                            ' dtcheck stored after each file rises through the scan. Never-scanned
                            ' folders and move-to-DV_Imported folders leave out any path
                            ' containing DV_IMPORTED, so files already moved are not taken again.
                            ' Delete-from-source folders take every file. Keep-original folders
                            ' take only files created after LASTMODIFYDATETIME.
                            If dsFF.Tables(0).Rows(j).Item("LASTMODIFYDATETIME") Is System.DBNull.Value Then
                                fns = (From FI As FileInfo In Arr Where Not FI.FullName.ToUpper(Cl).Contains("DV_IMPORTED") Order By FI.CreationTime Select FI.FullName)
                            ElseIf dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = False AndAlso dsFF.Tables("WF").Rows(j).Item("DELETEFROMSOURCE") = True Then
                                fns = (From FI As FileInfo In Arr Order By FI.CreationTime Select FI.FullName)
                            ElseIf dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = False AndAlso dsFF.Tables("WF").Rows(j).Item("DELETEFROMSOURCE") = False Then
                                fns = (From FI As FileInfo In Arr Where Not FI.FullName.ToUpper(Cl).Contains("DV_IMPORTED") Order By FI.CreationTime Select FI.FullName)
                            ElseIf dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = True Then
                                ' Both times are converted to text and parsed back, which drops
                                ' fractions of a second. A file created in the same second as the
                                ' stored value therefore does not count as newer and is left out.
                                fns = (From FI As FileInfo In Arr Where (System.DateTime.Parse(FI.CreationTime) > System.DateTime.Parse(dsFF.Tables("WF").Rows(j).Item("LASTMODIFYDATETIME"))) AndAlso Not FI.FullName.ToUpper(Cl).Contains("DV_IMPORTED") Order By FI.CreationTime Select FI.FullName)
                            End If
                            ' For a row with a LOCATION, reads the destination folder's audit,
                            ' security and default-profile IDs, maps FOLDERNAME to LOCATION in
                            ' hsWFID, and loads the watch folder's property values for that
                            ' profile. With no matching folder row, every file of the row later
                            ' throws at the DESTFOLDER Rows(0) reads, and its transaction is
                            ' rolled back and logged.
                            If dsFF.Tables("WF").Rows(j).Item("LOCATION") IsNot DBNull.Value Then
                                dsDestfol = New DataSet
                                objDB.cmdDataset("SELECT F.FOLDERID,F.AUDITID,AUDITINHERIT,F.SECURITYID,PT.PROFILEID FROM FOLDERSTRUCTURE AS F JOIN PROFILETEMPLATE AS PT ON F.PROFILEID=PT.PROFTEMPID WHERE PT.DEFAULTPROFILE=1 AND F.FOLDERID='" & Replace(dsFF.Tables("WF").Rows(j).Item("LOCATION").ToString(), "'", "''") & "'", dsDestfol, "DESTFOLDER")
                                destLocation = dsFF.Tables("WF").Rows(j).Item("LOCATION")
                                hsWFID.Add(dsFF.Tables("WF").Rows(j).Item("FOLDERNAME"), destLocation)
                                If dsDestfol.Tables(0).Rows.Count > 0 Then
                                    dtProperty = objDB.cmdDataTable("SELECT WFP.PROPERTYID,WFP.PROPERTYVALUE FROM WATCHFOLDERPROPERTY AS WFP JOIN PROFILEPROPERTIES AS PP ON  PP.PROPERTYID=WFP.PROPERTYID WHERE PP.PROFILEID='" & Replace(dsDestfol.Tables("DESTFOLDER").Rows(0).Item("PROFILEID").ToString(), "'", "''") & "' AND WFP.WFID= '" & dsFF.Tables("WF").Rows(j).Item("WFID") & "'")
                                End If
                            End If

                            ' fns is held as Object, so this loop enumerates the query late-bound;
                            ' each element is a full path string.
                            For Each fle As String In fns
                                ' The path below the watch folder is taken with "\" as the code's string work expects
                                ' (a no-op on Windows; on Linux MONO_IOMAP=all maps "\" back for the file calls).
                                fle = strPath & fle.Substring(strPath.Length).Replace(Path.DirectorySeparatorChar, "\"c)

                                ''EDITED FOR PATH TOO LONG ISSUE
                                Dim blnLengtherr As Boolean = False
                                ' Says what happens to the source after a successful import: 0
                                ' leaves it in place (keep original), 1 sends it to the Recycle
                                ' Bin (delete from source), and 2 moves it into DV_Imported.
                                Dim intDeletecnst As Int16 = 0
                                Try
                                    Dim rname As String = (fle)
                                    Dim tempFileName As String = Path.GetDirectoryName(fle) & "\" & Path.GetFileNameWithoutExtension(fle) & "dv@r" & Path.GetExtension(fle)
                                    File.Move(rname, tempFileName)
                                    File.Move(tempFileName, fle)
                                Catch ex As Exception
                                    blnLengtherr = True
                                    WriteLogServer(ex.ToString())
                                    ' Kept originals: the scan of this folder ends here, so LASTMODIFYDATETIME stays
                                    ' before this file and the next scan takes it and the files after it.
                                    If dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = True Then Exit For
                                End Try

                                ' A file that failed the rename probe in a folder that does not
                                ' keep originals is skipped this tick, but the date update below
                                ' still runs for it.
                                If (blnLengtherr = False) Then
                                    Dim intPgCntWF As Integer = 0

                                    ' Without a LOCATION the file is staged through INSERTINTOWF
                                    ' with a physical path under strDocsPath\WF, instead of being
                                    ' placed in the folder tree.
                                    If dsFF.Tables("WF").Rows(j).Item("LOCATION") Is DBNull.Value Then ' check condition
                                        Dim strNewFileNameWF As String = ""
                                        Dim strDestPath As String = ""
                                        Dim strDestPathWithoutFile As String = ""
                                        Try
                                            ' Taken before any other work on the file, so the date
                                            ' stored after this file is its creation time.
                                            dtcheck = File.GetCreationTime(fle)
                                            Dim CTimeWF As DateTime = File.GetCreationTime(fle)
                                            Dim MTImeWF As DateTime = File.GetLastWriteTime(fle)
                                            Dim ATimeWF As DateTime = File.GetLastAccessTime(fle)
                                            Dim thbWF1 As Byte()
                                            Dim bytFIData1() As Byte
                                            If dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = False Then
                                                If dsFF.Tables("WF").Rows(j).Item("DELETEFROMSOURCE") = True Then
                                                    ' The database function receives the original file
                                                    ' name and the file's directory with the source path
                                                    ' replaced by FOLDERNAME, and it returns the name
                                                    ' the file is stored under. Quotes are doubled so a
                                                    ' name such as it's.pdf fits inside the SQL literal.
                                                    ' Replace swaps every occurrence of strPath in the
                                                    ' path, not only the leading one.
                                                    strNewFileNameWF = objDB.cmdExecuteScalar("SELECT DBO.FILEMAXNAME_WF('" & Replace(Path.GetFileName(fle), "'", "''") & "','" & Replace(Path.GetDirectoryName(fle.Replace(strPath, strWFName)), "'", "''") & "'," & CType(1, Int32) & ")", False)
                                                    Dim pth As String = fle

                                                    ' Example: strPath "D:\In", FOLDERNAME "Scans" and
                                                    ' file "D:\In\sub\a.pdf" give
                                                    ' "C:\\WF\Scans\sub\a.pdf". The next line cuts the
                                                    ' five characters of "a.pdf" and appends the
                                                    ' returned name. No file is written to this path
                                                    ' here; it is only stored as PHYPATH.
                                                    strDestPath = strDocsPath & "\WF\" & strWFName + pth.Replace(strPath.Substring(0, strPath.Length), "")
                                                    ' Only the last segment, the original file name, is
                                                    ' swapped for the new name.
                                                    strDestPath = strDestPath.Substring(0, strDestPath.Length - Path.GetFileName(fle).Length) & strNewFileNameWF
                                                    intPgCntWF = 0
                                                    ' Sets intPgCntWF through ByRef. When no thumbnail
                                                    ' can be made, the result is Nothing and the page
                                                    ' count stays 0.
                                                    thbWF1 = CreateThumbnailNew(fle, WT, HT, intPgCntWF, 1)

                                                    bytFIData1 = GetBytesFromFile(fle)
                                                    intDeletecnst = 1

                                                Else
                                                    ' Mirrors the source tree inside the watched folder:
                                                    ' "D:\In\sub\a.pdf" needs "D:\In\DV_Imported" plus
                                                    ' the relative directory "\sub". Because this folder
                                                    ' sits inside the watched folder, the DV_IMPORTED
                                                    ' filters above keep its files out of later scans.
                                                    If Not Directory.Exists(strPath & "\DV_Imported") Then
                                                        Directory.CreateDirectory(strPath & "\DV_Imported")
                                                    End If
                                                    Dim strDestPath1 As String = strPath & "\DV_Imported\" & Path.GetDirectoryName(fle.Replace(strPath, ""))
                                                    If Not Directory.Exists(strDestPath1) Then
                                                        Directory.CreateDirectory(strDestPath1)
                                                    End If

                                                    strNewFileNameWF = objDB.cmdExecuteScalar("SELECT DBO.FILEMAXNAME_WF('" & Replace(Path.GetFileName(fle), "'", "''") & "','" & Replace(Path.GetDirectoryName(fle.Replace(strPath, strWFName)), "'", "''") & "'," & CType(1, Int32) & ")", False)

                                                    Dim pth As String = fle
                                                    strDestPath = strDocsPath & "\WF\" & strWFName + pth.Replace(strPath, "")
                                                    strDestPath = strDestPath.Substring(0, strDestPath.Length - Path.GetFileName(fle).Length) & strNewFileNameWF


                                                    ' Move target after the import: the same relative
                                                    ' path under DV_Imported with the file name swapped
                                                    ' for the stored name. chkFileExists then picks a
                                                    ' free name, because File.Move throws when the
                                                    ' target file already exists.
                                                    strDestPathWithoutFile = strPath & "\DV_Imported\" & fle.Replace(strPath, "")
                                                    strDestPathWithoutFile = strDestPathWithoutFile.Substring(0, strDestPathWithoutFile.Length - Path.GetFileName(fle).Length) & strNewFileNameWF
                                                    strDestPathWithoutFile = chkFileExists(strDestPathWithoutFile)
                                                    intPgCntWF = 0
                                                    thbWF1 = CreateThumbnailNew(fle, WT, HT, intPgCntWF, 1)

                                                    bytFIData1 = GetBytesFromFile(fle)
                                                    intDeletecnst = 2
                                                End If

                                            Else
                                                ' Keep-original files get the same naming and
                                                ' destination path as the delete case, but
                                                ' intDeletecnst stays 0, so the source is left where
                                                ' it is.
                                                strNewFileNameWF = objDB.cmdExecuteScalar("SELECT DBO.FILEMAXNAME_WF('" & Replace(Path.GetFileName(fle), "'", "''") & "','" & Replace(Path.GetDirectoryName(fle.Replace(strPath, strWFName)), "'", "''") & "'," & CType(1, Int32) & ")", False)
                                                Dim pth As String = fle
                                                strDestPath = strDocsPath & "\WF\" & strWFName + pth.Replace(strPath.Substring(0, strPath.Length), "")
                                                strDestPath = strDestPath.Substring(0, strDestPath.Length - Path.GetFileName(fle).Length) & strNewFileNameWF
                                                intPgCntWF = 0
                                                thbWF1 = CreateThumbnailNew(fle, WT, HT, intPgCntWF, 1)

                                                bytFIData1 = GetBytesFromFile(fle)
                                            End If
                                            ' blnTran is True only for the span of the transaction
                                            ' and is set back to False once it commits or rolls
                                            ' back.
                                            objDB.blnTran = True
                                            objDB.BeginTran()

                                            ' Parallel lists that describe the stored procedure
                                            ' parameters: name, value, direction code, SqlDbType
                                            ' and size. Entry n of each list belongs to the same
                                            ' parameter, so every parameter must add to all five
                                            ' lists in the same order. Every parameter of
                                            ' INSERTINTOWF uses code 1.
                                            Dim sKey As New ArrayList
                                            Dim sVal As New ArrayList
                                            Dim iLen As New ArrayList
                                            Dim iDataType As New ArrayList
                                            Dim iDataType1 As New ArrayList
                                            Dim oVal As New ArrayList
                                            sKey.Add("FFNAME")
                                            sVal.Add(strNewFileNameWF)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.VarChar)
                                            iDataType1.Add(CONSTHEIGHT)

                                            sKey.Add("FFSIZE")
                                            ' FileLen gives the file size in bytes, sent as a
                                            ' Float.
                                            sVal.Add(FileLen(fle))
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.Float)
                                            iDataType1.Add(8)
                                            Dim finfo As New FileInfo(fle)
                                            sKey.Add("CDATE")
                                            sVal.Add(finfo.CreationTime)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.DateTime)
                                            iDataType1.Add(8)
                                            sKey.Add("MDATE")
                                            sVal.Add(finfo.LastWriteTime)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.DateTime)
                                            iDataType1.Add(8)
                                            sKey.Add("ADATE")
                                            sVal.Add(finfo.LastAccessTime)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.DateTime)
                                            iDataType1.Add(8)

                                            sKey.Add("PHYPATH")
                                            ' Collapses the doubled backslash that comes from
                                            ' strDocsPath: "C:\\WF\Scans\sub\x.pdf" becomes
                                            ' "C:\WF\Scans\sub\x.pdf".
                                            sVal.Add(strDestPath.Replace("\\", "\"))
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.NVarChar)
                                            iDataType1.Add(CONSTHEIGHT)

                                            sKey.Add("FOLDERPATH")
                                            ' The "C:\\WF\" prefix is stripped first, while the
                                            ' doubled backslash is still there to match it,
                                            ' leaving "Scans\sub\x.pdf". Collapsing first would
                                            ' make the prefix match fail.
                                            sVal.Add(strDestPath.Replace(strDocsPath & "\WF\", "").Replace("\\", "\"))
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.NVarChar)
                                            iDataType1.Add(255)

                                            sKey.Add("THUMBNAIL")
                                            ' A missing thumbnail is sent as DBNull, and its size
                                            ' entry below becomes 0.
                                            If thbWF1 IsNot Nothing Then
                                                sVal.Add(thbWF1)
                                            Else
                                                sVal.Add(System.DBNull.Value)
                                            End If

                                            Dim ln As Double = 0
                                            If thbWF1 Is Nothing Then
                                                ln = 0
                                            Else
                                                ln = thbWF1.Length
                                            End If
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.VarBinary)
                                            iDataType1.Add(ln)

                                            sKey.Add("WFID")
                                            sVal.Add(WFID)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.Int)
                                            iDataType1.Add(8)

                                            sKey.Add("PAGECOUNT")
                                            sVal.Add(intPgCntWF)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.Int)
                                            iDataType1.Add(8)

                                            ' The whole file goes into the database as the
                                            ' DOCUMENT value, with its byte length as the size.
                                            sKey.Add("DOCUMENT")
                                            sVal.Add(bytFIData1)
                                            iLen.Add(1)
                                            iDataType.Add(SqlDbType.VarBinary)

                                            Dim strl As Integer = 0
                                            If bytFIData1 Is Nothing Then
                                                strl = 0
                                            Else
                                                strl = bytFIData1.Length
                                            End If
                                            iDataType1.Add(strl)

                                            Try
                                                ' If the insert fails, the transaction is rolled
                                                ' back and Continue For moves to the next file. That
                                                ' skips the recycle or move and the
                                                ' LASTMODIFYDATETIME update for this file, so the
                                                ' source stays where it was.
                                                objDB.storeProcedureNonQuery("INSERTINTOWF", sKey, sVal, iLen, oVal, iDataType, iDataType1)
                                                objDB.CommitTran()
                                                objDB.blnTran = False
                                            Catch ex As Exception

                                                objDB.RollbackTran()
                                                objDB.blnTran = False
                                                WriteLogServer(ex.ToString())
                                                Continue For
                                            End Try
                                            CTimeWF = Nothing
                                            MTImeWF = Nothing
                                            ATimeWF = Nothing
                                            sKey.Clear()
                                            sVal.Clear()
                                            ' Clears read-only and other attributes, then waits
                                            ' until the file can be opened exclusively: up to
                                            ' seven checks with a 5-second sleep after each failed
                                            ' one, at most 35 seconds. The file goes to the
                                            ' Recycle Bin whether or not any check succeeded.
                                            If (intDeletecnst = 1) Then
                                                File.SetAttributes(fle, FileAttributes.Normal)
                                                For _intCntr As Integer = 0 To 6
                                                    If check_file_InUse(fle) = True Then
                                                        Exit For
                                                    Else

                                                        System.Threading.Thread.Sleep(5000)
                                                    End If
                                                Next

                                                MoveToRecycleBinSuppress(fle)

                                            ElseIf intDeletecnst = 2 Then
                                                Try
                                                    File.Move(fle, strDestPathWithoutFile)
                                                Catch ex As Exception
                                                    ''EDITED FOR PATH TOO LONG ISSUE
                                                    If Not Directory.Exists(strPath & "\DV_Imported\Path too long") Then
                                                        Directory.CreateDirectory(strPath & "\DV_Imported\Path too long")
                                                    End If
                                                    Dim strTmpDestPathWithoutFile As String = chkFileExists(strPath & "\DV_Imported\Path too long\" & Path.GetFileName(strDestPathWithoutFile))
                                                    File.Move(fle, strTmpDestPathWithoutFile)
                                                End Try

                                            End If

                                            ' After a file leaves a subfolder, that subfolder is
                                            ' deleted, together with any empty folders below it,
                                            ' if no files remain anywhere beneath it. Files
                                            ' directly in strPath and paths under DV_Imported
                                            ' never trigger this. For a kept original the file is
                                            ' still present, so the folder is not empty and
                                            ' nothing is deleted.
                                            Try
                                                If Not (fle.ToUpper(Cl).Contains("DV_IMPORTED")) AndAlso Path.GetDirectoryName(fle) <> strPath Then

                                                    Dim fileDirInfo As System.IO.DirectoryInfo

                                                    fileDirInfo = New System.IO.DirectoryInfo(Path.GetDirectoryName(fle))


                                                    If fileDirInfo.GetFiles("*.*", System.IO.SearchOption.AllDirectories).Count = 0 Then
                                                        fileDirInfo.Delete(True)
                                                    End If
                                                End If

                                            Catch ex As Exception
                                                WriteLogServer(ex.ToString())
                                            End Try
                                        Catch ex As Exception
                                            WriteLogServer(ex.ToString())
                                        End Try
                                    Else

                                        ' With a LOCATION the file becomes a document in the
                                        ' folder tree through NEWFILE, and the subfolders of the
                                        ' source are mirrored as database folders below LOCATION.
                                        Try
                                            Dim ffn As String = ""
                                            Dim finfo As New FileInfo(fle)

                                            dtcheck = File.GetCreationTime(fle)
                                            Dim thb1 As Byte()
                                            Dim bytFIData() As Byte
                                            If dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALOBJ") = False Then
                                                If dsFF.Tables("WF").Rows(j).Item("DELETEFROMSOURCE") = True Then
                                                    intPgCntWF = 0
                                                    thb1 = CreateThumbnailNew(fle, WT, HT, intPgCntWF, 1)
                                                    bytFIData = GetBytesFromFile(fle)
                                                    intDeletecnst = 1
                                                Else
                                                    If Not Directory.Exists(strPath & "\DV_Imported") Then
                                                        Directory.CreateDirectory(strPath & "\DV_Imported")
                                                    End If
                                                    Dim strDestPath1 As String = strPath & "\DV_Imported\" & Path.GetDirectoryName(fle.Replace(strPath, ""))

                                                    If Not Directory.Exists(strDestPath1) Then
                                                        Directory.CreateDirectory(strDestPath1)
                                                    End If

                                                    ' Unlike the other branch, the move target keeps the
                                                    ' source's own file name: "D:\In\sub\a.pdf" gives
                                                    ' "D:\In\DV_Imported\\sub\a.pdf", and chkFileExists
                                                    ' then picks a free name such as "a-1.pdf".
                                                    ffn = String.Format("{0}\DV_Imported\{1}", strPath, fle.Replace(strPath, ""))
                                                    ffn = chkFileExists(ffn)
                                                    intPgCntWF = 0
                                                    thb1 = CreateThumbnailNew(fle, WT, HT, intPgCntWF, 1)
                                                    bytFIData = GetBytesFromFile(fle)
                                                    intDeletecnst = 2
                                                End If
                                            Else
                                                intPgCntWF = 0
                                                thb1 = CreateThumbnailNew(fle, WT, HT, intPgCntWF, 1)
                                                bytFIData = GetBytesFromFile(fle)

                                            End If
                                            Dim skey1 As ArrayList
                                            Dim sVal1 As ArrayList
                                            Dim iLen1 As ArrayList
                                            Dim iDataType2 As ArrayList
                                            Dim iDataType3 As ArrayList
                                            Dim ovals1 As ArrayList
                                            Dim blnNewFolderKey As Boolean = False
                                            ' One transaction covers both the folder creation and
                                            ' the NEWFILE call, so a failure in either undoes
                                            ' both.
                                            Try
                                                objDB.blnTran = True
                                                objDB.BeginTran()
                                                ' The key is the file's directory relative to the
                                                ' watch folder: "D:\In\sub\a.pdf" gives "sub", and a
                                                ' file directly in "D:\In" gives "". An unseen key
                                                ' creates the folder path below LOCATION with
                                                ' CREATEFOLDERPATH and caches the returned ID. A key
                                                ' equal to FOLDERNAME finds the LOCATION entry added
                                                ' before the loop.
                                                If hsWFID(Path.GetDirectoryName(fle.Replace(strPath & "\", ""))) Is Nothing Then

                                                    Dim sKey As New ArrayList
                                                    Dim sVal As New ArrayList
                                                    Dim iLen As New ArrayList
                                                    Dim iDataType As New ArrayList
                                                    Dim iDataType1 As New ArrayList
                                                    Dim oVal As New ArrayList
                                                    sKey.Add("FOLDERPATH")
                                                    ' FOLDERPATH is sent with a trailing backslash:
                                                    ' "sub" goes as "sub\", and a top-level file sends
                                                    ' "\".
                                                    sVal.Add(Path.GetDirectoryName(fle.Replace(strPath & "\", "")) & "\")
                                                    iLen.Add(1)
                                                    iDataType.Add(SqlDbType.VarChar)
                                                    iDataType1.Add(255)

                                                    sKey.Add("FOLDERID")
                                                    sVal.Add(dsFF.Tables("WF").Rows(j).Item("LOCATION"))
                                                    iLen.Add(1)
                                                    iDataType.Add(SqlDbType.Char)
                                                    iDataType1.Add(10)

                                                    sKey.Add("UID")
                                                    sVal.Add(dsFF.Tables("WF").Rows(j).Item("IMPORTOWNER"))
                                                    iLen.Add(1)
                                                    iDataType.Add(SqlDbType.Char)
                                                    iDataType1.Add(6)

                                                    sKey.Add("FOLDERIDPATH")
                                                    sVal.Add(System.DBNull.Value)
                                                    ' FOLDERIDPATH is the one entry with code 2, and
                                                    ' after the call its result is read from oVal(0) as
                                                    ' the new folder's ID.
                                                    iLen.Add(2)
                                                    iDataType.Add(SqlDbType.Char)
                                                    iDataType1.Add(10)

                                                    objDB.storeProcedureNonQuery("CREATEFOLDERPATH", sKey, sVal, iLen, oVal, iDataType, iDataType1)

                                                    destLocation = (oVal(0).ToString())
                                                    sKey.Clear()
                                                    sVal.Clear()
                                                    iLen.Clear()
                                                    iDataType.Clear()
                                                    iDataType1.Clear()
                                                    oVal.Clear()
                                                    hsWFID.Add(Path.GetDirectoryName(fle.Replace(strPath & "\", "")), destLocation)
                                                    ' Lets the Catch below remove this cache entry when
                                                    ' the transaction rolls back. Otherwise the
                                                    ' rolled-back folder ID would be reused for later
                                                    ' files in the same subfolder.
                                                    blnNewFolderKey = True
                                                Else
                                                    destLocation = hsWFID(Path.GetDirectoryName(fle.Replace(strPath & "\", "")))

                                                End If
                                                skey1 = New ArrayList
                                                sVal1 = New ArrayList
                                                iLen1 = New ArrayList
                                                iDataType2 = New ArrayList
                                                iDataType3 = New ArrayList
                                                ovals1 = New ArrayList

                                                skey1.Add("OPERATION")
                                                sVal1.Add("IMPORT")
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarChar)
                                                iDataType3.Add(10)

                                                skey1.Add("FILE_STATUS")
                                                sVal1.Add("NEWFILE")
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarChar)
                                                iDataType3.Add(10)

                                                skey1.Add("SRCFLID")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(10)

                                                skey1.Add("FID")
                                                sVal1.Add(destLocation)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(10)

                                                ' Asks the database for the name to store the file
                                                ' under in the destination folder, given the
                                                ' original name and the folder ID; quotes are
                                                ' doubled for the SQL literal.
                                                Dim newName As String = objDB.cmdExecuteScalar("SELECT DBO.FILEMAXNAME('" & Replace(Path.GetFileName(fle), "'", "''") & "','" & Replace(destLocation, "'", "''") & "'," & CType(1, Int32) & ")", False)
                                                skey1.Add("FNAME")
                                                sVal1.Add(newName)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.NVarChar)
                                                iDataType3.Add(255)

                                                skey1.Add("FDESC")
                                                sVal1.Add(dsFF.Tables("WF").Rows(j).Item("DESCRIPTION"))
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.NVarChar)
                                                iDataType3.Add(500)

                                                skey1.Add("FSIZE")
                                                sVal1.Add(FileLen(fle))
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Float)
                                                iDataType3.Add(8)

                                                skey1.Add("UID")
                                                sVal1.Add(dsFF.Tables("WF").Rows(j).Item("IMPORTOWNER"))
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(6)

                                                skey1.Add("VERNOTE")
                                                sVal1.Add("")
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.NVarChar)
                                                iDataType3.Add(255)

                                                skey1.Add("THUMBNAIL")
                                                If thb1 IsNot Nothing Then
                                                    sVal1.Add(thb1)
                                                Else
                                                    sVal1.Add(System.DBNull.Value)
                                                End If
                                                Dim ln As Double = 0
                                                If thb1 Is Nothing Then
                                                    ln = 0
                                                Else
                                                    ln = thb1.Length
                                                End If
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarBinary)
                                                iDataType3.Add(ln)

                                                skey1.Add("NOTES")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.NVarChar)
                                                iDataType3.Add(0)

                                                skey1.Add("LINKTO")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(0)

                                                skey1.Add("PAGECOUNT")
                                                sVal1.Add(intPgCntWF)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Int)
                                                iDataType3.Add(8)

                                                skey1.Add("OCRFLAG")
                                                ' Names ending in .PDF get 3 and all others get 9,
                                                ' judged on the stored name upper-cased in en-US.
                                                If newName.ToUpper(Cl).EndsWith(".PDF") Then
                                                    sVal1.Add(3)
                                                Else
                                                    sVal1.Add(9)
                                                End If
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.SmallInt)
                                                iDataType3.Add(2)
                                                skey1.Add("SECTIONID")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(0)

                                                skey1.Add("SEID")
                                                ' Security comes from the LOCATION folder row read
                                                ' before the loop, even for files placed in
                                                ' subfolders created by CREATEFOLDERPATH.
                                                sVal1.Add(dsDestfol.Tables("DESTFOLDER").Rows(0).Item("SECURITYID"))
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(10)

                                                skey1.Add("ATID")
                                                ' The audit ID is the folder's own when AUDITINHERIT
                                                ' is true; otherwise the fixed ID "AT00000001" is
                                                ' sent.
                                                If CBool(dsDestfol.Tables("DESTFOLDER").Rows(0).Item("AUDITINHERIT")) Then
                                                    sVal1.Add(dsDestfol.Tables("DESTFOLDER").Rows(0).Item("AUDITID").ToString())
                                                Else
                                                    sVal1.Add("AT00000001")
                                                End If
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(10)

                                                skey1.Add("USERPROFILEDECISION")
                                                sVal1.Add(1)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(1)

                                                skey1.Add("PROFILEID")
                                                sVal1.Add(dsDestfol.Tables("DESTFOLDER").Rows(0).Item("PROFILEID"))
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(6)

                                                skey1.Add("PROPERTYIDS")
                                                Dim proprtyid As String
                                                ' Each ID is followed by a comma, including the last
                                                ' one, so IDs P1 and P2 give "P1,P2,". With no
                                                ' properties, DBNull is sent.
                                                If dtProperty.Rows.Count > 0 Then
                                                    proprtyid = String.Empty
                                                    For Each drPID As DataRow In dtProperty.Rows
                                                        proprtyid = proprtyid & drPID.Item("PROPERTYID") & ","
                                                    Next
                                                    sVal1.Add(proprtyid)
                                                Else
                                                    sVal1.Add(System.DBNull.Value)
                                                End If
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarChar)
                                                iDataType3.Add(1000)

                                                skey1.Add("PROPERTYVALS")
                                                Dim proprtyval As String
                                                Dim proprtyval1 As String
                                                ' Each trimmed value is followed by "♠", and
                                                ' proprtyval1 holds the same number of bare
                                                ' separators, so equal strings mean every value was
                                                ' blank and DBNull is sent. For example, values "A"
                                                ' and " " give "A♠♠", which differs from "♠♠" and is
                                                ' sent, while values "" and " " give "♠♠" and send
                                                ' DBNull.
                                                If dtProperty.Rows.Count > 0 Then
                                                    proprtyval = String.Empty
                                                    proprtyval1 = String.Empty
                                                    For Each drPval As DataRow In dtProperty.Rows
                                                        proprtyval = proprtyval & drPval.Item("PROPERTYVALUE").ToString.Trim & "♠"
                                                        proprtyval1 = proprtyval1 & "♠"
                                                    Next
                                                    If proprtyval1 = proprtyval Then
                                                        sVal1.Add(System.DBNull.Value)
                                                    Else
                                                        sVal1.Add(proprtyval)
                                                    End If
                                                Else
                                                    sVal1.Add(System.DBNull.Value)
                                                End If
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.NVarChar)
                                                iDataType3.Add(1000)

                                                ' With KEEPORIGINALDATE the document keeps the
                                                ' file's own creation, write and access times;
                                                ' otherwise the three dates go as DBNull.
                                                If dsFF.Tables("WF").Rows(j).Item("KEEPORIGINALDATE") = True Then
                                                    skey1.Add("CREATEDDATE")
                                                    sVal1.Add(finfo.CreationTime)
                                                    iLen1.Add(1)
                                                    iDataType2.Add(SqlDbType.DateTime)
                                                    iDataType3.Add(8)
                                                    skey1.Add("MODIFIEDDATE")
                                                    sVal1.Add(finfo.LastWriteTime)
                                                    iLen1.Add(1)
                                                    iDataType2.Add(SqlDbType.DateTime)
                                                    iDataType3.Add(8)
                                                    skey1.Add("ACCESSEDDATE")
                                                    sVal1.Add(finfo.LastAccessTime)
                                                    iLen1.Add(1)
                                                    iDataType2.Add(SqlDbType.DateTime)
                                                    iDataType3.Add(8)
                                                Else
                                                    skey1.Add("CREATEDDATE")
                                                    sVal1.Add(System.DBNull.Value)
                                                    iLen1.Add(1)
                                                    iDataType2.Add(SqlDbType.DateTime)
                                                    iDataType3.Add(8)
                                                    skey1.Add("MODIFIEDDATE")
                                                    sVal1.Add(System.DBNull.Value)
                                                    iLen1.Add(1)
                                                    iDataType2.Add(SqlDbType.DateTime)
                                                    iDataType3.Add(8)
                                                    skey1.Add("ACCESSEDDATE")
                                                    sVal1.Add(System.DBNull.Value)
                                                    iLen1.Add(1)
                                                    iDataType2.Add(SqlDbType.DateTime)
                                                    iDataType3.Add(8)
                                                End If
                                                skey1.Add("FILEID")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(3)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(10)

                                                skey1.Add("DOCUMENT")
                                                sVal1.Add(bytFIData)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarBinary)
                                                Dim strl As Integer = 0
                                                If bytFIData Is Nothing Then
                                                    strl = 0
                                                Else
                                                    strl = bytFIData.Length
                                                End If
                                                iDataType3.Add(strl)


                                                skey1.Add("DOCUMENTTYPE")
                                                sVal1.Add("0")
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(1)

                                                skey1.Add("BASEDATE")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.DateTime)
                                                iDataType3.Add(8)

                                                skey1.Add("DISPOSITIONDATE")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.DateTime)
                                                iDataType3.Add(8)

                                                skey1.Add("SERIESID")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Char)
                                                iDataType3.Add(10)

                                                skey1.Add("CUSTFIELDIDS")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarChar)
                                                iDataType3.Add(0)

                                                skey1.Add("CUSTFIElDVALUES")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarChar)
                                                iDataType3.Add(0)

                                                skey1.Add("HOLDTYPE")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.VarChar)
                                                iDataType3.Add(0)

                                                skey1.Add("HOLDREASON")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.NVarChar)
                                                iDataType3.Add(0)

                                                skey1.Add("VOLUME")
                                                sVal1.Add(System.DBNull.Value)
                                                iLen1.Add(1)
                                                iDataType2.Add(SqlDbType.Float)
                                                iDataType3.Add(0)

                                                objDB.storeProcedureNonQuery("NEWFILE", skey1, sVal1, iLen1, ovals1, iDataType2, iDataType3)
                                                objDB.CommitTran()
                                                objDB.blnTran = False
                                            Catch ex As Exception
                                                ' Rolls back both the folder creation and the file
                                                ' insert, removes a cache key made in this
                                                ' transaction, and skips the move, recycle and date
                                                ' update for this file.
                                                objDB.RollbackTran()
                                                objDB.blnTran = False
                                                If blnNewFolderKey Then hsWFID.Remove(Path.GetDirectoryName(fle.Replace(strPath & "\", "")))
                                                WriteLogServer(ex.ToString())
                                                Continue For
                                            End Try
                                            skey1.Clear()
                                            sVal1.Clear()
                                            iLen1.Clear()
                                            iDataType2.Clear()
                                            iDataType3.Clear()
                                            ovals1.Clear()
                                            ' Same exclusive-open wait of up to 35 seconds before
                                            ' recycling as in the staging branch.
                                            If (intDeletecnst = 1) Then
                                                File.SetAttributes(fle, FileAttributes.Normal)
                                                For _intCntr As Integer = 0 To 6
                                                    If check_file_InUse(fle) = True Then
                                                        Exit For
                                                    Else
                                                        System.Threading.Thread.Sleep(5000)
                                                    End If
                                                Next

                                                MoveToRecycleBinSuppress(fle)
                                            ElseIf intDeletecnst = 2 Then
                                                ' The same fallback into DV_Imported\Path too long
                                                ' as in the staging branch, using the file's own
                                                ' name.
                                                Try
                                                    File.Move(fle, ffn)
                                                Catch ex As Exception
                                                    If Not Directory.Exists(strPath & "\DV_Imported\Path too long") Then
                                                        Directory.CreateDirectory(strPath & "\DV_Imported\Path too long")
                                                    End If
                                                    Dim strTmpDestPathWithoutFile As String = chkFileExists(strPath & "\DV_Imported\Path too long\" & Path.GetFileName(ffn))
                                                    File.Move(fle, strTmpDestPathWithoutFile)
                                                End Try
                                            End If

                                            Try
                                                ' Removes the file's former subfolder once nothing
                                                ' is left below it, with the same limits as in the
                                                ' staging branch.
                                                If Not (fle.ToUpper(Cl).Contains("DV_IMPORTED")) AndAlso Path.GetDirectoryName(fle) <> strPath Then

                                                    Dim fileDirInfo As System.IO.DirectoryInfo
                                                    fileDirInfo = New System.IO.DirectoryInfo(Path.GetDirectoryName(fle))

                                                    If fileDirInfo.GetFiles("*.*", System.IO.SearchOption.AllDirectories).Count = 0 Then
                                                        fileDirInfo.Delete(True)
                                                    End If
                                                End If

                                            Catch ex As Exception
                                                WriteLogServer(ex.ToString())
                                            End Try

                                        Catch ex As Exception
                                            WriteLogServer(ex.ToString())
                                        End Try
                                    End If
                                    ' Cleared again after either branch, so an exception raised
                                    ' between BeginTran and the inner Try does not leave the flag
                                    ' set for the next file.
                                    objDB.blnTran = False
                                End If
                                ' This runs after every file except one that ends a keep-original scan
                                ' at the rename probe. It stores dtcheck, which is the creation time of
                                ' the last file handled, or the scan start time if no file has set
                                ' it yet. If the folder has no files, the loop body never runs and
                                ' LASTMODIFYDATETIME keeps its old value.
                                Dim sKey2 As New ArrayList
                                Dim sVal2 As New ArrayList
                                Dim iLen2 As New ArrayList
                                Dim iDataType4 As New ArrayList
                                Dim iDataType5 As New ArrayList

                                sKey2.Add("MODDATE")
                                sVal2.Add(dtcheck)
                                iLen2.Add(1)
                                iDataType4.Add(SqlDbType.DateTime)
                                iDataType5.Add(dtcheck.ToString.Length)
                                ' The WFID is written into the statement text, and the date goes
                                ' as the @MODDATE parameter.
                                Dim sql As String = "UPDATE WATCHFOLDER SET LASTMODIFYDATETIME = @MODDATE WHERE  WFID = " & dsFF.Tables("WF").Rows(j).Item("WFID")
                                objDB.cmdExecuteNonQuery(sql, sKey2, sVal2, iDataType4, iDataType5)
                            Next

                        End If
                    Catch ex As Exception
                        WriteLogServer(ex.ToString())
                    End Try
                    ' Emptied per row so folder IDs cached for one watch folder are never used for
                    ' another.
                    hsWFID.Clear()
                Next
            Catch ex As Exception
                WriteLogServer(ex.ToString())
            Finally
                ' Reset even when the scan throws; without it every later tick would return at
                ' once and scanning would stop until the service restarts.
                blnWatchFolder = True

                If (Not dsDestfol Is Nothing) Then
                    dsDestfol.Dispose()
                End If
                If Not dtProperty Is Nothing Then
                    dtProperty.Dispose()
                End If
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Returns str unchanged when no file exists there. Otherwise it appends "-n" to the base name
    ''' until the path is free, building every candidate from the original base name. n starts at
    ''' the last character of the name when that is a digit, and at 1 otherwise. For example, a
    ''' taken "a.pdf" gives "a-1.pdf" and then "a-2.pdf", while a taken "scan7.pdf" starts at 7 and
    ''' gives "scan7-7.pdf". On an exception it logs and returns Nothing.
    ''' </summary>
    Private Function chkFileExists(ByVal str As String) As String

        Try

            Dim intInc As Integer
            Dim newFileName As String
            Dim onlyFileName As String = Path.GetFileNameWithoutExtension(str)

            Dim strDestFileName = str
            If onlyFileName = "" Then
                intInc = 1
            Else
                ' Only the final single character counts, so "scan17" also starts at 7. IIf
                ' evaluates both branches, and the digit text converts to the Integer.
                intInc = IIf(IsNumeric(onlyFileName.Substring(onlyFileName.Length - 1)), onlyFileName.Substring(onlyFileName.Length - 1), 1)
            End If

            ' Only files are tested; a folder with the candidate name does not count as taken.
            While File.Exists(strDestFileName)
                newFileName = onlyFileName & "-" & intInc
                strDestFileName = Path.GetDirectoryName(str) & "\" & newFileName & Path.GetExtension(str)

                intInc = intInc + 1
            End While
            Return strDestFileName

        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Builds an empty table with 26 grid columns (ReDim gridCols(25) gives indexes 0 to 25).
    ''' GetDet stores it in dtTable for GetDirWithFile to fill. On an exception the function returns
    ''' Nothing.
    ''' </summary>
    Public Function GridTable() As DataTable
        Dim objDataTable As New DataTable
        Try
            Dim gridCols() As DataColumn

            ReDim gridCols(25)

            gridCols(0) = New DataColumn("NAME", Type.GetType("System.String"))
            gridCols(1) = New DataColumn("DESCRIPTION", Type.GetType("System.String"))
            gridCols(2) = New DataColumn("DISPLAY SIZE", Type.GetType("System.String"))
            gridCols(3) = New DataColumn("CREATED DATE", Type.GetType("System.DateTime"))
            gridCols(4) = New DataColumn("MODIFIED DATE", Type.GetType("System.DateTime"))
            gridCols(5) = New DataColumn("ACCESSED DATE", Type.GetType("System.DateTime"))
            gridCols(6) = New DataColumn("PATH", Type.GetType("System.String"))
            gridCols(7) = New DataColumn("VERSION", Type.GetType("System.String"))
            gridCols(8) = New DataColumn("ICON", Type.GetType("System.Object"))
            gridCols(9) = New DataColumn("CHECK OUT", Type.GetType("System.String"))
            gridCols(10) = New DataColumn("TAG", Type.GetType("System.String"))
            gridCols(11) = New DataColumn("SIZE", Type.GetType("System.Double"))
            gridCols(12) = New DataColumn("TYPE", Type.GetType("System.String"))
            gridCols(13) = New DataColumn("ID", Type.GetType("System.String"))
            gridCols(14) = New DataColumn("THUMBNAIL", Type.GetType("System.Object"))
            gridCols(15) = New DataColumn("NOTES", Type.GetType("System.String"))
            gridCols(16) = New DataColumn("LINKTO", Type.GetType("System.String"))
            gridCols(17) = New DataColumn("PICTURE", Type.GetType("System.Object"))
            gridCols(18) = New DataColumn("EXTENSION", Type.GetType("System.String"))
            gridCols(19) = New DataColumn("OUT BY", Type.GetType("System.String"))
            gridCols(20) = New DataColumn("PAGECOUNT", Type.GetType("System.Double"))
            gridCols(21) = New DataColumn("FLAGICON", Type.GetType("System.Object"))
            gridCols(22) = New DataColumn("FLAGNAME", Type.GetType("System.String"))
            gridCols(23) = New DataColumn("SECTIONNAME", Type.GetType("System.String"))
            gridCols(24) = New DataColumn("SECTIONID", Type.GetType("System.String"))
            gridCols(25) = New DataColumn("FOLDERHEADERID", Type.GetType("System.String"))

            objDataTable.Columns.AddRange(gridCols)

            Return objDataTable
        Catch ex As Exception

        Finally

        End Try
    End Function


    ''' <summary>
    ''' Returns a PNG thumbnail of a file as bytes and reports the page count through intPageCount.
    ''' PDFs are rendered from page intCurrPage, and other files are loaded as images and scaled
    ''' with CreateThumbnailHQ. Each call creates, licenses and disposes its own imaging and PDF
    ''' objects, so it shares no GdPicture state with the class fields. When the file cannot be
    ''' loaded, the result is Nothing and intPageCount is left as passed. Exceptions are logged and
    ''' also return Nothing.
    ''' </summary>
    Public Function CreateThumbnailNew(ByVal fpath As String, ByVal WT As Single, ByVal HT As Single, Optional ByRef intPageCount As Integer = 0, Optional ByVal intCurrPage As Integer = 1) As Byte()
        Dim intimage As Integer
        Dim imageId As Integer
        Dim Img As Byte()
        Dim oImaging As New GdPicture.GdPictureImaging
        Dim oPdf As New GdPicture.GdPicturePDF
        Dim MS As New System.IO.MemoryStream
        Try

            Dim oLicenseManager As New GdPicture.LicenseManager

            ' Licensing runs on every call because the objects are new each time.
            oLicenseManager.RegisterKEY("GDPICTURE_LICENSE_KEY")
            oImaging.SetLicenseNumberUpgrade("GDPICTURE_OLD_LICENSE_KEY", "GDPICTURE_LICENSE_KEY")
            oPdf.SetLicenseNumber("GDPICTURE_PDF_LICENSE_KEY")
            Dim iFormat As GdPicture.DocumentFormat = oImaging.GetDocumentFormatFromFile(fpath)
            ' Files whose detected format is 1000 are handled with the PDF object; all others go
            ' through the imaging path.
            If iFormat = 1000 Then
                oPdf.LoadFromFile(fpath, True)
                oPdf.SelectPage(intCurrPage)
                ' Renders the selected page as a WT by HT thumbnail on a transparent background; a
                ' returned ID of 0 means no thumbnail, and Img stays Nothing.
                imageId = oPdf.GetPageThumbnail(WT, HT, System.Drawing.Color.Transparent)
                If imageId <> 0 Then
                    ' The GdPicture image is copied into a Bitmap and saved as PNG into MS, and
                    ' the stream's bytes are then copied into Img.
                    Dim bmp As New System.Drawing.Bitmap(oImaging.GetBitmapFromGdPictureImage(imageId))

                    bmp.Save(MS, System.Drawing.Imaging.ImageFormat.Png)
                    ' The array has MS.Length elements, because a VB array bound is the upper
                    ' index.
                    Img = New Byte(CInt(MS.Length) - 1) {}
                    MS.Position = 0
                    MS.Read(Img, 0, Convert.ToInt32(MS.Length))
                    MS.Close()
                    MS.Dispose()
                    bmp.Dispose()
                    intPageCount = oPdf.GetPageCount
                End If
                oImaging.ReleaseGdPictureImage(imageId)
                imageId = 0
                oPdf.CloseDocument()

            Else
                intimage = oImaging.CreateGdPictureImageFromFile(fpath)
                If intimage <> 0 Then
                    imageId = oImaging.CreateThumbnailHQ(intimage, WT, HT, System.Drawing.Color.Transparent)
                End If

                If imageId <> 0 Then
                    Dim bmp As New System.Drawing.Bitmap(oImaging.GetBitmapFromGdPictureImage(imageId))

                    bmp.Save(MS, System.Drawing.Imaging.ImageFormat.Png)
                    Img = New Byte(CInt(MS.Length) - 1) {}
                    MS.Position = 0
                    MS.Read(Img, 0, Convert.ToInt32(MS.Length))
                    MS.Close()
                    MS.Dispose()
                    bmp.Dispose()
                    ' TIFF page count is decided by the file extension. A multi-page TIFF with
                    ' another extension, and every other image format, counts as 1 page.
                    If fpath.ToUpper(Cl).EndsWith("TIFF") OrElse fpath.ToUpper(Cl).EndsWith("TIF") Then
                        intPageCount = oImaging.TiffGetPageCount(intimage)

                    Else
                        intPageCount = 1
                    End If
                End If
                oImaging.ReleaseGdPictureImage(imageId)
                imageId = 0
                oImaging.ReleaseGdPictureImage(intimage)
                intimage = 0
                oPdf.CloseDocument()
            End If
            Return Img
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then
                MsgBox(ex.ToString)
            End If
        Finally
            If imageId <> 0 Then oImaging.ReleaseGdPictureImage(imageId)
            If intimage <> 0 Then oImaging.ReleaseGdPictureImage(intimage)
            MS.Dispose()
            oPdf.Dispose()
            oImaging.Dispose()
        End Try


    End Function
    ''' <summary>
    ''' Frees the image held in m_main_Img on the class-level imaging object and closes the viewer's
    ''' document. Resetting m_main_Img to 0 makes a second call do nothing, and errors are ignored.
    ''' </summary>
    Public Sub ReleaseGDPImage()
        Try
            If m_main_Img <> 0 Then
                oGdPictureImaging.ReleaseGdPictureImage(m_main_Img)
                oGDPViewver.CloseDocument()
                m_main_Img = 0
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Walks strPath recursively and adds one dtTable row per entry. Files get TAG "C" and their
    ''' SIZE; folders get TAG "B" and are then walked in turn, so a folder's row comes just before
    ''' its contents. An exception ends the walk of that folder silently and keeps the rows already
    ''' added, and the parent folder's walk carries on.
    ''' </summary>
    Private Sub GetDirWithFile(ByVal strPath As String)
        Dim FolderList() As String
        Dim drow As DataRow
        Dim info As DirectoryInfo
        Dim intErrPage As Integer
        Try
            FolderList = Directory.GetFileSystemEntries(strPath)

            For intErrPage = 0 To FolderList.Length - 1
                info = New DirectoryInfo(FolderList(intErrPage))
                If File.Exists(FolderList(intErrPage)) = True Then

                    drow = dtTable.NewRow
                    drow.Item("NAME") = info.Name
                    drow.Item("CREATED DATE") = info.CreationTime
                    drow.Item("MODIFIED DATE") = info.LastWriteTime
                    drow.Item("ACCESSED DATE") = info.LastAccessTime
                    ' Collapses any doubled backslash in the stored path, as GetDet does for
                    ' PHYPATH.
                    drow.Item("PATH") = FolderList(intErrPage).Replace("\\", "\")
                    drow.Item("SIZE") = FileLen(FolderList(intErrPage).Replace("\\", "\"))
                    drow.Item("ICON") = 0
                    drow.Item("TAG") = "C"
                    drow.Item("ID") = info.Name
                    drow.Item("PICTURE") = 1
                    drow.Item("FLAGICON") = -1
                    dtTable.Rows.Add(drow)

                ElseIf Directory.Exists(FolderList(intErrPage)) Then
                    drow = dtTable.NewRow
                    drow.Item("NAME") = info.Name
                    drow.Item("CREATED DATE") = info.CreationTime
                    drow.Item("MODIFIED DATE") = info.LastWriteTime
                    drow.Item("ACCESSED DATE") = info.LastAccessTime
                    drow.Item("PATH") = FolderList(intErrPage).Replace("\\", "\")


                    drow.Item("ICON") = 0
                    drow.Item("TAG") = "B"
                    drow.Item("ID") = info.Name
                    drow.Item("PICTURE") = 1
                    drow.Item("FLAGICON") = -1
                    dtTable.Rows.Add(drow)
                    GetDirWithFile(FolderList(intErrPage))
                End If


            Next intErrPage
        Catch ex As Exception
        End Try

    End Sub

    Private Const NO_ERROR As Integer = 0
    Private Const ERROR_BAD_DEVICE As Long = 1200 ' The specified Device Name is invalid
    Private Const ERROR_CONNECTION_UNAVAIL As Long = 1201 ' The device is not currently connected
    Private Const ERROR_EXTENDED_ERROR As Long = 1208
    ''' <summary>
    ''' WNetGetConnection returns this when the buffer is too small for the remote name.
    ''' </summary>
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const ERROR_NOT_SUPPORTED As Long = 50 ' The Request is not supported for type of device
    Private Const ERROR_NO_NET_OR_BAD_PATH As Long = 1203 ' The Network is either not installed / Properly started or is not reachable
    Private Const ERROR_NO_NETWORK As Long = 1222
    Private Const ERROR_NOT_CONNECTED As Long = 2250 ' The network connection does not exists

    ''' <summary>
    ''' Maps the drive at the start of strPath to the network name it is connected to, using
    ''' WNetGetConnection with a 255-character buffer. For example, "Z:\Docs" sends "Z:" and, for a
    ''' mapped drive, gets back a name such as "\\server\share". Whatever code the call returns, the
    ''' function's value is the buffer text, and an empty buffer also logs strDocsPath. On an
    ''' exception it logs and returns Nothing.
    ''' </summary>
    Public Function UNCPath(ByVal strPath As String) As String
        Try
            Dim DriveLetter As String
            Dim cbRemoteName As Integer
            Dim RemoteName As System.Text.StringBuilder
            Dim ResultUNC As String

            cbRemoteName = 255
            RemoteName = New System.Text.StringBuilder(cbRemoteName)
            ' Left takes the first two characters, so strPath must start with a drive letter and a
            ' colon; a UNC path such as "\\srv\x" would send "\\".
            DriveLetter = Left(strPath, 2)
            ResultUNC = WNetGetConnection(DriveLetter, RemoteName, cbRemoteName)
            Select Case ResultUNC
                Case ERROR_BAD_DEVICE
                    UNCPath = "Error: Bad Device"
                Case ERROR_CONNECTION_UNAVAIL
                    UNCPath = "Error: Connection Un-Available"
                Case ERROR_EXTENDED_ERROR
                    UNCPath = "Error: Extended Error"
                Case ERROR_MORE_DATA
                    UNCPath = "Error: More Data"
                Case ERROR_NOT_SUPPORTED
                    UNCPath = "Error: Feature not Supported"
                Case ERROR_NO_NET_OR_BAD_PATH
                    UNCPath = "Error: No Network Available or Bad Path"
                Case ERROR_NO_NETWORK
                    UNCPath = "Error: No Network Available"
                Case ERROR_NOT_CONNECTED
                    UNCPath = "Error: Not Connected"
                Case NO_ERROR
            End Select

            If RemoteName.ToString.Trim <> "" Then
                UNCPath = RemoteName.ToString
            Else
                WriteLogServer("Docs Path is :" & strDocsPath)
                UNCPath = RemoteName.ToString
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' ANSI entry point, so the drive name and the returned remote name are marshalled as
    ''' single-byte text. cbRemoteName is passed ByRef because the call can write back the size it
    ''' needs.
    ''' </summary>
    Private Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByVal lpszLocalName As String, ByVal lpszRemoteName As System.Text.StringBuilder, ByRef cbRemoteName As Integer) As Integer

End Class
