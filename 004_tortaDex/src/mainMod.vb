' Upgrades an existing database to the installed software build when the program is started with
' the argument "U", and does nothing otherwise. Settings come from the server registry key when
' the module loads. The stored SQL passwords are decrypted, any pending update step is finished
' through frmUpdateStatus, and OpenConn opens the shared connection. The database's DBVERSION is
' then compared with the software version, and the embedded scripts of every later build in
' arrBuiltVersion are applied in order. The shared fields conn, cmd, WaitDlgForm, arrBuiltVersion,
' saPwd and DVSa link these steps, so OpenConn must succeed before any cmd* helper or DBUpdate
' runs, and FillBuildVersionHistory must run before DBUpdate. Every step writes to a size-capped
' log file, and fatal failures end the process through ShowUpdateLog.
Imports System.Xml
Imports DevExpress.XtraEditors
Imports System.Threading
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Utils
Imports Microsoft.Win32
Imports System.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.ServiceProcess
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization.CultureInfo
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows

Module mainMod
#Region "Threads"
    ''' <summary>
    ''' Icon read from the embedded AppIcon.ico resource in main. LoadApplicationIcon hands it to
    ''' forms, and it stays Nothing until main has loaded it.
    ''' </summary>
    Public newImage As Icon
    ''' <summary>
    ''' Wait dialog built in main. main, ShowUpdateLog and DBUpdate each close it before showing a
    ''' modal form or ending, and they check IsDisposed first because more than one of them may
    ''' reach it.
    ''' </summary>
    Dim WaitDlgForm As WaitDialogForm
    Public msgForm As XtraMessageBox
    ''' <summary>
    ''' Single shared connection created once by OpenConn. The cmd* helpers, UpdateUserXML and the
    ''' SMO Server in DBUpdate all run on it, so they share one session and any transaction begun
    ''' through SMO.
    ''' </summary>
    Public conn As SqlConnection
    Public connectionString As String
    ''' <summary>
    ''' Shared command field that main, UpdateUserXML and DBUpdate replace with a new SqlCommand for
    ''' each statement and dispose after use.
    ''' </summary>
    Public cmd As SqlCommand
    ''' <summary>
    ''' DBVERSION text read from SETTING in main. It is the starting point for both UpdateRequired
    ''' and DBUpdate.
    ''' </summary>
    Dim dbVersion As String
    ''' <summary>
    ''' These initializers read the server registry key the first time the module is touched. The
    ''' key must exist, because OpenSubKey returns Nothing for a missing key and the GetValue call
    ''' on it then throws during module initialization.
    ''' </summary>
    Public InstanceName As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName"))
    ''' <summary>
    ''' Holds the Base64 ciphertext from the registry until main or OpenConn replaces it with the
    ''' decrypted text. Code that uses it before then gets the ciphertext.
    ''' </summary>
    Public saPwd As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"))
    Public DVSa As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa"))
    Public strDocsLocation As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation"))
    ''' <summary>
    ''' CBool of a missing registry value (Nothing) gives False. The flag decides whether docsSQL is
    ''' created in main and whether Stop_Service touches the SQL service at all.
    ''' </summary>
    Public blnInstallDBbyUs As Boolean = CBool(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("InstallDBbyUs"))
    Public DBName As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName"))
    ''' <summary>
    ''' Installed software version as dotted text, for example "5.7.1025". UpdateRequired compares
    ''' it part by part with the database version, and the version-mismatch message shows it.
    ''' </summary>
    Public strSoftVersion As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version"))
    Public blnCulture As String = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE"))
    ''' <summary>
    ''' Ordered list of builds that have database changes, filled by FillBuildVersionHistory.
    ''' DBUpdate applies every entry after the position of the current database version.
    ''' </summary>
    Public arrBuiltVersion As New ArrayList
    ''' <summary>
    ''' Full text name
    ''' </summary>
    ''' <remarks></remarks>
    Public strDVTitleServer As String = "Melranex SB"
    ''' <summary>
    ''' Service controllers created in main. Start_FileService and Stop_Service use them, so calling
    ''' those before main has created them fails on a Nothing reference, and the error is only
    ''' logged.
    ''' </summary>
    Public docsFileServer As ServiceController
    Public docsOCR As ServiceController
    Public docsSQL As ServiceController
    Public docsMISC As ServiceController
    ''' <summary>
    ''' First holds the UpdaterDBLocation registry value, then its folder part, which is written
    ''' back as DocsLocation.
    ''' </summary>
    Public FStream As String

    Private blnRequiredEXEUpdate As Boolean = False
    Private blnRequiredDBUpdate As Boolean = False
#End Region

#Region " API Declarations "
    ' Paging/Working set APIs
    Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean

#End Region

#Region "Enum"

    ''' <summary>
    ''' Selects which T-SQL text CreateScript builds.
    ''' </summary>
    Public Enum ObjType As Integer
        RenameTable = 0
        DropProcedure = 1
        DropFunction = 2
    End Enum
    ''' <summary>
    ''' Selects the service or services Stop_Service stops. DocsAlert has no case there, so passing
    ''' it does nothing.
    ''' </summary>
    Public Enum Service
        FileServer = 1
        OCRService = 2
        Misc_Service = 3
        SQL_Server = 4
        All = 5
        DocsAlert = 6
    End Enum
    ''' <summary>
    ''' Fixed en-US culture for ToLower/ToUpper, so tag names and SQL identifiers are case-converted
    ''' the same way whatever the machine's culture is (for example, the Turkish dotted/dotless i).
    ''' </summary>
    Public Cl As New CultureInfo("en-US", True)
    ''' <summary>
    ''' When True, error handlers also show the exception text in a message box. It starts False, so
    ''' by default errors only reach the log.
    ''' </summary>
    Public show_error As Boolean = False
    Public dbPath As String = ""
#End Region

#Region "Method to check if Updater process is already running"
    ''' <summary>
    ''' Detects a second running copy of this executable by process name.
    ''' </summary>
    Function UpdaterRunning() As Boolean
        Try
            ' GetProcessesByName includes the current process, so UBound > 0 means at least two
            ' matches. For example, one match gives an array of length 1, UBound 0, and the result
            ' False. On an exception the function falls through to the default False.
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                WriteLogServer("Updater already running")
                Return True
            End If
            Return False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
#End Region

