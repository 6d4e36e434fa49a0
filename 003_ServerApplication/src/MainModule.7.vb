' Holds shared server-side helpers and the numeric codes other code uses for modules, services,
' alert operations and connection modes. CreateServices registers each of four background
' executables through InstallUtil when its status check fails. CheckOsVersion and GetDriveType
' inspect the host: the OS version numbers and the WMI drive type of one drive letter.
' deleteRegistry clears five stored credential values from the server's LocalMachine registry key.
' Failures are written with DVCommon.WriteLogServer. Message boxes appear in CheckOsVersion
' always, and elsewhere only when show_error is True.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports RecordManagement
Imports DVCommon
Imports System.ServiceProcess
Imports System.Management
Imports Microsoft.Win32
Imports DBOperation

Partial Module MainModule
  Public Enum Modules
    backup = 1
    export = 2
  End Enum
  ''' <summary>
  ''' All = 5 is an ordinary member with its own number, not a combination of the others, and
  ''' DocsAlert = 6 comes after it.
  ''' </summary>
  Public Enum Service
    FileServer = 1
    OCRService = 2
    Misc_Service = 3
    SQL_Server = 4
    All = 5
    DocsAlert = 6
  End Enum
  Public Enum AlertOperation
    Insert = 0
    Remove = 1
    Update = 2
  End Enum

  '  conn_mode = 1 means Connect
  '  conn_mode = 3 means Logoff
  Public Enum ConnMode
    Connect = 1
    Logoff = 3
    User = 3
  End Enum

  ' tries to create melranex services
  Public Function CreateServices() As Boolean

    Try

      Dim ss As String

      ' Each block runs only when chkAllServicesStatus returns False for its key. A service whose
      ' check passes is left untouched, so calling this again repeats only the missing installs.
      If chkAllServicesStatus("fileserver") = False Then
        ss = Chr(34) & Application.StartupPath & "\InstallUtil.exe" & Chr(34) & " " & Chr(34) & Application.StartupPath & "\dvServer.exe" & Chr(34) & " " & "/name=MelranexFileServer  /desc=" & Chr(34) & "Provides services to Melranex Small Business clients in network." & Chr(34) & " " & "/account=localsystem /LogFile=" & Chr(34) & Chr(34) & " "
        ' Wait is True, so each InstallUtil run finishes before the next check starts and the
        ' installs happen one at a time.
        Shell(ss, vbHide, True)
      End If


      If chkAllServicesStatus("ocr") = False Then
        ss = Chr(34) & Application.StartupPath & "\InstallUtil.exe" & Chr(34) & " " & Chr(34) & Application.StartupPath & "\bin\dvOCRSB.exe" & Chr(34) & " " & "/name=MelranexOCRSB  /desc=" & Chr(34) & "Recognizes text content in scanned and imported documents. Stopping or disabling this service will stop OCR of new files and will affect the full text search results." & Chr(34) & " " & "/account=localsystem /LogFile=" & Chr(34) & Chr(34) & " "
        Shell(ss, vbHide, True)
      End If

      If chkAllServicesStatus("misc") = False Then
        ss = Chr(34) & Application.StartupPath & "\InstallUtil.exe" & Chr(34) & " " & Chr(34) & Application.StartupPath & "\dvJbs.exe" & Chr(34) & " " & "/name=MelranexJobs  /desc=" & Chr(34) & "Performs various background jobs for Melranex Server" & Chr(34) & " " & "/account=localsystem /LogFile=" & Chr(34) & Chr(34) & " "
        Shell(ss, vbHide, True)
      End If


      If chkAllServicesStatus("email") = False Then
        ss = Chr(34) & Application.StartupPath & "\InstallUtil.exe" & Chr(34) & " " & Chr(34) & Application.StartupPath & "\dvAlerts.exe" & Chr(34) & " " & "/name=MelranexAlerts  /desc=" & Chr(34) & "Sends out various system and user specified alerts." & Chr(34) & " " & "/account=localsystem /LogFile=" & Chr(34) & Chr(34) & " "
        Shell(ss, vbHide, True)
      End If
      ' True only means no exception was raised; Shell's exit result is never checked.
      Return True
    Catch ex As Exception
      DVCommon.WriteLogServer(ex.ToString)
      ' After the catch the function ends without a Return, so callers get the default False.
      If show_error = True Then
        MessageBox.Show(ex.ToString)
      End If
    End Try

  End Function

  ' checks the operating system version
  ' version = 1 means windows 7
  Function CheckOsVersion() As Integer

    Dim os_architecture As Integer
    Dim v As String

    Try

      ' check first if 32 bit or 64 bit
      ' the program files (x86) is available under C:\ drive for 64 bit windows systems

      If Environment.GetEnvironmentVariable("ProgramFiles(x86)") IsNot Nothing OrElse Environment.GetEnvironmentVariable("ProgramFiles(x86)") <> "" Then

        os_architecture = 64

      Else

        os_architecture = 32

      End If

      ' Example: a system reporting version 6.1 returns 1, while 6.0 or 10.0 returns 0.
      v = System.Environment.OSVersion.Version.Major.ToString

      If v = "6" Then

        ' windows 7 or 2008 R2

        v = System.Environment.OSVersion.Version.Minor.ToString

        If v = "1" Then

          Return 1

        End If

      End If

      Return 0

    Catch ex As Exception

      MessageBox.Show(ex.ToString)

    End Try

  End Function


  Function GetDriveType(ByVal DriveLetter As String) As Integer

    ' With On Error Resume Next, a failed WMI query does not stop the function: objDriveType stays
    ' Nothing, the Select falls to Case Else, and the Return converts Nothing to 0.
    On Error Resume Next

    Dim disk As ManagementObject = _
  New ManagementObject("win32_logicaldisk.deviceid=""" _
                              + DriveLetter + """")
    disk.Get()

    Dim objDriveType As Object
    Dim strType As String
    ' The property is turned into text so the Select can match it against string cases.
    objDriveType = disk("DriveType").ToString()
    ' Return type -
    'Unknown
    'No Root Directory
    'Removable Disk
    'Local Disk
    'Network Drive
    'Compact Disc
    'RAM Disk
    Select Case objDriveType
      Case "0"
        strType = "Unknown"
      Case "1"
        strType = "No Root Directory"
      Case "2"
        strType = "Removable Disk"
      Case "3"
        strType = "Local Disk"
      Case "4"
        strType = "Network Drive"
      Case "5"
        strType = "Compact Disc"
      Case "6"
        strType = "RAM Disk"
      Case Else
        strType = "Unknown"
    End Select

    disk = Nothing
    ' strType is used only in this log line; callers get the raw numeric code.
    DVCommon.WriteLogServer("Disk drive type is " & objDriveType & " and description is " & strType)
    ' The string is converted back to Integer on return, so a local disk reported as "3" gives 3.
    Return objDriveType


  End Function

  Public Sub deleteRegistry()
    ' for version 4.2.425.
    Dim regKey As RegistryKey = Nothing
    ' delete network credentials from registry...Now user has to enter credentials manually
    ' software\melranex\dvsb\server\backup_network
    ' software\melranex\dvsb\server\bkUserName
    ' software\melranex\dvsb\server\bkPwd
    ' software\melranex\dvsb\server\win2003User
    ' software\melranex\dvsb\server\win2003pwd
    Try

      regKey = Registry.LocalMachine
      ' Each value is first read through a read-only handle; the key is reopened writable only
      ' when that value exists, so nothing is deleted unless it is present.
      regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server")
      If Not regKey.GetValue("backup_network") Is Nothing Then
        regKey.Close()
        regKey = Registry.LocalMachine
        regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server", True)
        regKey.DeleteValue("backup_network")
      End If
      ' The handle is closed and the key reopened before each of the five values, so no handle
      ' stays open between checks.
      regKey.Close()
      regKey = Registry.LocalMachine
      regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server")
      If Not regKey.GetValue("bkUserName") Is Nothing Then
        regKey.Close()
        regKey = Registry.LocalMachine
        regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server", True)
        regKey.DeleteValue("bkUserName")
      End If
      regKey.Close()

      regKey = Registry.LocalMachine
      regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server")
      If Not regKey.GetValue("bkPwd") Is Nothing Then
        regKey.Close()
        regKey = Registry.LocalMachine
        regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server", True)
        regKey.DeleteValue("bkPwd")
      End If
      regKey.Close()

      regKey = Registry.LocalMachine
      regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server")
      If Not regKey.GetValue("win2003User") Is Nothing Then
        regKey.Close()
        regKey = Registry.LocalMachine
        regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server", True)
        regKey.DeleteValue("win2003User")
      End If
      regKey.Close()

      regKey = Registry.LocalMachine
      regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server")
      If Not regKey.GetValue("win2003pwd") Is Nothing Then
        regKey.Close()
        regKey = Registry.LocalMachine
        regKey = regKey.OpenSubKey("Software\Melranex\DVSB\Server", True)
        regKey.DeleteValue("win2003pwd")
      End If
      regKey.Close()
      ' if not found then nothing to do
    Catch ex As Exception
      DVCommon.WriteLogServer("Error while deleting temp registry")
      DVCommon.WriteLogServer(ex.ToString)
      If show_error = True Then
        MessageBox.Show(ex.ToString)
      End If


    Finally
      ' Registry.LocalMachine itself is never closed. Only a subkey handle still open after an
      ' exception is closed here.
      If regKey IsNot Nothing AndAlso regKey IsNot Registry.LocalMachine Then
        regKey.Close()
      End If
    End Try
  End Sub
End Module
