' Holds process-wide state and helpers shared by the client, server and OCR sides: edition and NFR
' flags that choose display titles and feature switches, three size-capped text logs, a cursor
' save/restore pair, an extension list, string and date helpers, password-based Rijndael
' encryption, and an XML-file queue of read-only files to delete. The title properties read
' blnEnterpriseEdition and blnNFR on every access, while the five Show switches only change
' through their setters or setEnterpriseSB. AddRODeleteXML appends paths to a queue file in the
' roaming application-data folder, and CleanReadOnlyFiles later drains that same file. Most
' helpers catch their own exceptions, log them, and show a message box only when show_error is
' set, so failures reach callers as default return values.
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml

Public Module ModMain


    ''' <summary>
    ''' When True, caught exceptions are also shown in a message box as well as being logged; with
    ''' the default False, failures stay invisible to the user.
    ''' </summary>
    Public show_error As Boolean = False






    ''' <summary>
    ''' Feature switches ShowRetetion through ShowAuditRemarks are plain get/set wrappers;
    ''' setEnterpriseSB assigns all five one value, but each can also be changed alone afterwards.
    ''' </summary>
    Public Property ShowRetetion() As Boolean
        Get
            Return _ShowRetetion
        End Get
        Set(ByVal value As Boolean)
            _ShowRetetion = value
        End Set
    End Property
    ''' <summary>
    ''' The initializer copies blnEnterpriseEdition once at module start-up, when it is still False,
    ''' so every switch begins False until setEnterpriseSB runs; later direct changes to
    ''' blnEnterpriseEdition are not reflected here.
    ''' </summary>
    Private _ShowRetetion As Boolean = blnEnterpriseEdition

    Public Property ShowShareLink() As Boolean
        Get
            Return _ShowShareLink
        End Get
        Set(ByVal value As Boolean)
            _ShowShareLink = value
        End Set
    End Property
    Private _ShowShareLink As Boolean = blnEnterpriseEdition

    Public Property ShowExport() As Boolean
        Get
            Return _ShowExport
        End Get
        Set(ByVal value As Boolean)
            _ShowExport = value
        End Set
    End Property
    Private _ShowExport As Boolean = blnEnterpriseEdition

    Public Property ShowReport() As Boolean
        Get
            Return _ShowReport
        End Get
        Set(ByVal value As Boolean)
            _ShowReport = value
        End Set
    End Property
    Private _ShowReport As Boolean = blnEnterpriseEdition

    Public Property ShowAuditRemarks() As Boolean
        Get
            Return _ShowAuditRemarks
        End Get
        Set(ByVal value As Boolean)
            _ShowAuditRemarks = value
        End Set
    End Property
    Private _ShowAuditRemarks As Boolean = blnEnterpriseEdition

    ''' <summary>
    ''' Titles come in families of four: small business or enterprise, each in a normal and a NOT
    ''' FOR SALE form. The resource parts are read once when the module is initialised, so a later
    ''' UI culture change does not alter them.
    ''' </summary>
    Private _strDVTitleClient As String = "Melranex SB " & My.Resources.Client
    Private _strDVTitleClient_NFR As String = "Melranex SB " & My.Resources.Client & " – NOT FOR SALE"

    Private _strdvTitleClientEnt As String = "Melranex Ent. " & My.Resources.Client
    Private _strDVTitleClientEnt_NFR As String = "Melranex Ent. " & My.Resources.Client & " – NOT FOR SALE"

    Private _strDVTitleLongClient As String = "Melranex Small Business " & My.Resources.Client
    Private _strDVTitleLongClient_NFR As String = "Melranex Small Business " & My.Resources.Client & ": RESELLER COPY – NOT FOR SALE"

    Private _strDVTitleLongClientEnt As String = "Melranex Enterprise " & My.Resources.Client
    Private _strDVTitleLongClientEnt_NFR As String = "Melranex Enterprise " & My.Resources.Client & ": RESELLER COPY – NOT FOR SALE"

    Private _strDVTitleServer As String = "Melranex SB"
    Private _strDVTitleServer_NFR As String = "Melranex SB: RESELLER COPY – NOT FOR SALE"
    Private _strDVTitleServerEnt As String = "Melranex Ent."
    Private _strDVTitleServerEnt_NFR As String = "Melranex Ent.: RESELLER COPY – NOT FOR SALE"

    Private _strDVTitleLongServer As String = "Melranex Small Business - " & My.Resources.Server_Manager
    Private _strDVTitleLongServer_NFR As String = "Melranex Small Business - " & My.Resources.Server_Manager & ": RESELLER COPY – NOT FOR SALE"

    Private _strDVTitleLongServerEnt As String = "Melranex Enterprise - " & My.Resources.Server_Manager
    Private _strDVTitleLongServerEnt_NFR As String = "Melranex Enterprise - " & My.Resources.Server_Manager & ": RESELLER COPY – NOT FOR SALE"

    Private _strDVCommonTitle As String = "Melranex SB"
    Private _strDVCommonTitle_NFR As String = "Melranex SB – NOT FOR SALE"

    Private _strDVCommonTitleEnt As String = "Melranex Ent."
    Private _strDVCommonTitleEnt_NFR As String = "Melranex Ent. – NOT FOR SALE"

    Private _strDVTitleRetnetion As String = "Melranex " & My.Resources.Rentention
    Private _strDVTitleRetnetion_NFR As String = "Melranex " & My.Resources.Rentention & " – NOT FOR SALE"

    Public strDVTitleWeb As String = "Melranex Web"
    Public Const PipeName As String = "MELRANEX_PIPE"

    ''' <summary>
    ''' Read on every title property access, so changing it switches the titles at once.
    ''' </summary>
    Private blnNFR As Boolean = False

    ''' <summary>
    ''' Untyped property: the assigned value is converted to Boolean when stored in blnNFR.
    ''' </summary>
    Public Property NFR()
        Get
            Return blnNFR
        End Get
        Set(ByVal value)
            blnNFR = value
        End Set
    End Property

    ''' <summary>
    ''' The only title whose choice ignores the edition; it depends on blnNFR alone.
    ''' </summary>
    Public ReadOnly Property strDVTitleRetnetion()
        Get
            If (blnNFR) Then
                Return _strDVTitleRetnetion_NFR
            Else
                Return _strDVTitleRetnetion
            End If
        End Get
    End Property

    ''' <summary>
    ''' Two-step choice used by all the title properties below: blnNFR picks the NOT FOR SALE or
    ''' normal pair, then IIf picks the edition. For example, NFR True with blnEnterpriseEdition
    ''' False returns the small-business NOT FOR SALE string. The result is typed Object because the
    ''' property declares no type.
    ''' </summary>
    Public ReadOnly Property strDVCommonTitle()
        Get
            If (blnNFR) Then
                Return IIf(blnEnterpriseEdition, _strDVCommonTitleEnt_NFR, _strDVCommonTitle_NFR)
            Else
                Return IIf(blnEnterpriseEdition, _strDVCommonTitleEnt, _strDVCommonTitle)
            End If
        End Get
    End Property

    Public ReadOnly Property strDVTitleClient()
        Get
            If (blnNFR) Then
                Return IIf(blnEnterpriseEdition, _strDVTitleClientEnt_NFR, _strDVTitleClient_NFR)
            Else
                Return IIf(blnEnterpriseEdition, _strdvTitleClientEnt, _strDVTitleClient)
            End If
        End Get
    End Property

    Public ReadOnly Property strDVTitleLongClient()
        Get
            If (blnNFR) Then
                Return IIf(blnEnterpriseEdition, _strDVTitleLongClientEnt_NFR, _strDVTitleLongClient_NFR)
            Else
                Return IIf(blnEnterpriseEdition, _strDVTitleLongClientEnt, _strDVTitleLongClient)
            End If
        End Get
    End Property

    Public ReadOnly Property strDVTitleServer()
        Get
            If (blnNFR) Then
                Return IIf(blnEnterpriseEdition, _strDVTitleServerEnt_NFR, _strDVTitleServer_NFR)
            Else
                Return IIf(blnEnterpriseEdition, _strDVTitleServerEnt, _strDVTitleServer)
            End If
        End Get
    End Property


    Public ReadOnly Property strDVTitleLongServer()
        Get
            If (blnNFR) Then
                Return IIf(blnEnterpriseEdition, _strDVTitleLongServerEnt_NFR, _strDVTitleLongServer_NFR)
            Else
                Return IIf(blnEnterpriseEdition, _strDVTitleLongServerEnt, _strDVTitleLongServer)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Appends one entry, made of a blank line, a bracketed timestamp line and then the text, to
    ''' the per-user client log in the roaming application-data folder. When the file is missing, or
    ''' longer than 512 * 1024 = 524288 bytes, it is deleted and started again with a header line
    ''' that carries the version read from the current user's registry key. This keeps the log at
    ''' roughly half a megabyte.
    ''' </summary>
    Public Sub WriteLog(ByVal action As String)
        Dim log As StreamWriter
        Try
            ' The Melranex folder must already exist. Otherwise CreateText throws and the entry is
            ' dropped silently, as it is when the version registry value is missing. Logging never
            ' throws to the caller.
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVClient_Log.log") Then
                log = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVClient_Log.log")
                log.WriteLine("[" & Now & "]  Software version " & Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("version").ToString & "-----")
            Else
                ' The size is checked before this call's entry is written, so the file can pass
                ' the limit by one entry before the next call resets it.
                If FileLen(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVClient_Log.log") > 512 * 1024 Then
                    File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVClient_Log.log")
                    log = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVClient_Log.log")
                    log.WriteLine("[" & Now & "]  Software version " & Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB").GetValue("version").ToString & "-----")
                Else
                    log = File.AppendText(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVClient_Log.log")
                End If
            End If
            log.WriteLine(" ")
            log.WriteLine("[" & Now & "] ")
            log.WriteLine(action)
            log.Close()
        Catch ex As Exception
            ' If the registry read throws after CreateText, the new file is closed here without a
            ' header line, and later calls just append to it.
            If Not log Is Nothing Then
                log.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same rotation and entry format as WriteLog, but the file sits in the machine-wide
    ''' common application-data folder and the header version comes from the local-machine server
    ''' key, so all users of the machine share one log. The encryption, extension and file-name
    ''' helpers report their errors here.
    ''' </summary>
    Public Sub WriteLogServer(ByVal action As String)
        Dim log As StreamWriter
        Dim fi As System.IO.FileInfo
        Try
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log") Then
                log = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log")
                log.WriteLine("[" & Now & "]  Software version " & Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version").ToString & "-----")
            Else
                fi = New IO.FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log")
                If fi.Length > 512 * 1024 Then
                    File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log")
                    log = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log")
                    log.WriteLine("[" & Now & "]  Software version " & Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version").ToString & "-----")
                Else
                    log = File.AppendText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVServer_Log.log")
                End If
            End If
            log.WriteLine(" ")
            log.WriteLine("[" & Now & "] ")
            log.WriteLine(action)
            log.Close()
        Catch ex As Exception
            If Not log Is Nothing Then
                log.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A third copy of the rotating log, used for OCR messages. It uses the same folder and version
    ''' key as WriteLogServer; only the file name differs.
    ''' </summary>
    Public Sub WriteLogOCR(ByVal action As String)
        Dim log As StreamWriter
        Dim fi As System.IO.FileInfo
        Try
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVOCR_Log.log") Then
                log = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVOCR_Log.log")
                log.WriteLine("[" & Now & "]  Software version " & Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version").ToString & "-----")
            Else
                fi = New IO.FileInfo(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVOCR_Log.log")
                If fi.Length > 512 * 1024 Then
                    File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVOCR_Log.log")
                    log = File.CreateText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVOCR_Log.log")
                    log.WriteLine("[" & Now & "]  Software version " & Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("version").ToString & "-----")
                Else
                    log = File.AppendText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Melranex\DVOCR_Log.log")
                End If
            End If
            log.WriteLine(" ")
            log.WriteLine("[" & Now & "] ")
            log.WriteLine(action)
            log.Close()

        Catch ex As Exception
            If Not log Is Nothing Then
                log.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saved by WaitCursor and put back by DefaultCursorSB. The calls must alternate: a second
    ''' WaitCursor before the restore saves the wait cursor itself, and the restore then leaves the
    ''' wait cursor showing.
    ''' </summary>
    Dim curCursor As System.Windows.Forms.Cursor

    ''' <summary>
    ''' Call before a long operation on the UI thread, and follow it with DefaultCursorSB.
    ''' </summary>
    Public Sub WaitCursor()
        Try
            curCursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub DefaultCursorSB()
        Try
            System.Windows.Forms.Cursor.Current = curCursor
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Holds upper-case extensions without the dot. It stays empty until the fill method below
    ''' runs, and until then every extension check returns False.
    ''' </summary>
    Private arrExtension As ArrayList = New ArrayList
    ''' <summary>
    ''' A fixed culture keeps upper-casing independent of the user's locale; under Turkish casing,
    ''' for example, "tif" would not become "TIF" and would miss its entry.
    ''' </summary>
    Public Cl As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US", True)

    ''' <summary>
    ''' Removes every dot, not only a leading one, then upper-cases with Cl, so ".jpeg" becomes
    ''' "JPEG" and matches. A Nothing argument throws inside the Try, which logs to the server log
    ''' and returns False.
    ''' </summary>
    Public Function CanOpenbyGDPictureViewer(ByVal Extn As String) As Boolean
        Try
            Extn = Extn.Replace(".", "")
            If arrExtension.Contains(Extn.ToUpper(Cl)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the list before adding, so repeated calls do not keep growing it.
    ''' </summary>
    Public Sub FillGDPictureSupoortedExtensions()
        Try
            arrExtension.Clear()
            Dim strarr() As String = {"TIFF", "TIF", "PDF", "GIF", "JPG", "JPEG", "JPE", "PNG", "WMF", "BMP", "WBMP", "ICO", "CUR", "JBG", "DDS", "KOA", "PCX", "PNM", "HDR", "JNG", "EXR", "DDS", "PPM", "SGI", "PBM", "PGM", "PFM", "XBM", "XPM", "IFF"}
            arrExtension.AddRange(strarr)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Used for checking any reserved characters  before uploading file
    ''' </summary>
    Public Function Checkstring(ByRef StrValue As String, ByVal Pattern As String) As Boolean
        ' Returns True when StrValue breaks a rule: it shares ']' or '+' with Pattern, starts or
        ' ends with '.', or contains any character of Pattern. ']' and '+' are tested with InStr
        ' first because both are stripped before Pattern goes inside a regex character class,
        ' where ']' would end the class early. Example: StrValue "a*b" with Pattern "*?" builds
        ' "([*?])", which matches, so the result is True. An exception returns False.
        Try
            'this condition will be made in server end
            If (InStr(StrValue, "]") > 0) And (InStr(Pattern, "]") > 0) Or (InStr(StrValue, "+") > 0 And InStr(Pattern, "+") > 0) Then
                Return True
            End If
            ' A leading or trailing dot returns True whatever Pattern holds, so ".cfg" is rejected
            ' even with an empty pattern.
            If StrValue.StartsWith(".") Or StrValue.EndsWith(".") Then
                Return True 'sting not allowed to start or end with "."
            End If

            Pattern = Pattern.Replace("]", "") ' removed reserved character
            ' Doubled so that a backslash in Pattern becomes a literal class member instead of
            ' starting an escape such as \d.
            Pattern = Pattern.Replace("\", "\\")
            Pattern = Pattern.Replace(")", "))")
            Pattern = Pattern.Replace("(", "((")
            Pattern = Pattern.Replace("{", "{{")
            Pattern = Pattern.Replace("}", "}}")
            Pattern = Pattern.Replace("^", "^^")
            Pattern = Pattern.Replace("+", "") ' removed reserved character

            Pattern = Pattern.Replace("""", """""")

            ' A single capturing group around one character class, so one occurrence of any listed
            ' character anywhere in StrValue counts as a match.
            Pattern = "([" & Pattern & "])"
            If System.Text.RegularExpressions.Regex.Match(StrValue, Pattern).Success Then
                Checkstring = True
            Else
                Checkstring = False
            End If
            ' Because StrValue is ByRef, this rewrites the caller's variable, turning codes 0 to
            ' 31, 127 and 160 into spaces. The early returns above skip this step, so the caller's
            ' string is cleaned only when the ']'/'+' and dot tests pass.
            If StrValue <> "" Then
                For r As Integer = 0 To 31  ' remove non-printable characters
                    StrValue = StrValue.Replace(Chr(r), " ")
                Next
                StrValue = StrValue.Replace(Chr(127), " ") ' delete character
                StrValue = StrValue.Replace(Chr(160), " ") ' non-breaking space
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Applies the same replacement as the tail of Checkstring, but to a copy, and then trims it.
    ''' Nothing and "" both compare equal to "" in Visual Basic and return "". Example: "a", a tab,
    ''' "b" and a trailing space come back as "a b".
    ''' </summary>
    Public Function RemoveUnreadablechrs(ByVal str As String) As String
        Try
            If str <> "" Then
                For r As Integer = 0 To 31  ' remove non-printable characters
                    str = str.Replace(Chr(r), " ")
                Next
                str = str.Replace(Chr(127), " ") ' delete character
                str = str.Replace(Chr(160), " ") ' non-breaking space
                Return str.Trim
            Else
                Return ""
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Return str
        End Try
    End Function

    ''' <summary>
    ''' This function fetch the xml node name and return it as string
    ''' </summary>
    ''' <param name="strTagValue">Passes the node value to check and retrun name</param>
    Public Function FindXMlText(ByVal strTagValue As String) As String
        ' Reverse lookup that reloads the status file from disk on each call and returns the
        ' element name of the first direct child of the root whose whole InnerText equals
        ' strTagValue. No match, a missing file and malformed XML all return Nothing, the last two
        ' after logging, so Nothing does not tell these cases apart.
        Try
            Dim docXML As New XmlDataDocument
            docXML.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\COStatusSB.xml")
            Dim root As XmlNode = docXML.DocumentElement
            Dim nl As XmlNodeList = root.ChildNodes
            For Each node As XmlNode In nl
                If node.InnerText = strTagValue Then
                    Return node.Name
                End If
            Next
            docXML = Nothing
            Return Nothing
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Performs the same lookup as FindXMlText against a separate status file; the two files are
    ''' read independently on every call.
    ''' </summary>
    Public Function FindViewFileXmlValue(ByVal strTagValue As String) As String
        Try
            Dim docXML As New XmlDataDocument
            docXML.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\ViewStatusSB.xml")
            Dim root As XmlNode = docXML.DocumentElement
            Dim nl As XmlNodeList = root.ChildNodes
            For Each node As XmlNode In nl
                If node.InnerText = strTagValue Then
                    Return node.Name
                End If
            Next
            docXML = Nothing
            Return Nothing
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' This Function formats the date for any issues that comes up when converting date from one culture to another
    ''' </summary>
    Public Function String_to_Date(ByVal dt As Date) As String
        ' Builds month/day/year from the numeric parts, so the text is the same under any culture
        ' and has no padding: month 3 and day 7 give "3/7/" followed by the year. A Date of
        ' Nothing is Date.MinValue, which returns ""; formatdate reads this format back.
        Try
            If dt = Nothing Then
                Return ""
            End If
            Dim Month As String = dt.Month
            Dim Day As String = dt.Day
            Dim Year As String = dt.Year
            Return Month & "/" & Day & "/" & Year
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of String_to_Date: splits on '/' and takes month, day and year in that order. Input
    ''' with fewer than three parts, non-numeric parts or an impossible date such as month 13
    ''' throws, is logged, and falls through to the default Date. That means "" from String_to_Date
    ''' comes back as Date.MinValue.
    ''' </summary>
    Public Function formatdate(ByVal strtemp As String) As Date
        Try
            Dim Month As String
            Dim Day As String
            Dim arr As String()
            Dim Year As String
            arr = strtemp.Split("/")
            Month = arr(0)
            Day = arr(1)
            Year = arr(2)
            ' The constructor order is year, month, day, while the text order is month, day, year;
            ' each string part is converted to Integer here.
            Dim dt As New Date(Year, Month, Day)
            With dt
                Return .Date
            End With
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Derives a key from passPhrase and the ASCII salt with PasswordDeriveBytes, using the given
    ''' hash and iteration count. It then encrypts the UTF-8 bytes with Rijndael in CBC mode and
    ''' returns Base64. keySize is in bits and must be a size Rijndael accepts, so 192 gives ES = 24
    ''' key bytes. The IV string's ASCII bytes must match the block size, which is 16 bytes for the
    ''' default 128-bit block. Any failure is logged to the server log and returns Nothing.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Dim ES As Integer
        Try
            Dim initVectorBytes As Byte()
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()
            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)
            Dim plainTextBytes As Byte()
            plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText)
            Dim derivedPassword As System.Security.Cryptography.PasswordDeriveBytes
            derivedPassword = New System.Security.Cryptography.PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            ES = CType((keySize / 8), Integer)
            Dim KeyBytes As Byte()
            KeyBytes = derivedPassword.GetBytes(ES)

            Dim symmetricKey As New System.Security.Cryptography.RijndaelManaged
            symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC
            Dim encryptor As System.Security.Cryptography.ICryptoTransform
            encryptor = symmetricKey.CreateEncryptor(KeyBytes, initVectorBytes)
            Dim memoryStream As New System.IO.MemoryStream
            Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, encryptor, System.Security.Cryptography.CryptoStreamMode.Write)
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
            ' Writes the padded last block; reading memoryStream before this would lose the end of
            ' the ciphertext.
            cryptoStream.FlushFinalBlock()
            Dim CipherTextBytes As Byte()
            CipherTextBytes = memoryStream.ToArray()
            memoryStream.Close()
            cryptoStream.Close()
            Dim CipherText As String
            CipherText = Convert.ToBase64String(CipherTextBytes)
            Return CipherText
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Mirror of Encrypt: every argument except the text must equal the ones used to encrypt,
    ''' because the key is derived again from passPhrase, salt, hash name, iterations and keySize.
    ''' Bad Base64, a wrong key or a padding error is logged to the server log and returns Nothing.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            Dim initVectorBytes As Byte()
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte()
            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)
            Dim CipherTextBytes As Byte()
            CipherTextBytes = Convert.FromBase64String(cipherText)
            Dim derivedPassword As System.Security.Cryptography.PasswordDeriveBytes
            derivedPassword = New System.Security.Cryptography.PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            Dim ES As Integer
            ES = CType((keySize / 8), Integer)
            Dim KeyBytes As Byte()
            KeyBytes = derivedPassword.GetBytes(ES)
            Dim symmetricKey As System.Security.Cryptography.RijndaelManaged
            symmetricKey = New System.Security.Cryptography.RijndaelManaged
            symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC
            Dim decryptor As System.Security.Cryptography.ICryptoTransform
            decryptor = symmetricKey.CreateDecryptor(KeyBytes, initVectorBytes)
            Dim memoryStream As System.IO.MemoryStream
            memoryStream = New System.IO.MemoryStream(CipherTextBytes)
            Dim cryptoStream As System.Security.Cryptography.CryptoStream
            cryptoStream = New System.Security.Cryptography.CryptoStream(memoryStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)
            Dim PlainTextBytes As Byte()
            ' ReDim takes an upper bound, so the buffer holds CipherTextBytes.Length + 1 bytes.
            ' Once padding is removed, the plaintext is never longer than the ciphertext, so it
            ' fits.
            ReDim PlainTextBytes(CipherTextBytes.Length)
            Dim decryptedByteCount As Integer
            decryptedByteCount = cryptoStream.Read(PlainTextBytes, 0, PlainTextBytes.Length)
            memoryStream.Close()
            cryptoStream.Close()
            Dim PlainText As String
            ' Decodes only the first decryptedByteCount bytes, leaving out the unused end of the
            ' oversized buffer.
            PlainText = System.Text.Encoding.UTF8.GetString(PlainTextBytes, 0, decryptedByteCount)
            Return PlainText
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Treats the machine as 64-bit when the ProgramFiles(x86) environment variable is defined,
    ''' which Windows sets on 64-bit systems. The result describes the OS, not whether the current
    ''' process runs as 32-bit or 64-bit.
    ''' </summary>
    Public Function is64Bit() As Boolean
        Dim blnIs64Bit As Boolean = False
        Try
            If (Environment.GetEnvironmentVariable("ProgramFiles(x86)") IsNot Nothing OrElse Environment.GetEnvironmentVariable("ProgramFiles(x86)") <> "") Then
                blnIs64Bit = True
            End If
            Return blnIs64Bit
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' The edition flag that every title property reads on each access. Set it through
    ''' setEnterpriseSB so the five feature switches follow it.
    ''' </summary>
    Public blnEnterpriseEdition As Boolean = False


    ''' <summary>
    ''' Sets the edition and all five feature switches to one value in a single step. Call it before
    ''' building UI that reads the switches, because they start False whatever the edition.
    ''' </summary>
    Public Sub setEnterpriseSB(ByVal enterpriseVersion As Boolean)
        Try
            blnEnterpriseEdition = enterpriseVersion
            ShowRetetion = enterpriseVersion
            ShowShareLink = enterpriseVersion
            ShowExport = enterpriseVersion
            ShowReport = enterpriseVersion
            ShowAuditRemarks = enterpriseVersion
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This Function checks whether given filename already exists or not 
    ''' if exists increments the file name by 1
    ''' </summary>
    Public Function chkFileExists(ByVal str As String) As String
        ' Returns str unchanged when no file exists there. Otherwise it adds "-N" to the base name
        ' until it finds a free name. Examples: for an existing "dir\report.txt" it tries
        ' "report-1.txt", then "report-2.txt" and so on. An existing "report-1.txt" gives
        ' "report-1-1.txt", because the suffix is added to the whole base name rather than
        ' replacing the old one.
        Try
            Dim i As Integer
            Dim filename As String
            Dim s1 As String = IO.Path.GetFileNameWithoutExtension(str)
            Dim newpath As String = str
            If s1 = "" Then
                i = 1
            Else
                ' N starts at the trailing digit of the base name when it ends in one, otherwise
                ' at 1. Only the last character is looked at, so "page12" starts at 2, not 12, and
                ' "scan5.pdf" tries "scan5-5.pdf" first.
                i = IIf(IsNumeric(s1.Substring(s1.Length - 1)), s1.Substring(s1.Length - 1), 1)
            End If
            While (IO.File.Exists(newpath))            'format the file name and check whether same name file exists if so repeat the loop
                filename = s1 & "-" & i
                newpath = String.Format("{0}\{1}{2}", IO.Path.GetDirectoryName(str), filename, IO.Path.GetExtension(str))
                i += 1
            End While
            Return newpath
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' True only when the current user's LIn registry value equals "True" and at least one process
    ''' named dvClient is running. If the registry key is missing, OpenSubKey returns Nothing,
    ''' GetValue throws, and the error is logged; the function then falls through and returns False.
    ''' </summary>
    Public Function Check_MelraNexRunning() As Boolean
        Try
            Dim processes() As Process = System.Diagnostics.Process.GetProcessesByName("dvClient")
            ' GetValue returns an Object that is compared as a string here; a missing value is
            ' Nothing, which does not equal "True".
            If ((Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False).GetValue("LIn") = "True") AndAlso (processes.Length > 0)) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Creates or overwrites XmlFilePath with only an XML declaration and an empty root element
    ''' named XmlRootTagName, which is the starting file AddRODeleteXML needs before it can append
    ''' children. An invalid tag name or an unwritable path is logged and not rethrown.
    ''' </summary>
    Public Sub xmlWriteFirst(ByVal XmlRootTagName As String, ByVal XmlFilePath As String)
        Dim tWriter As XmlTextWriter = Nothing
        Try
            'Create an XmlTextWriter using a FileStream. 
            tWriter = New XmlTextWriter(XmlFilePath, Nothing)
            'Write the XML declaration.
            tWriter.WriteStartDocument()
            'Write a root node.
            tWriter.WriteStartElement(XmlRootTagName)
            'End Root node
            tWriter.WriteEndElement()
            'End tag for xml
            tWriter.WriteEndDocument()
            tWriter.Close()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Replaced by a new document on every AddRODeleteXML call, so it only holds the copy of the
    ''' queue file loaded most recently.
    ''' </summary>
    Public RODeleteXml As XmlDocument

    ''' <summary>
    ''' Queues a path for later deletion by CleanReadOnlyFiles. Any load failure, including a
    ''' missing file, runs CreateCheckOutXml and then loads again. CreateCheckOutXml only creates a
    ''' file that is absent, so an existing but malformed file makes the second load throw as well,
    ''' and the path is only logged.
    ''' </summary>
    Public Sub AddRODeleteXML(ByVal strTagValue As String)
        Try
            Dim xnew As XmlElement
            Dim xmlFilePath As XmlNode
            RODeleteXml = New XmlDocument
            Try
                RODeleteXml.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.XML")
            Catch
                CreateCheckOutXml()
                RODeleteXml.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.XML")
            End Try
            xmlFilePath = RODeleteXml.DocumentElement
            ' XML element names cannot start with a digit, and a GUID string may, so the letter
            ' prefix keeps the name valid; the GUID makes each entry's name unique.
            xnew = RODeleteXml.CreateElement("DV" & Guid.NewGuid.ToString)
            xnew.InnerText = strTagValue
            xmlFilePath.AppendChild(xnew)
            ' Saved at once, so the queued path survives a restart before CleanReadOnlyFiles runs.
            RODeleteXml.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.XML")
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the starting queue file only when it is absent, creating the application-data
    ''' subfolder first if needed.
    ''' </summary>
    Public Sub CreateCheckOutXml()
        Try
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.XML") Then
                If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex") Then Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\MELRANEX")
                xmlWriteFirst("RODeleteSB", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.XML")
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then System.Windows.Forms.MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Drains the delete queue: for each listed path it clears the read-only attribute and deletes
    ''' the file. Entries whose file is already gone are dropped, and the shorter list is saved.
    ''' Entries whose file exists but has other attributes stay queued for a later run.
    ''' </summary>
    Public Sub CleanReadOnlyFiles()
        Try
            If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.XML") Then
                Dim xmlFilePath As XmlNode
                Dim FilePath As String
                Dim xmlRODelete As New XmlDocument
                xmlRODelete.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.xml")
                xmlFilePath = xmlRODelete.DocumentElement
                Dim fAttributes As System.IO.FileAttributes
                ' Walks backwards so that RemoveChild at index j does not shift the entries not
                ' yet visited.
                For j As Int16 = xmlFilePath.ChildNodes.Count - 1 To 0 Step -1
                    FilePath = CStr(xmlFilePath.ChildNodes(j).InnerText)
                    Try
                        If IO.File.Exists(FilePath) Then
                            fAttributes = IO.File.GetAttributes(FilePath)
                            ' This is exact equality, not a bit test. Only files whose attributes
                            ' are ReadOnly alone, or ReadOnly plus Archive, qualify, so a
                            ' read-only file that is also hidden stays on the list.
                            If ((fAttributes = IO.FileAttributes.ReadOnly) OrElse (fAttributes = (IO.FileAttributes.ReadOnly Or IO.FileAttributes.Archive))) Then
                                ' Cleared first because deleting a read-only file fails.
                                IO.File.SetAttributes(FilePath, FileAttributes.Normal)
                                My.Computer.FileSystem.DeleteFile(FilePath)
                                ' Lets the UI handle pending messages between deletions when the
                                ' list is long.
                                System.Windows.Forms.Application.DoEvents()
                                xmlFilePath.RemoveChild(xmlFilePath.ChildNodes(j))
                            End If
                        Else
                            xmlFilePath.RemoveChild(xmlFilePath.ChildNodes(j))
                        End If
                    Catch ex As Exception
                        ' A failure on one entry is logged and that entry is kept, so the loop
                        ' carries on and the next run tries it again.
                        WriteLog(ex.ToString)
                    End Try
                Next
                xmlRODelete.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\RODeleteSB.xml")
                xmlRODelete = Nothing
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    Public Const strProfile_Sep = "♠" ' it is used as a delimiter for strong combinations

    ''' <summary>
    ''' Decrypts a password kept in the registry (DBpwd, DVSBSa) with the key set the other parts
    ''' use for those values.
    ''' </summary>
    Public Function DecryptString(ByVal cipherText As String) As String
        ' Fixed key settings shared with the side that encrypts these values. A 192-bit keySize
        ' makes Decrypt derive 24 key bytes. Returns Nothing for text that was not produced with
        ' these settings.
        Return Decrypt(cipherText, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
    End Function

    ''' <summary>
    ''' Returns the connection string text, not the builder. Setting values through the builder
    ''' quotes any value that contains a delimiter such as ';', so a password keeps to one keyword
    ''' value.
    ''' </summary>
    Public Function GetSQLConnectionStringBuilder(ByVal instance As String, ByVal userId As String, ByVal password As String, ByVal database As String) As String
        Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder
        builder.DataSource = instance
        builder.InitialCatalog = database
        builder.UserID = userId
        builder.Password = password
        Return builder.ConnectionString
    End Function

End Module