#Region "Main function"
    ''' <summary>
    ''' Entry point for the Updater process
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> _
    Public Sub main(ByVal cmdPara() As String)
        ' All work is gated on the first argument being exactly "U". With no arguments, or any
        ' other value, main falls straight through and the process exits without touching the
        ' registry or the database.
        Try
            If cmdPara.Length > 0 AndAlso cmdPara(0) = "U" Then
                WriteLogServer("************************Starting Updater [" & Now & "]**********************************")
                ' End stops the process at once, so a second copy never opens the database.
                If UpdaterRunning() Then
                    End
                End If
                ' The resource is looked up in the namespace of mainMod, so the icon must be
                ' embedded under that type's namespace.
                newImage = New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(mainMod), "AppIcon.ico"))
                ' Replaces the registry ciphertext with plain text. If decryption throws, Decrypt
                ' returns Nothing and the later connection attempt fails to log in.
                saPwd = Decrypt(saPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                DVSa = Decrypt(DVSa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                docsFileServer = New ServiceController("MelranexFileServer")
                docsOCR = New ServiceController("MelranexOCRSB")
                docsMISC = New ServiceController("MelranexJobs")
                ' docsSQL is only created when the database engine was installed with the product.
                ' Stop_Service checks the same flag before it uses docsSQL.
                If blnInstallDBbyUs Then docsSQL = New ServiceController("MSSQL$MELRANEX")

                ' A present UpdateStep value routes the run through frmUpdateStatus before any
                ' script update. Only an OK result lets the run go on.
                If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("UpdateStep") IsNot Nothing Then
                    WriteLogServer("Updater called from Main")
                    With New frmUpdateStatus
                        If .ShowDialog = DialogResult.OK Then
                            WriteLogServer("Update success")
                            WriteLogServer("Start Modifying registry")
                            ' After a successful status form, the login settings are rewritten.
                            ' DVSBSa receives the sa password re-encrypted with the same Encrypt
                            ' parameters, so a later OpenConn that finds DVSBSa non-empty logs in
                            ' as DVSBSA with that same password.
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("FileStreamExist", "True")
                            ' Trim removes stray spaces before encrypting, so the stored value
                            ' decrypts to the trimmed password.
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DVSBSa", Encrypt(Trim(saPwd), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DBUser", "sa")
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("bkWarning", "True")
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("bkSets", "-1")
                            WriteLogServer("Registry modified")

                            ' This inner Try keeps a missing or malformed UpdaterDBLocation from
                            ' stopping the update. A Nothing value, or text without a backslash
                            ' (LastIndexOf gives -1, so Substring(0, -1) throws), only logs an
                            ' error.
                            Try
                                WriteLogServer("Getting UpdaterDBLocation registry value")
                                FStream = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("UpdaterDBLocation"))
                                WriteLogServer("Modifying docs location")
                                WriteLogServer("New docs location is: " & FStream)
                                ' Keeps everything before the last backslash. For example,
                                ' "D:\Data\DB\x.mdf" becomes "D:\Data\DB", which is stored as
                                ' DocsLocation.
                                FStream = FStream.Substring(0, FStream.LastIndexOf("\"))
                                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("DocsLocation", FStream)
                                WriteLogServer("Docs location modified")
                            Catch ex As Exception
                                WriteLogServer("Error in modifying docs location")
                            End Try

                            ' Each DeleteValue throws if its value is absent. That exception skips
                            ' the rest of main and is only logged by the outer Catch, so all three
                            ' values must exist when UpdateStep does.
                            WriteLogServer("Start Removing update registry")
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("UpdateStep")
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("LastProcessedID")
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("UpdaterDBLocation")
                            WriteLogServer("Update registry removed")
                        Else
                            ' Any result other than OK ends the process before the database is
                            ' opened, leaving UpdateStep in place for the next run.
                            WriteLogServer("Updater failed")
                            End
                        End If
                        .Dispose()
                    End With
                End If

                ' The wait dialog text is the resource caption followed by a "please wait" line.
                Dim defaultCaption As String = My.Resources.App_UpdatingDB
                Dim defaultTitle As String = ""
                Dim strText As String = defaultCaption & vbNewLine & My.Resources.App_Pleasewait
                ' The width grows with the caption length. For example, a 20-character caption
                ' gives a 220 x 75 dialog.
                Dim s As New Size(defaultCaption.Length + 200, 75)
                WaitDlgForm = New WaitDialogForm(defaultTitle, strText, s)
                ' Must run before DBUpdate, which finds its start position by index in
                ' arrBuiltVersion.
                FillBuildVersionHistory()
                WriteLogServer("Version history read successfully")
                ' ShowUpdateLog ends the process, so the success log line below is only reached
                ' when OpenConn returned True.
                If Not OpenConn() Then
                    ShowUpdateLog()
                End If
                WriteLogServer("Database connection established successfully")
                cmd = New SqlCommand
                ' DBVERSION is read from the SETTING table as text in the same dotted form as
                ' strSoftVersion.
                cmd.CommandText = "SELECT DBVERSION FROM SETTING"
                cmd.Connection = conn
                dbVersion = CStr(cmd.ExecuteScalar)
                cmd.Dispose()
                WriteLogServer("Database version read successfully")
                ' UpdateRequired ends the process itself when the versions are equal. False
                ' therefore means the database is newer than the software, or the comparison
                ' failed, and the user gets a mismatch warning before exit.
                If Not UpdateRequired(dbVersion) Then
                    XtraMessageBox.Show(String.Format(My.Resources.VersionMismatch, "v" & strSoftVersion), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End
                End If
                WriteLogServer("Database Script Update started")
                ' On failure ShowUpdateLog ends the process, so the success lines below only
                ' follow a True result.
                If DBUpdate(dbVersion, strSoftVersion) = False Then
                    WriteLogServer("Database Script Update failed")
                    ShowUpdateLog()
                End If
                WriteLogServer("Database Script updated successfully")
                ' The wait dialog may already be gone, because DBUpdate closes it for the 5.0.0930
                ' step.
                If WaitDlgForm IsNot Nothing AndAlso Not WaitDlgForm.IsDisposed Then
                    WaitDlgForm.Close()
                    WaitDlgForm.Dispose()
                End If
                WriteLogServer("Update executed successfully")
                End
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Method to add xml tags"
    ''' <summary>
    ''' For adding a new field in userxml
    ''' </summary>
    ''' <param name="xmlUserSetting"></param>
    ''' <remarks></remarks>
    Private Sub AddXMLTag(ByVal ver As String, ByRef xmlUserSetting As XmlDocument)
        ' Adds the user-settings XML elements introduced by the build in ver, each as a direct
        ' child of the root element with a default value. An element that already exists is left
        ' alone, so repeating a build adds no duplicates. Only the editXml calls overwrite
        ' existing values, and builds not listed change nothing. Errors are logged and rethrown so
        ' UpdateUserXML reports False.
        Try
            ' Matching is on the exact version string, so ver must use the same zero-padded form
            ' as arrBuiltVersion (for example "4.5.0515").
            Select Case ver
                Case "4.0.1319"
                    ' SelectSingleNode with a bare name looks only at direct children of the root,
                    ' which matches where the new elements are appended.
                    Dim nList As System.Xml.XmlNode = xmlUserSetting.DocumentElement.SelectSingleNode("sysidle")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("sysidle")
                        element.InnerText = "FALSE"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("idleinterval")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("idleinterval")
                        element.InnerText = "15"
                        RootNode.AppendChild(element)
                    End If
                    ' editXml overwrites the existing spcleftright value. If that element is
                    ' missing, editXml only logs, and the document keeps the elements just added.
                    editXml("spcleftright", "190,190", xmlUserSetting)
                Case "4.5.0515"
                    Dim nList As System.Xml.XmlNode = xmlUserSetting.DocumentElement.SelectSingleNode("ocrlang")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("ocrlang")
                        element.InnerText = "2"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("watchfolderfillingsize")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("watchfolderfillingsize")
                        element.InnerText = "1044,726"
                        RootNode.AppendChild(element)
                    End If
                Case "5.0.0930"
                    Dim nList As System.Xml.XmlNode = xmlUserSetting.DocumentElement.SelectSingleNode("taskinsort")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("taskinsort")
                        element.InnerText = "DUEDATE"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("taskoutsort")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("taskoutsort")
                        element.InnerText = "DUEDATE"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("taskpersonalsort")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("taskpersonalsort")
                        element.InnerText = "DUEDATE"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("scanner_rightpanel_wd")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("scanner_rightpanel_wd")
                        element.InnerText = "285"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("scanner_leftpanel_wd")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("scanner_leftpanel_wd")
                        element.InnerText = "238"
                        RootNode.AppendChild(element)
                    End If

                Case "5.1.1215"
                    ' previewsize is replaced unconditionally, whatever value the user had saved.
                    editXml("previewsize", "1170,700,50,25,0", xmlUserSetting)
                Case "5.5.0726"
                    ' The two scanner panel widths are checked again here, so documents that never
                    ' went through the 5.0.0930 case still receive them.
                    Dim nList As System.Xml.XmlNode = xmlUserSetting.DocumentElement.SelectSingleNode("scanner_rightpanel_wd")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("scanner_rightpanel_wd")
                        element.InnerText = "285"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("scanner_leftpanel_wd")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("scanner_leftpanel_wd")
                        element.InnerText = "238"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("scan_thumbnailsize")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("scan_thumbnailsize")
                        element.InnerText = "50"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("import_size")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("import_size")
                        element.InnerText = "924,554,341,156"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("filingarea_left")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("filingarea_left")
                        element.InnerText = "200"
                        RootNode.AppendChild(element)
                    End If

                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("filingarea_right")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("filingarea_right")
                        element.InnerText = "196"
                        RootNode.AppendChild(element)
                    End If
                    nList = xmlUserSetting.DocumentElement.SelectSingleNode("pdfviewzoom")
                    If nList Is Nothing Then
                        Dim RootNode As XmlNode = xmlUserSetting.DocumentElement
                        Dim element As XmlElement = xmlUserSetting.CreateElement("pdfviewzoom")
                        element.InnerText = "1"
                        RootNode.AppendChild(element)
                    End If
            End Select
        Catch ex As Exception
            WriteLogServer("Error adding userxml-Tag:" & vbNewLine & ex.ToString)
            ' The exception is rethrown after logging so that UpdateUserXML's own Catch turns it
            ' into a False result.
            Throw ex
        End Try
    End Sub
#End Region

#Region "Function to update user xmlsetting"
    ''' <summary>
    ''' For updating the xmlsetting in database with the new
    ''' field that has been added
    ''' </summary>
    ''' <remarks></remarks>
    Function UpdateUserXML(ByVal ver As String) As Boolean
        ' First loads every user's settings blob into a DataTable, then upgrades the default blob
        ' in SETTING, then upgrades each user. Users whose blob is NULL or empty get a server-side
        ' copy of the already-upgraded default, so the SETTING update must come before the
        ' per-user loop. Any exception returns False, and DBUpdate then rolls back and shows the
        ' log.
        WriteLogServer("Update user xmlsetting started")
        Try
            Dim dt As New DataTable
            Dim myBuf() As Byte
            ' Reads all user rows up front, so the later UPDATEs on USERMASTER do not interfere
            ' with the rows being walked.
            cmd = New SqlCommand
            cmd.CommandText = "SELECT USERID,USERSETTING FROM USERMASTER"
            cmd.Connection = conn
            Dim cmdDa As New SqlDataAdapter(cmd)
            cmdDa.Fill(dt)
            cmdDa.Dispose()
            cmd.Dispose()

            'Now update XML for setting
            cmd = New SqlCommand
            cmd.CommandText = "SELECT USERSETTING FROM SETTING"
            cmd.Connection = conn
            ' If SETTING.USERSETTING is NULL, the MemoryStream constructor below throws and the
            ' function returns False.
            myBuf = CType(cmd.ExecuteScalar, Byte())
            cmd.Dispose()

            Dim xmlUserSetting As New XmlDocument
            Dim ms As New MemoryStream(myBuf)
            xmlUserSetting.Load(ms)
            ms.Dispose()

            ' The default XML is changed in memory, then serialized back to a byte array for a
            ' VarBinary parameter of exactly that length.
            AddXMLTag(ver, xmlUserSetting)
            myBuf = Nothing
            ms = New MemoryStream()
            xmlUserSetting.Save(ms)
            myBuf = ms.ToArray()
            Dim SQLStatement As String
            SQLStatement = "UPDATE SETTING SET USERSETTING=@XMLSETTING"
            cmd = New SqlCommand
            cmd.CommandText = SQLStatement
            cmd.Connection = conn
            cmd.Parameters.Add("@XMLSETTING", SqlDbType.VarBinary, myBuf.Length).Value = myBuf
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            myBuf = Nothing

            ' Each user is handled on its own. Because the loop has no inner Try, a single
            ' malformed XML blob ends the whole function with False.
            For ii As Integer = 0 To dt.Rows.Count - 1
                ' OrElse stops the cast when the value is DBNull, so the length test only sees
                ' real byte arrays.
                If IsDBNull(dt.Rows(ii).Item("USERSETTING")) OrElse DirectCast(dt.Rows(ii).Item("USERSETTING"), Byte()).Length = 0 Then
                    cmd = New SqlCommand
                    ' The subquery copies the default blob inside SQL Server, so the bytes never
                    ' pass through the client for these users.
                    cmd.CommandText = "UPDATE USERMASTER SET USERSETTING=(SELECT USERSETTING FROM SETTING) WHERE USERID=@USERID"
                    cmd.Connection = conn
                    cmd.Parameters.AddWithValue("@USERID", dt.Rows(ii).Item("USERID"))
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                Else
                    ' Users with existing settings get the same tags added to their own document,
                    ' which keeps their other values.
                    myBuf = CType(dt.Rows(ii).Item("USERSETTING"), Byte())
                    xmlUserSetting = New XmlDocument
                    ms = New MemoryStream(myBuf)

                    xmlUserSetting.Load(ms)
                    ms.Dispose()
                    AddXMLTag(ver, xmlUserSetting)
                    myBuf = Nothing
                    ms = New MemoryStream()
                    xmlUserSetting.Save(ms)
                    myBuf = ms.ToArray
                    SQLStatement = "UPDATE USERMASTER SET USERSETTING=@XMLSETTING WHERE USERID=@USERID"
                    cmd = New SqlCommand
                    cmd.CommandText = SQLStatement
                    cmd.Connection = conn
                    cmd.Parameters.Add("@XMLSETTING", SqlDbType.VarBinary, myBuf.Length).Value = myBuf
                    cmd.Parameters.AddWithValue("@USERID", dt.Rows(ii).Item("USERID"))
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    myBuf = Nothing
                End If
            Next

            WriteLogServer("User XML Updated successfully")
            Return True
        Catch ex As Exception
            WriteLogServer("Error updating userxml:" & vbNewLine & ex.ToString)
            Return False
        End Try
    End Function
#End Region

#Region "Function to check whether Database upgrade is required"
    ''' <summary>
    ''' To check whether updating the Database is mandatory or not
    ''' </summary>
    ''' <param name="dbVersion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateRequired(ByVal dbVersion As String) As Boolean
        ' Compares dotted versions numerically, part by part. The first differing part decides: a
        ' higher software part returns True (update needed), and a higher database part returns
        ' False. For example, DB "5.5.0726" against software "5.7.0927" has an equal first part,
        ' then 7 > 5 in the second, so the result is True. Fewer than three parts raises an index
        ' error, which is logged and returns False.
        Dim arrDB() As String, arrUpdater() As String

        Try
            ' Identical strings skip the numeric comparison and end the process in the Else
            ' branch.
            If Not (dbVersion = strSoftVersion) Then
                arrDB = dbVersion.Split(".")
                arrUpdater = strSoftVersion.Split(".")
                ' Val reads leading digits, so "0726" counts as 726. Strings that differ only in
                ' leading zeros compare equal in every part, and the function then ends with the
                ' default False.
                If Val(arrUpdater(0)) <> Val(arrDB(0)) Then
                    If Val(arrUpdater(0)) > Val(arrDB(0)) Then
                        WriteLogServer("Major version changed: Older Database found.")
                        Return True
                    Else
                        WriteLogServer("Major version changed: Older Melranex found.")
                        Return False
                    End If
                End If
                If Val(arrUpdater(1)) <> Val(arrDB(1)) Then
                    If Val(arrUpdater(1)) > Val(arrDB(1)) Then
                        WriteLogServer("Minor version changed: Older Database found.")
                        Return True
                    Else
                        WriteLogServer("Minor version changed: Older Melranex found.")
                        Return False
                    End If
                End If
                If Val(arrUpdater(2)) <> Val(arrDB(2)) Then
                    If Val(arrUpdater(2)) > Val(arrDB(2)) Then
                        WriteLogServer("Built version changed: Older Database found.")
                        Return True
                    Else
                        WriteLogServer("Built version changed: Older Melranex found.")
                        Return False
                    End If
                End If
            Else
                ' End stops the process here, so an up-to-date database never returns to main.
                WriteLogServer("Database version and Melranex version are same")
                End
            End If
        Catch ex As Exception
            WriteLogServer("Error in comparing Database version: " & vbNewLine & ex.ToString)
            Return False
        End Try
    End Function
#End Region

#Region "Function to show errorlog"
    ''' <summary>
    ''' To show the log and hide splash
    ''' </summary>
    ''' <remarks></remarks>
    Sub ShowUpdateLog()
        'END WAIT FORM
        If WaitDlgForm IsNot Nothing AndAlso Not WaitDlgForm.IsDisposed Then
            ' The wait dialog is closed first so it does not stay on screen behind, or over, the
            ' modal log form.
            WaitDlgForm.Close()
            WaitDlgForm.Dispose()
        End If
        ' Whatever result frmErrorLog returns, the End below stops the process. Callers can treat
        ' ShowUpdateLog as never returning.
        With New frmErrorLog
            If .ShowDialog = DialogResult.OK Then
            End If
            .Dispose()
            End
        End With
    End Sub
#End Region

#Region "Function to open Database connection"
    ''' <summary>
    ''' To open connection to Melranex Database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenConn() As Boolean
        ' Builds the shared connection only when conn is Nothing, so later calls return True at
        ' once. Both passwords are read from the registry again and decrypted here. A missing or
        ' empty DVSBSa logs in as sa with saPwd, and any other value logs in as DVSBSA with the
        ' decrypted DVSa. In a connection string, Connection Timeout=0 means waiting without a
        ' time limit.
        Try
            If conn Is Nothing Then
                Dim dbLogin As String
                WriteLogServer("start connection")
                saPwd = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"))
                DVSa = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa"))
                saPwd = Decrypt(saPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                DVSa = Decrypt(DVSa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

                ' The same registry value is read again for each test rather than reusing the DVSa
                ' field.
                If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa") IsNot Nothing Then
                    ' This comparison of an Object with "" is late-bound, so an empty string value
                    ' chooses the sa login.
                    If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa") = "" Then
                        connectionString = "Data Source=" & InstanceName & ";Initial Catalog=" & DBName & ";Connection Timeout=0;User ID=sa;Password=" & saPwd
                        WriteLogServer("Connectionstring:saPWD")
                    Else
                        dbLogin = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBUser"))
                        connectionString = "Data Source=" & InstanceName & ";Initial Catalog=" & DBName & ";Connection Timeout=0;User ID=DVSBSA;Password=" & DVSa
                        WriteLogServer("Connectionstring:DVSa")
                    End If
                Else
                    connectionString = "Data Source=" & InstanceName & ";Initial Catalog=" & DBName & ";Connection Timeout=0;User ID=sa;Password=" & saPwd
                    WriteLogServer("Connectionstring:saPWD")
                End If
                ' Open is wrapped between two one-second sleeps, which adds about two seconds to
                ' the first call.
                Thread.Sleep(1000)
                conn = New SqlConnection(connectionString)
                conn.Open()
                Thread.Sleep(1000)
                Dim tCmd As SqlCommand
                ' Runs a trial query on the new connection. A failure is only logged as "test
                ' connection" and does not change the True result, which depends only on Open
                ' succeeding.
                Try
                    tCmd = New SqlCommand
                    tCmd.CommandText = "Select count(*) from usermaster"
                    tCmd.Connection = conn
                    tCmd.ExecuteNonQuery()
                Catch ex As Exception
                    WriteLogServer("test connection")
                End Try
            End If
            ' Also returns True when conn already existed, without checking its State.
            Return True
        Catch ex As Exception
            WriteLogServer("Database connection error:" & vbNewLine & ex.ToString)
            Return False
        End Try
    End Function
#End Region

#Region "Function to edit user xml"
    ''' <summary>
    ''' Sets the text of the first element with the lower-cased tag name anywhere in the document.
    ''' GetElementsByTagName matches case-sensitively, so stored tag names must be lower case. When
    ''' no element matches, Item(0) is Nothing, the NullReferenceException is only logged, and the
    ''' document is left as it was.
    ''' </summary>
    Public Sub editXml(ByVal tagname As String, ByVal text As String, ByRef xmlUserSetting As XmlDocument)
        Try
            Dim xnList As XmlNodeList = xmlUserSetting.GetElementsByTagName(tagname.ToLower(Cl))
            xnList.Item(0).InnerText = text
        Catch ex As Exception
            WriteLogServer("Error editing userxml-Tag:" & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Function to install SMO"
    ''' <summary>
    ''' For installing Sharemanagement objects for SQL programatically.
    ''' Required to take backup of Databases
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CLR_SMO_installation()
        ' Runs the SQL CLR types and Shared Management Objects installers from the startup folder
        ' that match the OS bitness, one after the other. It waits for each to finish so the SMO
        ' assemblies are in place before DBUpdate creates a Smo.Server. Errors are logged and
        ' never rethrown, so DBUpdate's surrounding Try always logs success.
        Try
            Dim objWMIService As Integer
            Dim proc1 As Process
            Dim proc2 As Process
            ' objWMIService only carries the value 32 or 64 chosen from is64Bit.
            If is64Bit() = False Then
                objWMIService = 32
            Else
                objWMIService = 64
            End If
            If objWMIService = 32 Then
                '<--Install SQL CLR Types32bit.msi msiexe
                proc1 = System.Diagnostics.Process.Start(Application.StartupPath & "\SQLSysClrTypes_X86.msi", "/q")
                proc1.WaitForExit()
                proc2 = System.Diagnostics.Process.Start(Application.StartupPath & "\SharedManagementObjects_X86.msi", "/q")
                proc2.WaitForExit()
            ElseIf objWMIService = 64 Then
                proc1 = System.Diagnostics.Process.Start(Application.StartupPath & "\SQLSysClrTypes_X64.msi", "/q")
                proc1.WaitForExit()
                proc2 = System.Diagnostics.Process.Start(Application.StartupPath & "\SharedManagementObjects_X64.msi", "/q")
                proc2.WaitForExit()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Function to chech OS 64Bit or not"
    ''' <summary>
    ''' For OS = 64 bit, check required to install SMO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function is64Bit() As Boolean
        ' Returns True exactly when the ProgramFiles(x86) environment variable exists, which
        ' Windows defines only on 64-bit systems.
        Dim tfBit As Boolean = False
        ' If the variable is Nothing, the second test compares Nothing with "", and VB treats
        ' Nothing as "" there, so that test is False.
        If Environment.GetEnvironmentVariable("ProgramFiles(x86)") IsNot Nothing OrElse Environment.GetEnvironmentVariable("ProgramFiles(x86)") <> "" Then
            tfBit = True
        End If
        Return tfBit
    End Function
#End Region

#Region "Method to update Database"
    ''' <summary>
    ''' For updating the Database from one build to another
    ''' </summary>
    ''' <param name="curVer"></param>
    ''' <param name="LatestVer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DBUpdate(ByVal curVer As String, ByVal LatestVer As String) As Boolean
        ' Applies every build after curVer in arrBuiltVersion, in list order, up to the last
        ' entry. LatestVer does not limit the loop. Builds 5.0.0930, 5.5.0726, 5.7.0927 and
        ' 5.7.1025 have their own branches, and every other build runs its embedded SQL<ver>.sql
        ' script in a transaction. Some builds then also upgrade the settings XML. Most step
        ' failures end the process through ShowUpdateLog, and other exceptions return False.
        Try
            ' The start is the position after curVer. For example, "5.1.1416" sits at index 8, so
            ' the loop runs over 5.5.0726, 5.7.0927 and 5.7.1025. An unknown curVer gives IndexOf
            ' -1 and a start of 0, so every build is applied. The last build gives 12, and the
            ' loop body never runs.
            Dim tI As Int16 = CShort(arrBuiltVersion.IndexOf(curVer) + 1)
            Dim sql As Microsoft.SqlServer.Management.Smo.Server
            Dim strScr As String
            Try
                CLR_SMO_installation()
                WriteLogServer("SMO installed successfully")
            Catch ex As Exception
                WriteLogServer("SMO Installation failed")
            End Try

            ' The SMO server wraps the same shared conn, so its scripts and the cmd* helpers run
            ' in one session.
            sql = New Microsoft.SqlServer.Management.Smo.Server(New ServerConnection(conn))
            ' intVer is Int16, which is ample for the twelve listed builds.
            For intVer As Int16 = tI To (arrBuiltVersion.Count() - 1)
                ' Build 5.0.0930 runs no script here. It shows frmUpdateStatus and, on OK, makes
                ' the same registry changes as main. Any other result ends the process.
                If arrBuiltVersion(intVer) = "5.0.0930" Then
                    If WaitDlgForm IsNot Nothing AndAlso Not WaitDlgForm.IsDisposed Then
                        WaitDlgForm.Close()
                        WaitDlgForm.Dispose()
                    End If
                    WriteLogServer("Updater called from DBUpdate")
                    With New frmUpdateStatus
                        If .ShowDialog = DialogResult.OK Then
                            WriteLogServer("Updater success")
                            WriteLogServer("Modifying registry")
                            ' These registry writes match main's, so both routes leave the same
                            ' login and backup settings.
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("FileStreamExist", "True")
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DVSBSa", Encrypt(Trim(saPwd), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DBUser", "sa")
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("bkWarning", "True")
                            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("bkSets", "-1")
                            WriteLogServer("Registry modified")

                            Try
                                WriteLogServer("Getting UpdaterDBLocation registry value")
                                FStream = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("UpdaterDBLocation"))
                                WriteLogServer("Modifying docs location")
                                WriteLogServer("New docs location is: " & FStream)
                                FStream = FStream.Substring(0, FStream.LastIndexOf("\"))
                                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("DocsLocation", FStream)
                                WriteLogServer("Docs location modified")
                            Catch ex As Exception
                                WriteLogServer("Error in modifying docs location")
                            End Try

                            WriteLogServer("Remove update registry")
                            ' A missing value makes DeleteValue throw. That reaches the outer
                            ' Catch, which returns False, and main then shows the log.
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("UpdateStep")
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("LastProcessedID")
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).DeleteValue("UpdaterDBLocation")
                            ' sql is cleared here, which is why each later branch recreates it if
                            ' it is Nothing.
                            sql = Nothing
                            WriteLogServer("Update registry removed")
                        Else
                            WriteLogServer("Update failed")
                            End
                        End If
                        .Dispose()
                    End With
                ElseIf arrBuiltVersion(intVer) = "5.5.0726" Then
                    ' Build 5.5.0726 first sets the database compatibility level to 100. A failure
                    ' there is logged, and the build goes on.
                    If sql Is Nothing Then sql = New Microsoft.SqlServer.Management.Smo.Server(New ServerConnection(conn))
                    Try
                        strScr = "ALTER DATABASE " & DBName & " SET COMPATIBILITY_LEVEL = 100"
                        If strScr = "" Then
                            WriteLogServer("Set compitibility failed")
                            WriteLogServer("Update script failed Ver: " & arrBuiltVersion(intVer))
                        End If
                        sql.ConnectionContext.ExecuteNonQuery(strScr)
                        WriteLogServer("Set compitibility successfully")
                    Catch ex As Exception
                        WriteLogServer("Error in Set compitibility" & vbCr & ex.ToString)
                        WriteLogServer("Update script failed Ver: " & arrBuiltVersion(intVer))
                    End Try

                    ' UpdateScript commits this transaction itself when it succeeds. On failure
                    ' the rollback here is followed by ShowUpdateLog, which ends the process.
                    sql.ConnectionContext.BeginTransaction()
                    WriteLogServer("Begin Transaction" & "v" & arrBuiltVersion(intVer))
                    ' UpdateScript drops and recreates all user procedures and functions and runs
                    ' this build's script.
                    If Not (UpdateScript(CStr(arrBuiltVersion(intVer)), sql)) Then
                        sql.ConnectionContext.RollBackTransaction()
                        WriteLogServer("Rollback Transaction" & "v" & arrBuiltVersion(intVer))
                        ShowUpdateLog()
                    End If

                    Try
                        ' The data migration runs after UpdateScript's commit, through the cmd*
                        ' helpers on the same connection. Any exception in this block ends the
                        ' process through ShowUpdateLog.
                        Dim dtUser As DataTable = cmdDataTable("SELECT * FROM USERMASTER")
                        ' The existing "UR" saved searches are deleted before one row per user is
                        ' inserted, so repeating this step does not duplicate rows.
                        cmdExecuteNonQuery("DELETE FROM SAVESEARCH WHERE SSNO LIKE 'UR%'")

                        For ii As Int16 = 0 To dtUser.Rows.Count - 1
                            ' Each user id is embedded in the SQL literal with single quotes
                            ' doubled. For example, O'Neil becomes 'O''Neil'.
                            cmdExecuteNonQuery("INSERT INTO SAVESEARCH ( SSNO,SSNAME,CONDFLG,SFNAME,SDESC,SCONT,SVERSION,SPATH,FILECREATED, " & _
                                                    "CHECKEDBY,FROM_DT,THROUGH_DT,FILEMODE,DAYS,SIZEMODE,FSIZE,OWNERID,SPROFILE,STEXT,VERSION, " & _
                                                    "SEARCHTEXT,SNOTE,FLAGNAME,SFOLDERFILE,SOWNER,SECURITY,TYPEOFSEARCH,SHOWCRITERIA) VALUES " & _
                                                    "('" & dtUser.Rows(ii).Item("USERID").ToString.Replace("'", "''") & "' ,'SearchOptions' ,'0','Y' ,'Y','N','N','FOCUSEDFOLDER','N','N',NULL,NULL ,NULL,NULL, " & _
                                                    "NULL,NULL,NULL,'0',NULL,NULL,NULL,'Y',NULL,1,'UR0001','0','1','N')")
                        Next
                        WriteLogServer("Save Search record inserted")
                        ' Each FLAGASSIGN row moves its FLAGID onto the folder when FILEID is
                        ' NULL, or onto the container file otherwise. The table is then dropped
                        ' only if it exists.
                        Dim dtFlEG As DataTable = cmdDataTable("SELECT * FROM FLAGASSIGN")
                        For ii As Integer = 0 To dtFlEG.Rows.Count - 1
                            If IsDBNull(dtFlEG.Rows(ii)("FILEID")) Then
                                cmdExecuteNonQuery("UPDATE FOLDERSTRUCTURE SET FLAGID='" & dtFlEG.Rows(ii).Item("FLAGID").ToString.Replace("'", "''") & "' WHERE FOLDERID='" & dtFlEG.Rows(ii).Item("FOLDERID").ToString.Replace("'", "''") & "' ")
                            Else
                                cmdExecuteNonQuery("UPDATE CONTAINER SET FLAGID='" & dtFlEG.Rows(ii).Item("FLAGID").ToString.Replace("'", "''") & "' WHERE FILEID='" & dtFlEG.Rows(ii).Item("FILEID").ToString.Replace("'", "''") & "' ")
                            End If
                        Next
                        WriteLogServer("Transferred flag assign records to container and foderstructure")

                        cmdExecuteNonQuery("IF EXISTS (SELECT * FROM sys.tables WHERE Name = N'FLAGASSIGN') DROP TABLE FLAGASSIGN")
                        dtFlEG.Dispose()
                        dtUser.Dispose()
                        WriteLogServer("FlagAssign removed")


                        ' The embedded web XML resource is copied to a file in the startup folder
                        ' in 4096-byte chunks, and that file is then read back as the VarBinary
                        ' value.
                        Dim bufsize As Integer = 4096
                        Dim outf As IO.Stream
                        Dim fs As IO.FileStream = New IO.FileStream(Application.StartupPath & "\MelranexWeb.xml", IO.FileMode.Create)
                        outf = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "MelranexWeb.xml")
                        Dim buffer(bufsize - 1) As Byte
                        Dim readBytes As Integer = outf.Read(buffer, 0, bufsize)
                        ' Stream.Read returns 0 only at the end of the resource, which ends the
                        ' copy loop.
                        Do Until readBytes = 0
                            fs.Write(buffer, 0, readBytes)
                            readBytes = outf.Read(buffer, 0, bufsize)
                        Loop
                        outf.Close()
                        fs.Close()
                        Application.DoEvents()
                        Dim strCmd As String = "UPDATE SETTING SET WEBUSERSETTING=@WEBXML"
                        cmd = New SqlCommand
                        cmd.CommandText = strCmd
                        cmd.Connection = conn
                        ' With no size given, the parameter size is taken from the byte array's
                        ' length.
                        cmd.Parameters.Add("@WEBXML", SqlDbType.VarBinary).Value = IO.File.ReadAllBytes(Application.StartupPath & "\MelranexWeb.xml")
                        cmd.ExecuteNonQuery()
                        WriteLogServer("Setting Web xml updated successfully")
                        ' The same parameter and value are reused, so every USERMASTER row
                        ' receives the same web settings as SETTING and any per-user web settings
                        ' are replaced.
                        cmd.CommandText = "UPDATE USERMASTER SET WEBUSERSETTING=@WEBXML"
                        cmd.ExecuteNonQuery()
                        cmd.Dispose()
                        buffer = Nothing
                        WriteLogServer("UserMaster Web xml updated successfully")
                    Catch ex As Exception
                        ' Any failure in the migration block ends the process, so the success line
                        ' below is only logged when the block completed.
                        WriteLogServer("Error in Error in updateing tables v" & arrBuiltVersion(intVer) & vbCr & vbLf & ex.ToString)
                        ShowUpdateLog()
                    End Try
                    WriteLogServer("Tables updated successfully. v" & arrBuiltVersion(intVer))
                ElseIf arrBuiltVersion(intVer) = "5.7.0927" Then
                    ' Build 5.7.0927 runs UpdateScript, then sets PROFID on top-level folders,
                    ' then refreshes the web XML as above. None of this after UpdateScript has its
                    ' own Try, so errors reach the outer Catch and return False.
                    If sql Is Nothing Then sql = New Microsoft.SqlServer.Management.Smo.Server(New ServerConnection(conn))
                    sql.ConnectionContext.BeginTransaction()
                    WriteLogServer("Begin Transaction" & "v" & arrBuiltVersion(intVer))
                    If Not (UpdateScript(CStr(arrBuiltVersion(intVer)), sql)) Then
                        sql.ConnectionContext.RollBackTransaction()
                        WriteLogServer("Rollback Transaction" & "v" & arrBuiltVersion(intVer))
                        ShowUpdateLog()
                    End If

                    ' Top-level folders are the FOLDERSTRUCTURE rows whose FOLDERHEADER is NULL.
                    Dim dtCabinet As DataTable = cmdDataTable("SELECT FOLDERID, PROFILEID FROM FOLDERSTRUCTURE WHERE FOLDERHEADER IS NULL")
                    For ii As Integer = 0 To dtCabinet.Rows.Count - 1
                        ' PROFID takes the PROFILEID of the default PROFILETEMPLATE row whose
                        ' PROFTEMPID equals the folder's PROFILEID. With no matching row the
                        ' subquery yields NULL, and more than one match makes SQL Server raise an
                        ' error.
                        cmdExecuteNonQuery("UPDATE FOLDERSTRUCTURE SET PROFID= (SELECT PROFILEID FROM PROFILETEMPLATE WHERE DEFAULTPROFILE=1 AND PROFTEMPID='" & _
                                            dtCabinet.Rows(ii).Item("PROFILEID").ToString.Replace("'", "''") & "') WHERE FOLDERID='" & dtCabinet.Rows(ii).Item("FOLDERID").ToString.Replace("'", "''") & "'")
                    Next
                    WriteLogServer("ProfId column is updated for cabinets in foderstructure")

                    ' This is the same resource-to-file copy and web XML update as in the 5.5.0726
                    ' branch.
                    Dim bufsize As Integer = 4096
                    Dim outf As IO.Stream
                    Dim fs As IO.FileStream = New IO.FileStream(Application.StartupPath & "\MelranexWeb.xml", IO.FileMode.Create)
                    outf = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "MelranexWeb.xml")
                    Dim buffer(bufsize - 1) As Byte
                    Dim readBytes As Integer = outf.Read(buffer, 0, bufsize)
                    Do Until readBytes = 0
                        fs.Write(buffer, 0, readBytes)
                        readBytes = outf.Read(buffer, 0, bufsize)
                    Loop
                    outf.Close()
                    fs.Close()
                    Application.DoEvents()
                    Dim strCmd As String = "UPDATE SETTING SET WEBUSERSETTING=@WEBXML"
                    cmd = New SqlCommand
                    cmd.CommandText = strCmd
                    cmd.Connection = conn
                    cmd.Parameters.Add("@WEBXML", SqlDbType.VarBinary).Value = IO.File.ReadAllBytes(Application.StartupPath & "\MelranexWeb.xml")
                    cmd.ExecuteNonQuery()
                    WriteLogServer("Setting Web xml updated successfully")
                    cmd.CommandText = "UPDATE USERMASTER SET WEBUSERSETTING=@WEBXML"
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    buffer = Nothing
                    WriteLogServer("UserMaster Web xml updated successfully")
                    WriteLogServer("Tables updated successfully. v" & arrBuiltVersion(intVer))
                ElseIf arrBuiltVersion(intVer) = "5.7.1025" Then
                    ' Build 5.7.1025 runs UpdateScript, then a second embedded script,
                    ' RTN5.7.1025.sql. A failure in either ends the process.
                    If sql Is Nothing Then sql = New Microsoft.SqlServer.Management.Smo.Server(New ServerConnection(conn))
                    sql.ConnectionContext.BeginTransaction()
                    WriteLogServer("Begin Transaction" & "v" & arrBuiltVersion(intVer))
                    ' UpdateScript has already committed, so the extra script below runs outside
                    ' any transaction.
                    If Not (UpdateScript(CStr(arrBuiltVersion(intVer)), sql)) Then
                        sql.ConnectionContext.RollBackTransaction()
                        WriteLogServer("Rollback Transaction" & "v" & arrBuiltVersion(intVer))
                        ShowUpdateLog()
                    End If
                    Try
                        WriteLogServer("Start reading Database script RTN5.7.1025")
                        Try
                            Dim sr As StreamReader
                            ' The text is read with the system default ANSI code page, and a
                            ' byte-order mark overrides it when present.
                            sr = New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(mainMod), "RTN5.7.1025.sql"), System.Text.Encoding.Default, True)
                            strScr = sr.ReadToEnd
                            sr.Close()
                            ' The \b boundaries replace only the whole word DVSB. For example,
                            ' "USE DVSB" becomes "USE <DBName>", while DVSBFUN is left as it is.
                            strScr = Regex.Replace(strScr, "\bDVSB\b", DBName)
                        Catch ex As Exception
                            WriteLogServer("Error in reading Database script RTN5.7.1025" & vbNewLine & ex.ToString)
                            WriteLogServer("Update script failed")
                            ShowUpdateLog()
                        End Try

                        ' If reading failed, ShowUpdateLog has already ended the process, so this
                        ' line only logs after a successful read.
                        WriteLogServer("Database script RTN5.7.1025 read successfully")
                        Try
                            WriteLogServer("Start executing Database script RTN5.7.1025")
                            sql.ConnectionContext.ExecuteNonQuery(strScr)
                            WriteLogServer("Database script RTN5.7.1025 executed successfully")
                        Catch ex As Exception
                            WriteLogServer("Error in executing Database script RTN5.7.1025" & vbNewLine & ex.ToString)
                            WriteLogServer("Update script failed")
                            ShowUpdateLog()
                        End Try
                    Catch ex As Exception
                        WriteLogServer("Error in updateing tables RTN5.7.1025" & vbNewLine & ex.ToString)
                        ShowUpdateLog()
                    End Try
                Else
                    ' Generic builds run SQL<ver>.sql inside their own SMO transaction, without
                    ' dropping procedures or functions.
                    If sql Is Nothing Then sql = New Microsoft.SqlServer.Management.Smo.Server(New ServerConnection(conn))
                    sql.ConnectionContext.BeginTransaction()
                    WriteLogServer("Begin Transaction" & "v" & arrBuiltVersion(intVer))

                    WriteLogServer("Start reading Database script " & "v" & arrBuiltVersion(intVer))
                    Try
                        Dim sr As StreamReader
                        ' If no resource with that name exists, GetManifestResourceStream returns
                        ' Nothing and the StreamReader constructor throws. The Catch below then
                        ' rolls back and moves to the next build, so the build is skipped rather
                        ' than failing the run.
                        sr = New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(mainMod), "SQL" & arrBuiltVersion(intVer) & ".sql"), System.Text.Encoding.Default, True)
                        strScr = sr.ReadToEnd
                        sr.Close()
                        strScr = Regex.Replace(strScr, "\bDVSB\b", DBName)
                    Catch ex As Exception
                        ' Rolling back here closes the transaction opened above before Continue
                        ' For starts the next build.
                        sql.ConnectionContext.RollBackTransaction()
                        WriteLogServer("Error in reading Database script " & "v" & arrBuiltVersion(intVer) & vbCr & vbLf & ex.ToString)
                        Continue For
                    End Try

                    WriteLogServer("Database script read successfully")
                    Try
                        WriteLogServer("Start executing Database script " & "v" & arrBuiltVersion(intVer))
                        ' SMO's ExecuteNonQuery splits the text into batches at GO lines, so the
                        ' scripts may contain GO separators.
                        sql.ConnectionContext.ExecuteNonQuery(strScr)
                        WriteLogServer("Database script executed successfully")
                    Catch ex As Exception
                        sql.ConnectionContext.RollBackTransaction()
                        WriteLogServer("Rollback Transaction" & "v" & arrBuiltVersion(intVer))
                        WriteLogServer("Error in executing Database script " & "v" & arrBuiltVersion(intVer) & vbCr & vbLf & ex.ToString)
                        ShowUpdateLog()
                    End Try
                    ' Commits only after the script ran, because a failed script has already ended
                    ' the process through ShowUpdateLog.
                    sql.ConnectionContext.CommitTransaction()
                    WriteLogServer("Commit Transaction" & "v" & arrBuiltVersion(intVer))
                End If
                ' These four builds also add new elements to the settings XML, in a separate
                ' transaction. The version string is passed on so AddXMLTag picks the matching
                ' case.
                If arrBuiltVersion(intVer) = "4.0.1319" OrElse arrBuiltVersion(intVer) = "4.5.0515" OrElse arrBuiltVersion(intVer) = "5.1.1215" OrElse arrBuiltVersion(intVer) = "5.5.0726" Then
                    sql.ConnectionContext.BeginTransaction()
                    If UpdateUserXML(CStr(arrBuiltVersion(intVer))) = False Then
                        sql.ConnectionContext.RollBackTransaction()
                        WriteLogServer("User XML Update failed")
                        ShowUpdateLog()
                    End If
                    sql.ConnectionContext.CommitTransaction()
                End If
            Next
            ' Reached after the last build in the list, or at once when the database was already
            ' at the last listed build.
            Return True
        Catch ex As Exception
            WriteLogServer("Error in DBUpdate Proc:" & vbNewLine & ex.ToString)
            Return False
        End Try
    End Function
