' Supports server setup and maintenance: it copies a folder tree, queries Windows services through
' WMI and ServiceController, resolves a mapped drive to its network path, loads installation
' settings from the registry, and renders PNG thumbnails from image, TIFF or PDF files with
' GdPicture. copyDirectory relies on the module-level blnCopyRepException flag, which it sets on
' the first failure and which makes later calls return at once until a caller clears it.
' CreateThumbnailNew and ReleaseGDPImage share m_main_Img and the module-level GdPicture imaging,
' viewer and PDF objects, so the source image is released before the next file is loaded. The
' full-text service checks depend on sqlInstanceName, which CheckMelranexRegitryEntries loads from
' the registry.
Imports RecordManagement
Imports DBOperation
Imports DVCommon.ModMain
Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.Management
Imports System.ServiceProcess
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.DataTableExtensions
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Image
Imports GdPicture
Imports DevExpress.XtraEditors

Partial Module MainModule

    ''' <summary>
    ''' Filled by CheckMelranexRegitryEntries from the DocsLocation registry value; if it is empty,
    ''' that check returns False.
    ''' </summary>
    Public strDocsLocation As String
    ''' <summary>
    ''' Sticky failure flag for copyDirectory. While it is True, any call returns True at once
    ''' without copying, so a caller must set it to False before starting a new copy.
    ''' </summary>
    Public blnCopyRepException As Boolean

    'UNC
    Private Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByVal lpszLocalName As String, ByVal lpszRemoteName As StringBuilder, ByRef cbRemoteName As Integer) As Integer
    ''' <summary>
    ''' Win32 network error codes that WNetGetConnection can return.
    ''' </summary>
    Private Const ERROR_BAD_DEVICE As Long = 1200
    Private Const ERROR_CONNECTION_UNAVAIL As Long = 1201
    Private Const ERROR_EXTENDED_ERROR As Long = 1208
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const ERROR_NOT_SUPPORTED As Long = 50
    Private Const ERROR_NO_NET_OR_BAD_PATH As Long = 1203
    Private Const ERROR_NO_NETWORK As Long = 1222
    Private Const ERROR_NOT_CONNECTED As Long = 2250
    ''' <summary>
    ''' Culture passed to the ToUpper calls below, so service names and file extensions compare the
    ''' same way whatever the current culture is.
    ''' </summary>
    Public Cl_En As System.Globalization.CultureInfo
    ''' <summary>
    ''' Handle of the source image loaded by CreateThumbnailNew. Zero means nothing is loaded, and
    ''' ReleaseGDPImage checks for zero before releasing.
    ''' </summary>
    Private m_main_Img As Integer
    ''' <summary>
    ''' Handle of the scaled image; CreateThumbnailNew releases it after copying its bytes out.
    ''' </summary>
    Private ThumbnailID As Integer
    ''' <summary>
    ''' Imaging, viewer and PDF objects are created once for the module and reused by every
    ''' thumbnail call, so their loaded documents and license state carry over between calls.
    ''' </summary>
    Private oGdPictureImaging As New GdPicture.GdPictureImaging
    Private oGDPViewver As New GdPicture.GdViewer
    Private InputPDF As New GdPicture.GdPicturePDF

    ''' <summary>
    ''' Copies every file and subfolder of Src into Dst, overwriting existing files. The result is
    ''' True when this call or an earlier one failed, and False when everything copied.
    ''' callFromBackup is passed down the recursion so that a nested failure shows the backup
    ''' messages.
    ''' </summary>
    Public Function copyDirectory(ByVal Src As String, ByVal Dst As String, Optional ByVal callFromBackup As Boolean = False) As Boolean
        Dim fileName As String
        Try

            ' Returns at once if a previous copy already failed and the flag has not been cleared.
            If blnCopyRepException = True Then
                copyDirectory = blnCopyRepException
                Exit Function
            End If

            ' Adds a trailing separator so that Dst & name forms a child path; without it,
            ' "D:\Bak" and "a.txt" would give "D:\Baka.txt".
            If Not Dst.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                Dst &= System.IO.Path.DirectorySeparatorChar
            End If

            If Not System.IO.Directory.Exists(Dst) Then
                System.IO.Directory.CreateDirectory(Dst)
            End If

            ' Returns both files and subfolders: folders are copied by recursion and files are
            ' copied directly.
            Dim fileEntries As String() = Directory.GetFileSystemEntries(Src)
            For Each fileName In fileEntries
                If System.IO.Directory.Exists(fileName) Then
                    Dim targetdir As String
                    targetdir = Dst & System.IO.Path.GetFileName(fileName)
                    ' The recursive call's return value is ignored; a failure inside it shows up
                    ' through the flag checked after each entry.
                    If callFromBackup Then
                        copyDirectory(fileName, targetdir, True)
                    Else
                        copyDirectory(fileName, targetdir)
                    End If
                Else
                    ' Resets the attributes of an existing target, because File.Copy with
                    ' overwrite fails when the target is read-only.
                    If System.IO.File.Exists(Dst & System.IO.Path.GetFileName(fileName)) Then
                        System.IO.File.SetAttributes(Dst & System.IO.Path.GetFileName(fileName), IO.FileAttributes.Normal)
                    End If
                    System.IO.File.Copy(fileName, Dst & System.IO.Path.GetFileName(fileName), True)
                End If
                ' Stops the loop right after an entry whose copy, at any depth, set the failure
                ' flag.
                If blnCopyRepException = True Then
                    copyDirectory = blnCopyRepException
                    Exit Function
                End If
            Next

        Catch ex As Exception
            If show_error = True Then MessageBox.Show(ex.ToString)
            ' fileName holds the entry being processed when the exception was thrown; it is still
            ' Nothing if the failure came before the loop, for example while creating Dst, so Dst
            ' is used instead.
            If fileName Is Nothing Then
                fileName = Dst
            End If
            ' Drops a trailing backslash so that the last path segment is a name, for example
            ' "D:\Bak\Docs\" becomes "Docs".
            If fileName.EndsWith("\") Then
                fileName = fileName.Remove(fileName.LastIndexOf("\"), 1)
            End If
            Dim delName As String = fileName.Substring(fileName.LastIndexOf("\") + 1)
            Try
                Dim strFName As String
                ' Passes the bare name to the database function ABSOLUTENAMEPATH, doubling single
                ' quotes so the SQL literal stays intact. The returned text is written to the
                ' server log with the exception.
                strFName = CType(objDB.cmdExecuteScalar("SELECT  DBO.ABSOLUTENAMEPATH('" + delName.ToString.Replace("'", "''") + "','X')", False), String)
                WriteLogServer("Folder/File is - " + strFName.ToString + ex.ToString)
                If callFromBackup Then
                    ' For a backup, shows the text after the first '>' of the returned name. The
                    ' message is BR39 when the error text starts with the path-too-long resource
                    ' string, and BR41 for any other error. Errors during this lookup are ignored.
                    strFName = strFName.Split(">")(1)
                    If ex.Message.StartsWith(My.Resources.Err_PathLong) Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("BR39") & vbNewLine & My.Resources.Folder_File_is & " - " & strFName.ToString, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("BR41") & vbNewLine & My.Resources.Folder_File_is & " - " & strFName.ToString, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch sqlex As Exception
            End Try
            ' Marks the failure so that this call and any later call return True.
            blnCopyRepException = True
        Finally
            ' The Finally block runs on every exit path, so the result is always the flag's value
            ' when the function leaves.
            copyDirectory = blnCopyRepException
        End Try
    End Function
    ''' <summary>
    ''' Uses a WMI query to get the account the named service runs under. Returns an empty string
    ''' when no service matches or the query fails. serName is placed between single quotes inside
    ''' the WQL text.
    ''' </summary>
    Public Function getServiceLogon(ByVal serName As String) As String
        Try
            Dim query As New SelectQuery(String.Format("select name, startname from Win32_Service where name = '{0}'", serName))
            Dim search As New ManagementObjectSearcher(query)
            For Each info As ManagementObject In search.Get()
                Return info("startname").ToString
            Next
            Return ""
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the service's WMI StartMode to a localized resource string: Disabled and Auto get their
    ''' own text, and any other mode falls through to the manual text. Returns an empty string on
    ''' error.
    ''' </summary>
    Public Function getSerStartMode(ByVal serName As String) As String
        Try
            Dim svc As New ManagementObject("Win32_Service.Name='" & serName & "'")
            ' Loads the WMI properties; it throws for an unknown service name, which the Catch
            ' turns into an empty string.
            svc.Get()

            If svc("StartMode").ToString = "Disabled" Then
                Return My.Resources.ServiceType_Disabled
            End If
            If svc("StartMode").ToString = "Auto" Then
                Return My.Resources.ServiceType_Auto
            End If
            If "StartMode".ToString = "StartMode" Then
                Return My.Resources.ServiceType_Manual
            End If
            Return ""
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Maps a logical name to a service and returns True when it is Running and False when it is
    ''' Stopped. Any other status, an unknown name or an exception leaves the function without a
    ''' Return, so it yields the Boolean default, False.
    ''' </summary>
    Public Function chkServices(ByVal strServiceName As String) As Boolean
        ' Creates new controllers on every call and stores them in module-level fields, replacing
        ' the previous ones.
        docsFileServer = New ServiceProcess.ServiceController("MelranexFileServer")
        docsSQL = New ServiceProcess.ServiceController("MSSQL$MELRANEX")
        docsOCR = New ServiceProcess.ServiceController("MelranexOCRSB")
        docsMISC = New ServiceProcess.ServiceController("MelranexJobs")
        docsAlert = New ServiceProcess.ServiceController("MelranexAlerts")
        Try
            If strServiceName.ToUpper(Cl_En) = "FILESERVER" Then
                ' Refresh reloads the status, so the check reflects the service's current state.
                docsFileServer.Refresh()
                If docsFileServer.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    Return True
                ElseIf docsFileServer.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                    Return False
                End If
            ElseIf strServiceName.ToUpper(Cl_En) = "SQLSERVICES" Then
                ' When SQL Server is not handled by this installation, SQL is reported as running
                ' without being checked.
                If blnSQLhandleByUS Then
                    docsSQL.Refresh()
                    If docsSQL.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        Return True
                    ElseIf docsSQL.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                        Return False
                    End If
                Else
                    Return True
                End If
            ElseIf strServiceName.ToUpper(Cl_En) = "OCRSERVICE" Then
                docsOCR.Refresh()
                If docsOCR.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    Return True
                ElseIf docsOCR.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                    Return False
                End If
            ElseIf strServiceName.ToUpper(Cl_En) = "MISCSERVICE" Then
                docsMISC.Refresh()
                If docsMISC.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    Return True
                ElseIf docsMISC.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                    Return False
                End If
            ElseIf strServiceName.ToUpper(Cl_En) = "ALERTSERVICES" Then
                docsAlert.Refresh()
                If docsAlert.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    Return True
                ElseIf docsAlert.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                    Return False
                End If
            ElseIf strServiceName.ToUpper(Cl_En) = "FULLTEXT" Then
                ' Builds the full-text launcher name from the instance part of sqlInstanceName:
                ' "HOST\INST" gives "MSSQLFDLauncher$INST", and a name with no backslash is used
                ' whole.
                If blnSQLhandleByUS Then
                    docsFullText = New ServiceProcess.ServiceController("MSSQLFDLauncher$MELRANEX")
                Else
                    'check instance name for full text search condition
                    If sqlInstanceName.Contains("\") Then
                        Dim sers() As String = sqlInstanceName.ToString.Split("\")
                        docsFullText = New ServiceProcess.ServiceController("MSSQLFDLauncher$" + sers(1) + "")
                    Else
                        docsFullText = New ServiceProcess.ServiceController("MSSQLFDLauncher$" + sqlInstanceName + "")
                    End If
                End If
                docsFullText.Refresh()
                If docsFullText.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    Return True
                ElseIf docsFullText.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                    Return False
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Same WMI pattern as getServiceLogon, but reads the service description; returns an empty
    ''' string when nothing matches or on error.
    ''' </summary>
    Public Function getSerDescription(ByVal strSerName As String) As String
        Try
            Dim query As New SelectQuery(String.Format("select description from Win32_Service where name = '{0}'", strSerName))
            Dim search As New ManagementObjectSearcher(query)
            For Each info As ManagementObject In search.Get()
                Return info("description").ToString
            Next
            Return ""
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Passes only the first two characters, for example "Z:", to WNetGetConnection and returns the
    ''' remote name the API writes into the 255-character buffer. The rest of the path is not
    ''' appended, so "Z:\docs" yields only the share root. A failed call leaves the buffer empty,
    ''' and an exception returns Nothing.
    ''' </summary>
    Public Function UNCPath(ByVal strPath As String) As String
        Try
            Dim lgth As Integer

            Dim retVal As Integer
            Dim rPath As StringBuilder
            Dim strDrive As String
            Dim strMsg As String

            lgth = 255
            rPath = New StringBuilder(lgth)
            strDrive = Left(strPath, 2)

            ' lgth is passed ByRef, so the API can write back the buffer size it needs.
            retVal = WNetGetConnection(strDrive, rPath, lgth)
            Select Case retVal
                Case Server_Application.ERROR_BAD_DEVICE
                    strMsg = "Error: Bad Device"
                Case Server_Application.ERROR_CONNECTION_UNAVAIL
                    strMsg = "Error: Connection Un-Available"
                Case Server_Application.ERROR_EXTENDED_ERROR
                    strMsg = "Error: Extended Error"
                Case Server_Application.ERROR_MORE_DATA
                    strMsg = "Error: More Data"
                Case Server_Application.ERROR_NOT_SUPPORTED
                    strMsg = "Error: Feature not Supported"
                Case Server_Application.ERROR_NO_NET_OR_BAD_PATH
                    strMsg = "Error: No Network Available or Bad Path"
                Case Server_Application.ERROR_NO_NETWORK
                    strMsg = "Error: No Network Available"
                Case Server_Application.ERROR_NOT_CONNECTED
                    strMsg = "Error: Not Connected"
                Case 0
            End Select
            If rPath.ToString.Trim <> "" Then
                Return rPath.ToString
            Else
                Return rPath.ToString
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reads the server settings from HKLM, storing SApwd, sqlInstanceName, DBName and
    ''' strDocsLocation as it goes. Returns False if any of the five checked values is empty, or if
    ''' the key is missing (the exception is caught). Values read before a failed check stay
    ''' assigned.
    ''' </summary>
    Public Function CheckMelranexRegitryEntries() As Boolean
        Try
            Dim blnInstallDBbyUs As Boolean
            Using serverKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
            blnInstallDBbyUs = serverKey.GetValue("InstallDBbyUs")
            SApwd = serverKey.GetValue("SAPwd")
            sqlInstanceName = serverKey.GetValue("SQLInstanceName")
            Dim AdminPWD As String
            AdminPWD = serverKey.GetValue("Adminpwd")
            DBName = serverKey.GetValue("DBName")
            strDocsLocation = serverKey.GetValue("DocsLocation")
            ' A missing registry value comes back as Nothing, and VB treats Nothing as equal to
            ' "", so a missing value also fails this check.
            If SApwd = "" Or sqlInstanceName = "" Or AdminPWD = "" Or DBName = "" Or strDocsLocation = "" Then
                Return False
            End If
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads fpath, selects page intCurrPage for TIFF files, and otherwise falls back to the PDF
    ''' renderer. The image is scaled to WT x HT unless it is already smaller on both sides, and the
    ''' result is returned as PNG bytes. intPageCount is set only for PDF and TIFF files; the
    ''' function returns Nothing when nothing could be loaded or on error.
    ''' </summary>
    Public Function CreateThumbnailNew(ByVal fpath As String, ByVal WT As Single, ByVal HT As Single, Optional ByRef intPageCount As Integer = 0, Optional ByVal intCurrPage As Integer = 1) As Byte()
        Dim arrImage As Byte()
        Dim ms As New System.IO.MemoryStream()
        Dim bm As Bitmap = Nothing
        Try
            Dim currWidth As Integer
            Dim currHeight As Integer
            Dim m_license_manager As GdPicture.LicenseManager
            m_license_manager = New GdPicture.LicenseManager()
            ' Registers the license on every call, before any GdPicture object is used.
            m_license_manager.RegisterKEY("YOUR-GDPICTURE-LICENSE-KEY")
            oGDPViewver.SetLicenseNumberUpgrade("YOUR-GDPICTURE-OLD-LICENSE-KEY", "YOUR-GDPICTURE-LICENSE-KEY")
            oGdPictureImaging.SetLicenseNumberUpgrade("YOUR-GDPICTURE-OLD-LICENSE-KEY", "YOUR-GDPICTURE-LICENSE-KEY")
            InputPDF.SetLicenseNumber("YOUR-GDPICTURE-LICENSE-KEY")

            oGDPViewver.PDFShowDialogForPassword = False
            oGDPViewver.SilentMode = True
            ' Returns 0 when the file cannot be opened as a raster image; PDFs then take the
            ' branch below.
            m_main_Img = oGdPictureImaging.CreateGdPictureImageFromFile(fpath)
            If m_main_Img <> 0 Then
                If fpath.ToUpper(Cl_En).EndsWith("TIFF") OrElse fpath.ToUpper(Cl_En).EndsWith("TIF") Then
                    oGdPictureImaging.TiffSelectPage(m_main_Img, intCurrPage)
                End If
                oGDPViewver.DisplayFromGdPictureImage(m_main_Img)
            ElseIf fpath.ToUpper(Cl_En).EndsWith("PDF") Then
                oGDPViewver.DisplayFromFile(fpath)
                If InputPDF.LoadFromFile(fpath, False) = GdPictureStatus.OK Then
                    ' Renders a page to an image handle and closes the PDF document. The page
                    ' count is later read from the viewer, which still holds the file.
                    m_main_Img = InputPDF.RenderPageToGdPictureImage(50, True)
                    InputPDF.CloseDocument()
                Else
                    m_main_Img = 0
                End If
            End If

            If m_main_Img <> 0 Then
                If fpath.ToUpper(Cl_En).EndsWith("PDF") Then
                    intPageCount = oGDPViewver.PageCount
                ElseIf fpath.ToUpper(Cl_En).EndsWith("TIFF") OrElse fpath.ToUpper(Cl_En).EndsWith("TIF") Then
                    intPageCount = oGdPictureImaging.TiffGetPageCount(m_main_Img)
                End If
                currHeight = oGdPictureImaging.GetHeight(m_main_Img)
                currWidth = oGdPictureImaging.GetWidth(m_main_Img)
                ' The original size is kept only when both target sides exceed the image. For
                ' example, a 100x80 image with a 200x150 target stays 100x80, while a 400x300
                ' image is scaled using 200x150.
                If HT > currHeight And WT > currWidth Then
                    ThumbnailID = oGdPictureImaging.CreateThumbnailHQ(m_main_Img, currWidth, currHeight, Color.Transparent)
                Else
                    ThumbnailID = oGdPictureImaging.CreateThumbnailHQ(m_main_Img, WT, HT, Color.Transparent)
                End If
                If ThumbnailID <> 0 Then
                    bm = New Bitmap(oGdPictureImaging.GetBitmapFromGdPictureImage(ThumbnailID))
                    bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    ' Sizes the array to the stream length, then rewinds the stream so that Read
                    ' starts at the first PNG byte.
                    arrImage = New [Byte](ms.Length - 1) {}
                    ms.Position = 0
                    ms.Read(arrImage, 0, Convert.ToInt32(ms.Length))
                    ms.Close()
                    ms.Dispose()
                    bm.Dispose()
                End If
                ' Releases the thumbnail handle here; the source image is released by
                ' ReleaseGDPImage.
                oGdPictureImaging.ReleaseGdPictureImage(ThumbnailID)
            End If
            ReleaseGDPImage()
            Return arrImage
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
            ' Cleans up partial state after an error and returns Nothing.
            If bm IsNot Nothing Then bm.Dispose()
            If InputPDF IsNot Nothing Then InputPDF.CloseDocument()
            If oGDPViewver IsNot Nothing Then oGDPViewver.CloseDocument()
            ReleaseGDPImage()
        End Try
    End Function
    ''' <summary>
    ''' Frees the source image, closes the viewer document and resets the handle to 0, so a repeated
    ''' call does nothing. The viewer is closed only when a source image is held.
    ''' </summary>
    Public Sub ReleaseGDPImage()
        Try
            If m_main_Img <> 0 Then
                oGdPictureImaging.ReleaseGdPictureImage(m_main_Img)
                oGDPViewver.CloseDocument()
                m_main_Img = 0
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' When the registry says the database was installed by this setup, reads the status of the SQL
    ''' Server service, which throws if that service does not exist. The function returns True
    ''' otherwise, and False (the default) when the key is missing or the status read throws.
    ''' </summary>
    Public Function checkSQLServiceExists() As Boolean
        Try
            Dim strInstallDBbyUs As String
            strInstallDBbyUs = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("InstallDBbyUs")
            If CBool(strInstallDBbyUs) Then
                Dim S As New ServiceProcess.ServiceController("SQL Server (MELRANEX)")
                Dim st As String = S.Status.ToString()
                S.Dispose()
            End If
            Return True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Checks only that the named service exists: WMI Get throws for a missing service, which
    ''' returns False. Unknown names and existing services return True. As a side effect, the
    ''' function deletes Install.utillog from the desktop.
    ''' </summary>
    Function chkAllServicesStatus(ByVal servicename As String) As Boolean
        Try
            Dim esrv As Management.ManagementObject
            If servicename.ToUpper(Cl_En) = "FILESERVER" Then
                Try
                    esrv = New Management.ManagementObject("Win32_Service.Name='MelranexFileServer'")

                    esrv.Get()
                Catch ex As Exception
                    esrv.Dispose()
                    Return False
                End Try
            ElseIf servicename.ToUpper(Cl_En) = "OCR" Then
                Try
                    esrv = New Management.ManagementObject("Win32_Service.Name='MelranexOCRSB'")
                    esrv.Get()
                Catch ex As Exception
                    esrv.Dispose()
                    Return False
                End Try
            ElseIf servicename.ToUpper(Cl_En) = "MISC" Then
                Try
                    esrv = New Management.ManagementObject("Win32_Service.Name='MelranexJobs'")
                    esrv.Get()
                Catch ex As Exception
                    esrv.Dispose()
                    Return False
                End Try
            ElseIf servicename.ToUpper(Cl_En) = "EMAIL" Then
                Try
                    esrv = New Management.ManagementObject("Win32_Service.Name='MelranexAlerts'")
                    esrv.Get()
                Catch ex As Exception
                    esrv.Dispose()
                    Return False
                End Try
            ElseIf servicename.ToUpper(Cl_En) = "FULLTEXT" Then
                Try
                    'check instance name for full text search condition
                    If sqlInstanceName.Contains("\") Then
                        Dim sers() As String = sqlInstanceName.ToString.Split("\")
                        esrv = New Management.ManagementObject("Win32_Service.Name='MSSQLFDLauncher$" + sers(1) + "'")
                    Else
                        esrv = New Management.ManagementObject("Win32_Service.Name='MSSQLFDLauncher$" + sqlInstanceName + "'")
                    End If

                    esrv.Get()
                Catch ex As Exception
                    esrv.Dispose()
                    Return False
                End Try
            End If
            Try
                ' Errors while deleting the log file are ignored, so they do not change the
                ' result.
                If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\Install.utillog") Then
                    IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\Install.utillog")
                End If
            Catch ex As Exception

            End Try

            ' esrv is Nothing when the name matched none of the branches.
            If esrv IsNot Nothing Then
                esrv.Dispose()
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function

End Module