#End Region

#Region "Method to fill Database version history"
    ''' <summary>
    ''' Database version history
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillBuildVersionHistory()
        ' The order defines the upgrade path. DBUpdate relies on list positions, so entries must
        ' stay in ascending build order. A new build goes at the end, together with its embedded
        ' SQL<ver>.sql script and, for builds handled by UpdateScript, its DVSBFUN<ver>.sql and
        ' DVSBPROC<ver>.sql scripts.
        Try
            ' A second call would append the list again. IndexOf would still find the first copy,
            ' and DBUpdate would then apply the builds twice.
            arrBuiltVersion.Add("4.0.1111")
            arrBuiltVersion.Add("4.0.1122")
            arrBuiltVersion.Add("4.0.1319")
            arrBuiltVersion.Add("4.0.1503")
            arrBuiltVersion.Add("4.0.1517")
            arrBuiltVersion.Add("4.5.0515")
            arrBuiltVersion.Add("5.0.0930")
            arrBuiltVersion.Add("5.1.1215")
            arrBuiltVersion.Add("5.1.1416")
            arrBuiltVersion.Add("5.5.0726")
            arrBuiltVersion.Add("5.7.0927")
            arrBuiltVersion.Add("5.7.1025")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub
#End Region

#Region "function LoadApplicationIcon"
    ''' <summary>
    ''' Gives a form the shared icon. Errors are ignored, and before main has loaded newImage the
    ''' form's icon is set to Nothing.
    ''' </summary>
    Public Sub LoadApplicationIcon(ByVal frm As Form)
        Try
            frm.Icon = newImage
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Function to read bytes from file"
    ''' <summary>
    ''' Reads a whole file into a byte array sized to the file length, with the stream closed in
    ''' Finally even when Read throws.
    ''' </summary>
    Function GetBytesFromFile(ByVal fullFilePath As String) As Byte()
        Dim fs As FileStream = File.OpenRead(fullFilePath)
        Try
            ' VB array bounds are inclusive, so fs.Length - 1 as the upper bound gives exactly
            ' fs.Length bytes. An empty file gives an empty array.
            Dim bytes(fs.Length - 1) As Byte
            fs.Read(bytes, 0, Convert.ToInt64(fs.Length))
            fs.Close()
            Return bytes
        Finally
            ' This second Close runs after the Close in the Try block and has no further effect.
            fs.Close()
        End Try
    End Function
#End Region

#Region "Common methods for all procedures"

#Region "Subroutine for freeing memory for service which these forms utilise"
    ' subroutine for freeing memory for service which these forms utilise
#Region "funtion OptimizeMemory"
    ''' <summary>
    ''' Asks Windows to trim the current process's working set. Errors are logged.
    ''' </summary>
    Public Sub OptimizeMemory()
        Try
            Dim MainForm As Process = Process.GetCurrentProcess
            ' The -1, -1 pair makes the kernel32 call trim the working set rather than set limits.
            SetProcessWorkingSetSize(MainForm.Handle, -1, -1)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub
#End Region
#End Region

#Region "Command execute function for reading data into datatable"
#Region "function cmdDataTable"
    ''' <summary>
    ''' Runs a query on the shared connection and returns its rows in a DataTable. The command and
    ''' adapter are disposed whatever the outcome, and errors are logged and rethrown.
    ''' </summary>
    Public Function cmdDataTable(ByVal cmdText As String) As DataTable
        Dim adpCmd As New SqlCommand
        Dim dt As New DataTable
        Dim adp As New SqlDataAdapter
        Try
            With adpCmd
                .CommandText = cmdText
                .Connection = conn
                ' A CommandTimeout of 0 lets long upgrade queries run with no time limit.
                .CommandTimeout = 0
            End With
            adp.SelectCommand = adpCmd
            ' conn is already open, so Fill leaves it open afterwards.
            adp.Fill(dt)
            Return dt
        Catch ex As Exception
            WriteLogServer("Error in cmdDataTable" & vbNewLine & ex.ToString)
            Throw ex
        Finally
            adp.Dispose()
            adpCmd.Dispose()
            dt.Dispose()
        End Try
    End Function
#End Region
#End Region

#Region "Command execute functions to execute non query commands"
#Region "function cmdExecuteNonQuery"
    Public Sub cmdExecuteNonQuery(ByVal cmdTExt As String, Optional ByVal arrayParam As ArrayList = Nothing, Optional ByVal arrayValue As ArrayList = Nothing, Optional ByVal paramDbType As ArrayList = Nothing, Optional ByVal paramSize As ArrayList = Nothing)
        Dim cmdDb As New SqlCommand
        Dim ii As Integer
        Try
            With cmdDb
                .CommandText = cmdTExt
                .CommandTimeout = 0
                .Connection = conn
            End With

            ' The count comes from arrayParam alone, so the other three lists must have at least
            ' that many items whenever it is given.
            If Not arrayParam Is Nothing Then
                For ii = 0 To arrayParam.Count - 1
                    ' The "@" is added here, so names are passed without it.
                    cmdDb.Parameters.Add("@" & arrayParam(ii), CType(paramDbType(ii), SqlDbType), CInt(paramSize(ii)))
                    cmdDb.Parameters(ii).Value = arrayValue(ii)
                Next
            End If
            cmdDb.ExecuteNonQuery()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Throw ex
        Finally
            cmdDb.Dispose()
        End Try
    End Sub
#End Region

#End Region

#Region "Command executing functions which returns a single value"
#Region "function cmdExecuteScaalar"
    ''' <summary>
    ''' Returns the first column of the first row. When blnNOTNULL is False, NULL or no row becomes
    ''' -1, and a real value is returned as it is. Errors are logged and rethrown.
    ''' </summary>
    Public Function cmdExecuteScalar(ByVal cmdText As String, Optional ByVal blnNOTNULL As Boolean = False) As Object
        Dim cmdDb As New SqlCommand
        Dim resultObject As Object
        Try
            With cmdDb
                .CommandText = cmdText
                .Connection = conn
                .CommandTimeout = 0
            End With

            ' With blnNOTNULL True, the result, including DBNull or Nothing, is returned unchanged
            ' after a single execution.
            If blnNOTNULL Then
                resultObject = cmdDb.ExecuteScalar()
            Else
                ' Every ExecuteScalar call runs the statement again. A DBNull result costs one
                ' run, an empty result two, and a real value three (two tests and the final read).
                If cmdDb.ExecuteScalar() Is System.DBNull.Value OrElse cmdDb.ExecuteScalar() Is Nothing Then
                    resultObject = -1
                Else
                    resultObject = cmdDb.ExecuteScalar()
                End If
            End If
            Return resultObject
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Throw ex
        Finally
            cmdDb.Dispose()
        End Try
    End Function
#End Region
#End Region

#Region "function cmdDataset"
    ''' <summary>
    ''' Same as cmdDataTable, but returns a DataSet, so a batch with several SELECTs yields one
    ''' table per result set.
    ''' </summary>
    Public Function cmdDataset(ByVal cmdText As String) As DataSet
        Dim ds As New DataSet
        Dim adpCmd As New SqlCommand
        Dim adp As New SqlDataAdapter
        Try
            With adpCmd
                .CommandText = cmdText
                .Connection = conn
                .CommandTimeout = 0
            End With
            adp.SelectCommand = adpCmd
            ' Fill names the tables Table, Table1, Table2 and so on, in result-set order.
            adp.Fill(ds)
            Return ds

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Throw ex
        Finally
            adp.Dispose()
            adpCmd.Dispose()
            ds.Dispose()
        End Try
    End Function
#End Region

#Region "function storeProcedureDataTable"
    ''' <summary>
    ''' for calling the stored procedures and returing the value in Datatable
    ''' </summary>
    ''' <param name="proName">Name of stored procedure</param>
    ''' <param name="parameter">Array list of Parameter </param>
    ''' <param name="paraValue">Array list of values </param>
    ''' <param name="paramType">Array list of parameter type</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function storeProcedureDataTable(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, Optional paramType As ArrayList = Nothing) As DataTable
        ' Calls a stored procedure with input-only parameters and returns its first result set.
        ' Names are passed without "@" and matched to values by index. Types are inferred from the
        ' values, and paramType is never read.
        Dim dt As New DataTable
        Dim cmdDb As New SqlCommand
        Dim adp As New SqlDataAdapter
        Dim ii As Integer
        Try
            With cmdDb
                .CommandText = proName
                .Connection = conn
                .CommandTimeout = 0
                .CommandType = CommandType.StoredProcedure
                For ii = 0 To parameter.Count - 1
                    ' AddWithValue infers the SQL type from the .NET type of each value. For
                    ' example, a String becomes NVarChar.
                    cmdDb.Parameters.AddWithValue("@" & parameter(ii), paraValue(ii))
                    cmdDb.Parameters("@" & parameter(ii)).Direction = ParameterDirection.Input
                Next
            End With
            adp.SelectCommand = cmdDb
            adp.Fill(dt)
            Return dt
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Throw ex
        Finally
            adp.Dispose()
            cmdDb.Dispose()
        End Try
    End Function
#End Region

#Region "function storeProcedureNonQuery"
    ''' <summary>
    ''' For calling stored procedure with no return value
    ''' </summary>
    ''' <param name="proName"></param>
    ''' <param name="parameter"></param>
    ''' <param name="paraValue"></param>
    ''' <param name="paramType"></param>
    ''' <param name="OutPutValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function storeProcedureNonQuery(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, ByVal paramType As ArrayList, ByRef OutPutValue As ArrayList, ByVal paramDbType As ArrayList, ByVal paramSize As ArrayList) As Object
        ' Calls a stored procedure and returns its RETURN value. parameter, paraValue, paramType,
        ' paramDbType and paramSize are parallel lists read by index, and paramType holds
        ' ParameterDirection numbers. After execution, the values of Output (2) and InputOutput
        ' (3) parameters are appended to OutPutValue in parameter order.
        Dim cmdDb As New SqlCommand
        Dim ii As Integer
        Try
            With cmdDb
                .CommandText = proName
                .Connection = conn
                .CommandTimeout = 0
                .CommandType = CommandType.StoredProcedure
                For ii = 0 To parameter.Count - 1
                    ' Parameters are added in list order, so position ii in Parameters matches
                    ' position ii in the lists when the value is set.
                    cmdDb.Parameters.Add("@" & parameter(ii), CType(paramDbType(ii), SqlDbType), CInt(paramSize(ii)))
                    cmdDb.Parameters(ii).Value = paraValue(ii)
                    ' Each paramType entry is applied as the parameter's direction. For example, 1
                    ' makes an input and 2 an output.
                    cmdDb.Parameters("@" & parameter(ii)).Direction = paramType(ii)
                Next

                ' @ReturnParam is added after the caller's parameters and marked ReturnValue, so
                ' it receives the procedure's RETURN value whatever its place in the list.
                cmdDb.Parameters.AddWithValue("@ReturnParam", "")
                cmdDb.Parameters("@ReturnParam").Direction = ParameterDirection.ReturnValue
            End With
            cmdDb.ExecuteNonQuery()
            If Not paramType Is Nothing Then
                For ii = 0 To parameter.Count - 1
                    ' For example, with paramType {1, 2, 3}, the values of the second and third
                    ' parameters are added to OutPutValue in that order.
                    If paramType(ii) = 2 OrElse paramType(ii) = 3 Then
                        OutPutValue.Add(cmdDb.Parameters("@" & parameter(ii)).Value)
                    End If
                Next
            End If

            ' Returns the value of the procedure's RETURN statement.
            Return cmdDb.Parameters("@ReturnParam").Value
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Throw ex
        Finally
            cmdDb.Dispose()
        End Try
    End Function
#End Region

#Region "Common log function where everything that needs to be logged goes here"
#Region "function WriteLog"
    ''' <summary>
    ''' Common log function where everything that needs to be logged goes here
    ''' </summary>
    ''' <param name="action"></param>
    ''' <remarks></remarks>
    Public Sub WriteLogServer(ByVal action As String)
        ' Writes to Update_Log.log in this product's folder under the common application data
        ' folder. A new or replaced file starts with a header line holding the software version
        ' from the registry. Every entry is a blank line, a timestamp line and the text. Any
        ' error, such as a missing folder or registry value, is swallowed, so logging never throws
        ' to its callers.
        Dim w As StreamWriter
        Try
            ' File.CreateText does not create missing folders, so the product folder must already
            ' exist for anything to be logged.
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log") Then
                w = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log")
                w.WriteLine("[" & Now & "] " & " Software version " & _
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version").ToString & "-----")
            Else
                Dim f As FileInfo = New FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log")
                Dim s As Int64 = f.Length
                ' Files over 10,000,000 bytes are deleted and started again, which throws away all
                ' earlier entries rather than rotating them.
                If s > 10000000 Then
                    File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log")
                    w = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log")
                    w.WriteLine("[" & Now & "] " & " Software version " & _
                                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version").ToString & "-----")
                Else
                    w = File.AppendText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\Update_Log.log")
                End If
            End If
            ' The blank line and the timestamp line set each entry apart when the log is read.
            w.WriteLine(" ")
            w.WriteLine("[" & Now & "] ")
            w.WriteLine(action)
            w.Close()
        Catch ex As Exception
            ' In the Catch, the writer is closed if it was opened, so the file is not held by a
            ' writer that has stopped being used.
            If Not w Is Nothing Then
                w.Close()
            End If
        End Try
    End Sub
#End Region
#End Region

#Region "Method for decrypting Encrypted Value using passphrase"
    ''' <summary>
    ''' To decrypt the password value present in regisgtry. Here we are
    ''' storing value encrypted
    ''' </summary>
    ''' <param name="cipherText"></param>
    ''' <param name="passPhrase"></param>
    ''' <param name="saltValue"></param>
    ''' <param name="hashAlgorithm"></param>
    ''' <param name="passwordIterations"></param>
    ''' <param name="initVector"></param>
    ''' <param name="keySize"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        ' Reverses Encrypt and needs the same passphrase, salt, hash name, iteration count, IV and
        ' key size as were used to encrypt. The input must be Base64. Any failure, such as bad
        ' Base64 or a padding error from the wrong key, falls through the empty Catch, and the
        ' function returns Nothing.
        Try
            ' Convert strings defining encryption key characteristics
            ' into byte arrays. Let us assume that strings only contain
            ' ASCII codes; if strings include Unicode characters, use
            ' Unicode encoding
            Dim initVectorBytes As Byte()
            ' The IV's ASCII bytes are used directly. With Rijndael's default 128-bit block, the
            ' string must encode to exactly 16 bytes.
            initVectorBytes = Text.Encoding.ASCII.GetBytes(initVector)

            Dim saltValueBytes As Byte()
            saltValueBytes = Text.Encoding.ASCII.GetBytes(saltValue)

            ' Convert our ciphertext into a byte array
            Dim cipherTextBytes() As Byte
            ' Base64 text that is malformed throws here and leads to the Nothing result.
            cipherTextBytes = Convert.FromBase64String(cipherText)

            ' PasswordDeriveBytes stretches the passphrase with the salt, using the named hash the
            ' given number of times, and is deterministic for the same inputs.
            Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, _
                                                        hashAlgorithm, _
                                                        passwordIterations)

            ' The / operator gives a Double (192 / 8 = 24.0), which is converted to the Integer
            ' 24. The key is 24 bytes, a 192-bit Rijndael key.
            Dim keyBytes = password.GetBytes(keySize / 8)

            ' Only the mode is set, so the block size and the PKCS7 padding stay at their
            ' defaults. These must match the Encrypt settings.
            Dim symmetricKey = New RijndaelManaged()
            symmetricKey.Mode = CipherMode.CBC

            Dim decryptor As ICryptoTransform = _
            symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

            Dim memoryStream As New MemoryStream(cipherTextBytes)

            Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

            ' The buffer is one byte longer than the ciphertext. Decrypted text is never longer
            ' than its ciphertext, and only decryptedByteCount bytes are kept.
            Dim plainText(cipherTextBytes.Length) As Byte
            Dim decryptedByteCount As Integer

            decryptedByteCount = cryptoStream.Read(plainText, 0, _
                                                   plainText.Length)
            memoryStream.Close()
            cryptoStream.Close()

            ' Convert decrypted data into a string. 
            ' Let us assume that the original plaintext string was
            ' UTF8-encoded
            Dim plainTextString As String
            ' Only the bytes actually read are decoded, so the rest of the buffer does not reach
            ' the string.
            plainTextString = Text.Encoding.UTF8.GetString(plainText, _
                                                           0, _
                                                           decryptedByteCount)
            Return plainTextString
        Catch ex As Exception

        End Try
    End Function
#End Region

#Region "Method to start fileserver service"
    ''' <summary>
    ''' For starting File server service
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Start_FileService()
        ' Refreshes the cached status and starts the file server service only when it is Stopped.
        ' A service in any other state, such as paused or pending, is left alone. WaitForStatus
        ' has no timeout, so this blocks until the service reports Running. Errors are logged.
        Try
            docsFileServer.Refresh()
            If docsFileServer.Status = ServiceControllerStatus.Stopped Then
                docsFileServer.Start()
                docsFileServer.WaitForStatus(ServiceControllerStatus.Running)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Method to stop service"
    ''' <summary>
    ''' To stop services
    ''' </summary>
    ''' <param name="intIndex"></param>
    ''' <remarks></remarks>
    Public Sub Stop_Service(ByVal intIndex As mainMod.Service)
        ' Stops the chosen service or services, but only those whose refreshed status is Running.
        ' Each stop blocks without a timeout until the service reports Stopped. SpinWait(1000)
        ' spins for 1000 loop iterations, a very short busy wait, not 1000 milliseconds. Errors
        ' are logged and not rethrown.
        Try
            Select Case intIndex
                Case Service.FileServer
                    ' Refresh is needed because ServiceController caches Status from its last
                    ' read.
                    Threading.Thread.SpinWait(1000)
                    docsFileServer.Refresh()
                    If docsFileServer.Status = ServiceControllerStatus.Running Then
                        docsFileServer.Stop()
                        docsFileServer.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If
                Case Service.Misc_Service
                    Threading.Thread.SpinWait(1000)
                    docsMISC.Refresh()
                    If docsMISC.Status = ServiceControllerStatus.Running Then
                        docsMISC.Stop()
                        docsMISC.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If
                Case Service.OCRService
                    Threading.Thread.SpinWait(1000)
                    ' The OCR service is only touched when the registry value OCRService compares
                    ' equal to True. A missing value compares as False, so the service is skipped.
                    If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = True Then
                        docsOCR.Refresh()
                        If docsOCR.Status = ServiceControllerStatus.Running Then
                            docsOCR.Stop()
                            docsOCR.WaitForStatus(ServiceControllerStatus.Stopped)
                        End If
                    End If
                Case Service.SQL_Server
                    Threading.Thread.SpinWait(1000)
                    ' This check matches main, which only creates docsSQL when the same flag is
                    ' set.
                    If blnInstallDBbyUs = True Then
                        docsSQL.Refresh()
                        If docsSQL.Status = ServiceControllerStatus.Running Then
                            docsSQL.Stop()
                            docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
                        End If
                    End If
                ' All stops the services in this order: file server, SQL Server, OCR, then misc.
                Case Service.All
                    Threading.Thread.SpinWait(1000)
                    docsFileServer.Refresh()
                    If docsFileServer.Status = ServiceControllerStatus.Running Then
                        docsFileServer.Stop()
                        docsFileServer.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If
                    ' The SQL stop has its own Try, so a failure there is logged and the OCR and
                    ' misc services are still stopped.
                    Try
                        If blnInstallDBbyUs = True Then
                            Threading.Thread.SpinWait(1000)
                            docsSQL.Refresh()
                            If docsSQL.Status = ServiceControllerStatus.Running Then
                                docsSQL.Stop()
                                docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
                            End If
                        End If
                    Catch ex As Exception
                        WriteLogServer("Exception while stop SQL service: " & ex.ToString)
                    End Try
                    ' This is the same registry test as in the OCR case above.
                    If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRService") = True Then
                        Threading.Thread.SpinWait(1000)
                        docsOCR.Refresh()
                        If docsOCR.Status = ServiceControllerStatus.Running Then
                            docsOCR.Stop()
                            docsOCR.WaitForStatus(ServiceControllerStatus.Stopped)
                        End If
                    End If
                    Threading.Thread.SpinWait(1000)
                    docsMISC.Refresh()
                    If docsMISC.Status = ServiceControllerStatus.Running Then
                        docsMISC.Stop()
                        docsMISC.WaitForStatus(ServiceControllerStatus.Stopped)
                    End If
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Method to get Database version"
    ''' <summary>
    ''' To know which version of SQL has been installed on the system
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDBVersion() As Integer
        ' Returns the SQL Server major version as an integer, or 0 on any error. For example, a
        ' productversion of "10.50.1600.1" gives "10" and the result 10.
        Try
            Dim cmd1 As SqlCommand
            Dim objConn As SqlConnection
            Dim conStr As String
            Dim intSQLVersion As String
            Dim intSQLVer As Integer
            ' The login uses the current saPwd, which only holds the plain-text password after
            ' main or OpenConn has decrypted it.
            conStr = "Data Source=" & InstanceName & ";Initial Catalog=master;User ID=sa;password=" & saPwd & ""
            objConn = New SqlConnection(conStr)
            objConn.Open()
            cmd1 = New SqlCommand
            cmd1.CommandText = "SELECT SERVERPROPERTY('productversion')"
            cmd1.Connection = objConn
            intSQLVersion = cmd1.ExecuteScalar.ToString
            objConn.Close()
            ' Keeps the text before the first dot. A version without a dot makes IndexOf return
            ' -1, Substring throws, and the result is 0.
            intSQLVersion = intSQLVersion.Substring(0, intSQLVersion.IndexOf("."))
            intSQLVer = Convert.ToInt32(intSQLVersion)
            WriteLogServer("DBversion read successfully")
            Return intSQLVer
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            WriteLogServer("Error in reading DBversion")
            Return 0
        End Try
    End Function
#End Region

#Region "Methods to check and enable Filestream of SQL Server"
    ''' <summary>
    ''' Enables FILESTREAM on the named instance through the SQL Server WMI provider's
    ''' FilestreamSettings class. Any exception returns False. Otherwise the result is True whatever
    ''' value the WMI method returns.
    ''' </summary>
    Public Function enableFileStream(ByVal instname As String) As Boolean
        Try
            Dim objwmi As ManagementObject
            ' The object path puts the instance name between single quotes, so instname is the
            ' bare instance name.
            objwmi = New ManagementObject("\root\Microsoft\SqlServer\ComputerManagement10:FilestreamSettings='" & instname & "'")
            Dim tresult As Object
            Dim ret As UInteger
            ' The arguments are passed to the WMI EnableFilestream method in its parameter order.
            tresult = objwmi.InvokeMethod("EnableFilestream", New Object() {2, "MELRANEX"})
            ret = CType(tresult, UInteger)
            ' ret holds the method's return code, but the function returns True without checking
            ' it.
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a status code: 1 when the server's configured FILESTREAM level is 0, 2 when database
    ''' db has a FILESTREAM file, 4 when FILESTREAM is configured but db has no such file, and 3 on
    ''' any error. The connection is closed in Finally on every path.
    ''' </summary>
    Public Function chkFileStreamStatus(ByVal instName As String, ByVal saPwd As String, ByVal db As String) As Integer
        Dim cmdSql As SqlCommand
        Dim str As String
        Dim objSqlcon As SqlClient.SqlConnection
        Dim conStr As String
        Dim dreader As SqlDataReader
        Try
            conStr = "Data Source=" & instName & ";Initial Catalog=master;User ID=sa;password=" & saPwd & ""
            objSqlcon = New SqlConnection(conStr)
            objSqlcon.Open()
            cmdSql = New SqlCommand()
            cmdSql.CommandText = "SELECT SERVERPROPERTY ('FilestreamConfiguredLevel') CONFIGLEVEL"
            cmdSql.Connection = objSqlcon
            str = cmdSql.ExecuteScalar.ToString()
            ' The configured level comes back as text, and CDbl turns "0" into 0.
            If CDbl(str) = 0 Then
                Return 1
            End If
            cmdSql = New SqlCommand()
            ' The database name goes in as a parameter. A Nothing db is passed as an empty string
            ' instead.
            cmdSql.CommandText = "SELECT TYPE_DESC,NAME FROM SYS.master_files WHERE database_id = DB_ID(@DB) and type_desc='FILESTREAM'"
            cmdSql.Connection = objSqlcon
            cmdSql.Parameters.AddWithValue("@DB", If(db, ""))
            dreader = cmdSql.ExecuteReader()
            While (dreader.Read())
                If dreader.Item("TYPE_DESC").ToString = "FILESTREAM" Then
                    Return 2
                End If
            End While
            WriteLogServer("Check Filestream status successfully")
            ' Reached when no row came back, so the instance supports FILESTREAM but db has no
            ' FILESTREAM file.
            Return 4
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            ' 3 is the error code, set apart from the three status outcomes.
            Return 3
        Finally
            If Not objSqlcon Is Nothing Then
                If objSqlcon.State = ConnectionState.Open Then
                    objSqlcon.Close()
                End If
            End If
        End Try
    End Function
#End Region

#Region "Method to check fulltext is installed or not"
    ''' <summary>
    ''' Because we plan to use search option in which we need to make
    ''' use of full text search. Therefore need to check fulltext
    ''' search is installed or not
    ''' </summary>
    ''' <param name="instName"></param>
    ''' <param name="saPwd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function chkFullTextStatus(ByVal instName As String, ByVal saPwd As String) As Boolean
        ' Asks the server through a new sa connection to master whether full-text search is
        ' installed. The function returns False for 0 or on any error, and True for any other
        ' value.
        Dim cmdSql As SqlCommand
        Dim objSqlcon As SqlClient.SqlConnection
        Dim conStr As String
        Try
            conStr = "Data Source=" & instName & ";Initial Catalog=master;User ID=sa;password=" & saPwd & ""
            objSqlcon = New SqlConnection(conStr)
            objSqlcon.Open()
            cmdSql = New SqlCommand()
            cmdSql.CommandText = "SELECT FULLTEXTSERVICEPROPERTY('ISFULLTEXTINSTALLED')"
            cmdSql.Connection = objSqlcon
            ' FULLTEXTSERVICEPROPERTY returns 1 or 0, compared late-bound with 0.
            If cmdSql.ExecuteScalar() = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Return False
        Finally
            If Not objSqlcon Is Nothing Then
                If objSqlcon.State = ConnectionState.Open Then
                    objSqlcon.Close()
                End If
            End If
        End Try
    End Function
#End Region

#Region "Method to check SQL server service is already present"
    ''' <summary>
    ''' If it is then no further process to be taken account of
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function checkSQLServiceExists() As Boolean
        ' Returns True when a service with this display name exists.
        Try
            ' ServiceController accepts either a display name or a service name here.
            Dim serviceController As ServiceController = New ServiceController("SQL Server (MELRANEX)")
            ' Reading Status contacts the service manager and throws when no such service exists,
            ' which leads to the False result.
            serviceController.Status.ToString()
            serviceController.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Method to attach database"
    ''' <summary>
    ''' Attach Melranex Database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function dbAttach() As Boolean
        ' An already present database counts as success.
        Try
            ' When exactly one sys.databases row has the name DBName, the function returns True at
            ' once. Otherwise it attaches the .mdf and _log.ldf files from the DB subfolder of the
            ' documents location through SMO, with the log rebuilt. It returns False when either
            ' file is missing or any step throws.
            Dim cmd As SqlCommand
            Dim sqlConn As SqlConnection
            ' Windows sign-in to SQL Server can't be had here (Mono's client asks for Kerberos): the
            ' attach goes in as sa with the sa password, as the updater's other server calls do.
            sqlConn = New SqlConnection("Data Source='" & InstanceName & "';User ID=sa;Password=" & saPwd)
            sqlConn.Open()
            ' The connection string has no Initial Catalog, so the query runs in the login's
            ' default database, and sys.databases lists every database on the instance.
            cmd = New SqlCommand("SELECT COUNT(*) FROM SYS.DATABASES WHERE [NAME] = @DBNAME")
            cmd.Connection = sqlConn
            cmd.Parameters.AddWithValue("@DBNAME", If(DBName, ""))
            ' ExecuteScalar returns the count as an Object, and it is compared late-bound with 1.
            If cmd.ExecuteScalar = 1 Then
                cmd.Dispose()
                sqlConn.Dispose()
                WriteLogServer("DB attached successfully")
                Return True
            Else
                Dim sqlServer As Microsoft.SqlServer.Management.Smo.Server
                Dim sConnection As ServerConnection
                sConnection = New ServerConnection(sqlConn)
                sqlServer = New Microsoft.SqlServer.Management.Smo.Server(sConnection)
                Dim fileCollection As New Specialized.StringCollection
                ' For example, DocsLocation "D:\Docs" and DBName "X" give "D:\Docs\DB\X.mdf" and
                ' "D:\Docs\DB\X_log.ldf".
                Dim mdfPath As String = strDocsLocation & "\DB\" & DBName & ".mdf"
                Dim ldfPath As String = strDocsLocation & "\DB\" & DBName & "_log.ldf"
                ' And evaluates both tests. Both files must exist, otherwise a warning is shown
                ' and False returned.
                If System.IO.File.Exists(mdfPath) And System.IO.File.Exists(ldfPath) Then
                    fileCollection.Add(mdfPath)
                    fileCollection.Add(ldfPath)
                Else
                    XtraMessageBox.Show(String.Format(My.Resources.M5, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    sqlConn.Dispose()
                    WriteLogServer("DB attach failed")
                    WriteLogServer("Melranex was not able to find necessary files to attach database")
                    Return False
                End If

                cmd = New SqlCommand
                Try
                    ' RebuildLog lets the attach go ahead even when the log file cannot be used as
                    ' it is. The Finally disposes the connection either way, and an exception from
                    ' the attach reaches the outer Catch and gives False.
                    sqlServer.AttachDatabase(DBName, fileCollection, AttachOptions.RebuildLog)
                Finally
                    sqlConn.Dispose()
                End Try
                WriteLogServer("DB attached successfully")
                Return True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            WriteLogServer("DB attach failed")
            Return False
        End Try
    End Function
#End Region

#Region "Function to encrypt"
    ''' <summary>
    ''' Mirrors Decrypt: it turns UTF-8 plain text into Base64 Rijndael/CBC ciphertext with the same
    ''' key derivation. For example, an empty string pads to one 16-byte block, which is 24 Base64
    ''' characters. On error it logs and returns Nothing.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            Dim initVectorBytes As Byte()
            initVectorBytes = Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()
            saltValueBytes = Text.Encoding.ASCII.GetBytes(saltValue)
            ' Convert our plaintext into a byte array. 
            ' Let us assume that plaintext contains UTF8-encoded characters
            Dim plainTextBytes() As Byte
            plainTextBytes = Text.Encoding.UTF8.GetBytes(plainText)
            Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            ' As in Decrypt, keySize / 8 becomes the key length. 192 gives a 24-byte key.
            Dim keyBytes = password.GetBytes(keySize / 8)
            Dim symmetricKey = New RijndaelManaged()
            symmetricKey.Mode = CipherMode.CBC
            Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)
            Dim memoryStream As New MemoryStream()
            ' Writing to the CryptoStream encrypts into memoryStream. FlushFinalBlock then adds
            ' the padding block, which must happen before the bytes are read out.
            Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
            ' Start encrypting.
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
            ' Finish encrypting.
            cryptoStream.FlushFinalBlock()
            ' Convert our encrypted data from a memory stream into a byte array.
            Dim cipherTextBytes() As Byte
            ' ToArray copies the finished ciphertext out before the streams are closed.
            cipherTextBytes = memoryStream.ToArray()

            ' Close both streams.
            memoryStream.Close()
            cryptoStream.Close()

            ' Convert encrypted data into a base64-encoded string.
            Dim cipherText As String
            ' Base64 keeps the ciphertext storable as a registry string, and Decrypt expects this
            ' form.
            cipherText = Convert.ToBase64String(cipherTextBytes)

            ' Return encrypted string.
            Return cipherText
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
#End Region

#Region "Methods for Backing up Database and installation files"
    ''' <summary>
    ''' Copies every file in the folder that holds path into a sibling folder named after it with
    ''' "_Org" added, overwriting copies already there. For example, "D:\Data\DB\X.mdf" copies the
    ''' files of D:\Data\DB into D:\Data\DB_Org. Subfolders are not copied. Errors are logged.
    ''' </summary>
    Public Sub CreateSafePoint(ByVal path As String)
        Try
            Dim dirPath As String, oldPath As String
            Dim objfi As System.IO.FileInfo
            Dim strFile As String
            ' An empty or Nothing path is only logged, and no copy is made.
            If path = "" Or path Is Nothing Then
                WriteLogServer("No path found while create backup of DB")
                Exit Sub
            End If
            ' path must contain a backslash. Without one, LastIndexOf returns -1 and Substring
            ' throws into the Catch.
            dirPath = path.Substring(0, path.LastIndexOf("\"))
            oldPath = dirPath & "_Org"

            If Not System.IO.Directory.Exists(oldPath) Then
                System.IO.Directory.CreateDirectory(oldPath)
            End If
            ' Only files directly inside the folder are listed. GetFiles without a search option
            ' does not go down into subfolders.
            For Each strFile In System.IO.Directory.GetFiles(dirPath)
                objfi = New System.IO.FileInfo(strFile)
                If objfi.Exists Then
                    ' The True argument overwrites earlier copies, so the _Org folder always holds
                    ' the latest files.
                    objfi.CopyTo(oldPath & "\" & objfi.Name, True)
                End If
            Next
            WriteLogServer("Safepoint is created successfully")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Method to get Database local path"
    ''' <summary>
    ''' Path where DB ipdate is called from
    ''' </summary>
    ''' <param name="instName"></param>
    ''' <param name="saPwd"></param>
    ''' <param name="db"></param>
    ''' <param name="getFile"></param>
    ''' <param name="dbUser"></param>
    ''' <param name="useDVSA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getDBPath(ByVal instName As String, ByVal saPwd As String, ByVal db As String, ByVal getFile As String, ByVal dbUser As String, Optional ByVal useDVSA As Boolean = False) As String
        ' Opens a connection to master and returns one value from sys.master_files for database
        ' db. "LOG" returns the log file's logical name, "DB" returns the data file's physical
        ' path, and any other getFile returns Nothing. Errors, including a database that does not
        ' exist, return "".
        Dim cmdSql As SqlCommand
        Dim str As String
        Dim objSqlcon As SqlClient.SqlConnection
        Dim conStr As String
        Try
            ' Without useDVSA the caller's dbUser and password are used. With it, the login is
            ' DVSBSA with the module's DVSa field.
            If Not useDVSA Then
                conStr = "Data Source=" & instName & ";Initial Catalog=master;User ID=" & dbUser & ";password=" & saPwd & ""
            Else
                conStr = "Data Source=" & instName & ";Initial Catalog=master;User ID=DVSBSA;password=" & DVSa & ""
            End If
            objSqlcon = New SqlConnection(conStr)
            objSqlcon.Open()
            cmdSql = New SqlCommand()
            ' The LOG query reads the name column, which is the logical file name, not a path.
            If getFile = "LOG" Then
                cmdSql.CommandText = "SELECT name FROM  sys.master_files WHERE database_id = DB_ID(@DB) and type_desc='LOG'"
                cmdSql.Connection = objSqlcon
                cmdSql.Parameters.AddWithValue("@DB", If(db, ""))
                str = cmdSql.ExecuteScalar.ToString()
            ElseIf getFile = "DB" Then
                cmdSql.CommandText = "SELECT physical_name FROM  sys.master_files WHERE database_id = DB_ID(@DB) and type_desc='ROWS'"
                cmdSql.Connection = objSqlcon
                cmdSql.Parameters.AddWithValue("@DB", If(db, ""))
                str = cmdSql.ExecuteScalar.ToString()
            End If
            objSqlcon.Close()
            ' Reached when getFile matched neither case, in which case str was never assigned and
            ' Nothing is returned.
            Return str
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            Return ""
        Finally
            If Not objSqlcon Is Nothing Then
                If objSqlcon.State = ConnectionState.Open Then
                    objSqlcon.Close()
                End If
            End If
        End Try
    End Function
#End Region

#Region "Function to delete Safepoint"
    ''' <summary>
    ''' Deletes the given folder and everything in it, if it exists. To remove what CreateSafePoint
    ''' made, the caller must pass the "_Org" folder path, not the file path. Errors are logged.
    ''' </summary>
    Public Sub DeleteSafePoint(ByVal path As String)
        Try
            If System.IO.Directory.Exists(path) Then
                System.IO.Directory.Delete(path, True)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Function to generate change script"
    ''' <summary>
    ''' Builds a T-SQL text with GO between statements. It opens with USE [DBName] and the
    ''' ANSI_NULLS and QUOTED_IDENTIFIER settings, then adds statements read live from the catalog
    ''' for objtype. Because this header is always present, an empty result only ever means an
    ''' error, and UpdateScript treats "" as failure.
    ''' </summary>
    Public Function CreateScript(ByVal objtype As mainMod.ObjType) As String
        Try
            Dim str As New System.Text.StringBuilder
            Dim dt As DataTable
            Dim dtColumn As DataTable
            Dim ii As Int16

            ' The USE line makes the later statements act on DBName, whichever database the
            ' session was in.
            str.Append("USE [" & DBName & "]").AppendLine()
            str.Append("GO").AppendLine()
            str.Append("SET ANSI_NULLS ON").AppendLine()
            str.Append("GO").AppendLine()
            str.Append("SET QUOTED_IDENTIFIER ON").AppendLine()
            str.Append("GO").AppendLine()
            Select Case objtype
                Case ObjType.RenameTable
                    ' RenameTable turns every user table name to upper case. For example, a table
                    ' usermaster gets sp_RENAME 'usermaster','USERMASTER'.
                    dt = cmdDataTable("select OBJECT_ID,NAME from sys.all_objects where type_desc='USER_TABLE'")
                    For ii = 0 To dt.Rows.Count - 1
                        ' Single quotes inside names are doubled so each name stays a valid string
                        ' literal.
                        str.Append("sp_RENAME '" & dt.Rows(ii).Item("NAME").ToString.Replace("'", "''") & "','" & dt.Rows(ii).Item("NAME").ToString.ToUpper(Cl).Replace("'", "''") & "'").AppendLine()
                        str.Append("GO").AppendLine()
                    Next
                    ' Each column is listed as table.column, which is the form sp_RENAME expects
                    ' when renaming a column.
                    dtColumn = cmdDataTable("select t.name+'.'+c.name as TNAME,c.NAME from sys.all_columns c,sys.all_objects t WHERE t.object_id=c.object_id and t.type='U'")
                    For ii = 0 To dtColumn.Rows.Count - 1
                        ' Columns named DOCUMENTEXTENSION or DOCGUID (compared in upper case) keep
                        ' their current case. Every other column is renamed to upper case, for
                        ' example 'usermaster.userid' to 'USERID'.
                        If dtColumn.Rows(ii).Item("NAME").ToString.ToUpper(Cl) <> "DOCUMENTEXTENSION" Then
                            If dtColumn.Rows(ii).Item("NAME").ToString.ToUpper(Cl) = "DOCGUID" Then
                                Continue For
                            End If
                            str.Append("sp_RENAME '" & dtColumn.Rows(ii).Item("TNAME").ToString.Replace("'", "''") & "', '" & dtColumn.Rows(ii).Item("NAME").ToString.ToUpper(Cl).Replace("'", "''") & "', 'COLUMN'").AppendLine()
                            str.Append("GO").AppendLine()
                        End If
                    Next
                Case ObjType.DropProcedure
                    ' Lists only non-system stored procedures (type P with is_ms_shipped = 0).
                    dt = cmdDataTable("select NAME from sys.all_objects where type='P' and is_ms_shipped=0")
                    For ii = 0 To dt.Rows.Count - 1
                        ' A ] inside a name is doubled so the name stays a valid bracketed
                        ' identifier.
                        str.Append("DROP PROCEDURE [" & dt.Rows(ii).Item("NAME").ToString.Replace("]", "]]") & "]").AppendLine()
                        str.Append("GO").AppendLine()
                    Next
                Case ObjType.DropFunction
                    ' Covers scalar (FN), table-valued (TF) and inline table-valued (IF) functions
                    ' that are not system objects.
                    dt = cmdDataTable("select NAME from sys.all_objects where type IN('FN','TF','IF') " & _
                                      "AND   is_ms_shipped=0")
                    For ii = 0 To dt.Rows.Count - 1
                        str.Append("DROP FUNCTION [" & dt.Rows(ii).Item("NAME").ToString.Replace("]", "]]") & "]").AppendLine()
                        str.Append("GO").AppendLine()
                    Next
            End Select
            ' The text is only built here. Running it is the caller's job, through SMO, which
            ' handles the GO separators.
            Return str.ToString
        Catch ex As Exception
            WriteLogServer("Error in DBUppercase" & vbNewLine & ex.ToString)
            Return ""
        End Try
    End Function
#End Region

#Region "function to update the Database to the latest build"
    ''' <summary>
    ''' Runs one build's schema change on the caller's open SMO transaction. It drops every user
    ''' procedure, then every user function, runs SQL&lt;ver&gt;.sql, creates functions from
    ''' DVSBFUN&lt;ver&gt;.sql, then procedures from DVSBPROC&lt;ver&gt;.sql. Every script has the
    ''' whole word DVSB replaced by DBName. It commits only when all steps succeed. On the first
    ''' failure it returns False and leaves the rollback to the caller.
    ''' </summary>
    Public Function UpdateScript(ByVal ver As String, ByRef sqlServer As Microsoft.SqlServer.Management.Smo.Server) As Boolean
        Try
            Dim sr As StreamReader
            Dim strScr As String
            Try
                ' Procedures are dropped before functions, so no remaining procedure still depends
                ' on a function when the functions go.
                strScr = CreateScript(ObjType.DropProcedure)
                If strScr = "" Then
                    WriteLogServer("Drop Procedures failed")
                    WriteLogServer("Update script failed")
                    Return False
                End If
                ' Text from CreateScript contains GO lines, which SMO's ExecuteNonQuery runs as
                ' separate batches.
                sqlServer.ConnectionContext.ExecuteNonQuery(strScr)
                WriteLogServer("Procedures dropped successfully")

                strScr = CreateScript(ObjType.DropFunction)
                If strScr = "" Then
                    WriteLogServer("Drop Functions failed")
                    WriteLogServer("Update script failed")
                    Return False
                End If
                sqlServer.ConnectionContext.ExecuteNonQuery(strScr)
                WriteLogServer("Functions dropped successfully")
            Catch ex As Exception
                WriteLogServer("Error in droping procedure and function" & vbCr & ex.ToString)
                WriteLogServer("Update script failed")
                Return False
            End Try
            WriteLogServer("Start reading Database script v" & ver)
            Try
                ' A missing SQL<ver>.sql resource gives a Nothing stream, and the StreamReader
                ' constructor throws. That is logged, and the function returns False.
                sr = New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(mainMod), "SQL" & ver & ".sql"), System.Text.Encoding.Default, True)
                strScr = sr.ReadToEnd
                sr.Close()
                ' The whole-word replacement leaves longer names such as DVSBPROC untouched while
                ' turning a bare DVSB into the configured database name.
                strScr = Regex.Replace(strScr, "\bDVSB\b", DBName)
            Catch ex As Exception
                WriteLogServer("Error in reading Database script v" & ver & vbCr & vbLf & ex.ToString)
                WriteLogServer("Update script failed")
                Return False
            End Try

            WriteLogServer("Database script read successfully")
            Try
                WriteLogServer("Start executing Database script v" & ver)
                sqlServer.ConnectionContext.ExecuteNonQuery(strScr)
                WriteLogServer("Database script executed successfully")
            Catch ex As Exception
                WriteLogServer("Error in executing Database script v" & ver & vbCr & vbLf & ex.ToString)
                WriteLogServer("Update script failed")
                Return False
            End Try

            Try
                WriteLogServer("Functions creation started")
                ' The function and procedure scripts are read with StreamReader's default UTF-8
                ' detection, unlike the build script, which uses the system ANSI code page.
                sr = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "DVSBFUN" & ver & ".sql"))
                strScr = sr.ReadToEnd
                sr.Close()
                sr.Dispose()
                strScr = Regex.Replace(strScr, "\bDVSB\b", DBName)
                sqlServer.ConnectionContext.ExecuteNonQuery(strScr)
                WriteLogServer("Functions created successfully")

                WriteLogServer("Procedures creation started")
                sr = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "DVSBPROC" & ver & ".sql"))
                strScr = sr.ReadToEnd
                sr.Close()
                sr.Dispose()
                strScr = Regex.Replace(strScr, "\bDVSB\b", DBName)
                sqlServer.ConnectionContext.ExecuteNonQuery(strScr)
                WriteLogServer("Procedures created successfully")
            Catch ex As Exception
                WriteLogServer("Error in dropping Procedures/Functions" & vbCr & ex.ToString)
                Return False
            End Try

            ' The commit happens here, inside UpdateScript. Callers must begin the transaction
            ' before the call and must not commit it again after a True result.
            sqlServer.ConnectionContext.CommitTransaction()
            WriteLogServer("Commit Transaction")
            WriteLogServer("Update script ran successfully")
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
            WriteLogServer("Update script failed")
            Return False
        End Try
    End Function
#End Region
#End Region

End Module
