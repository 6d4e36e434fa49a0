Imports System.Resources
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' Kinds of index offered by frmAddProperties.rdgprop: a typed drop-down (index 0) or a static list (index 1).
''' </summary>
Public Enum RadioType
    DROPDOWN = 0
    [STATIC] = 1
End Enum

''' <summary>
''' Values of strConnectMode after the tray menu's login/logout: 3 is the logged-off (limited) window,
''' 1 the full one (as ServerLogin sets them).
''' </summary>
Public Enum LoginMode
    DISCONNECTED = 1
    LOGOUT = 1
    CONNECTED = 3
End Enum

Partial Module MainModule

    ''' <summary>The messages table read by Message(tag).</summary>
    Public LocRM As New ResourceManager("Server_Application.messages", GetType(MainModule).Assembly)

    ''' <summary>"1" when an administrator is logged in, "3" while the window runs logged off.</summary>
    Public strConnectMode As String = "3"
    Public strUserId As String
    Public strUserName As String
    Public arrParam As ArrayList
    Public arrValue As ArrayList

    ''' <summary>The DevExpress skin of the windows (registry value Skin).</summary>
    Public strskinname As String = "DevExpress Style"
    Public dsGroups As DataSet
    Public blnFirstAD As Boolean
    ''' <summary>Set by the argument S (start with Windows): no login form, the window starts in the tray.</summary>
    Public blnSilent As Boolean
    Public objlogin As frmLogin
    Public crossChk As Boolean
    Public chkCallByNotify As Boolean
    Public blnScheduleProcess As Boolean
    Public blnGotoDBempyfuncion As Boolean
    ''' <summary>The repository location while it is being moved (frmServer).</summary>
    Public RepoLocation As String

    ''' <summary>Folders below the documents location ("...\DVSB Data").</summary>
    Public Const databaseFolderName As String = "DB"
    Public Const documentFolderName As String = "Docs"
    ''' <summary>The copy of "DVSB Data" kept beside it while a restore runs.</summary>
    Public Const safepoint_foldername As String = "DVSB Data_temp"

    Public Const STANDARD_RIGHTS_REQUIRED As Integer = &HF0000

    Public ReadOnly Property Show_Error As Boolean
        Get
            Return DVCommon.ModMain.show_error
        End Get
    End Property

    Public Declare Function IsWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
    Public Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Public Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hWnd As IntPtr) As Boolean
    Public Declare Function SetLayeredWindowAttributes Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Boolean

    Public Declare Auto Function OpenSCManager Lib "advapi32.dll" (ByVal lpMachineName As String, ByVal lpDatabaseName As String, ByVal dwDesiredAccess As Integer) As IntPtr
    Public Declare Auto Function CreateService Lib "advapi32.dll" (ByVal hSCManager As IntPtr, ByVal lpServiceName As String, ByVal lpDisplayName As String, ByVal dwDesiredAccess As Integer, ByVal dwServiceType As Integer, ByVal dwStartType As Integer, ByVal dwErrorControl As Integer, ByVal lpBinaryPathName As String, ByVal lpLoadOrderGroup As String, ByVal lpdwTagId As Integer, ByVal lpDependencies As String, ByVal lpServiceStartName As String, ByVal lpPassword As String) As IntPtr
    Public Declare Auto Function StartService Lib "advapi32.dll" (ByVal hService As IntPtr, ByVal dwNumServiceArgs As Integer, ByVal lpServiceArgVectors As String) As Integer
    Public Declare Auto Function OpenService Lib "advapi32.dll" (ByVal hSCManager As IntPtr, ByVal lpServiceName As String, ByVal dwDesiredAccess As Integer) As IntPtr
    Public Declare Function CloseServiceHandle Lib "advapi32.dll" (ByVal hSCObject As IntPtr) As Boolean
    Public Declare Auto Function ChangeServiceConfig2 Lib "advapi32.dll" (ByVal hService As IntPtr, ByVal dwInfoLevel As Integer, ByVal lpInfo As IntPtr) As Boolean

    ''' <summary>
    ''' Applies the chosen skin on the calling (worker) thread, whose forms do not follow the main thread's look.
    ''' </summary>
    Public Sub SetThreadSkin()
        Try
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(strskinname)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the date of the next database optimisation (registry optimizeDate) in step with the
    ''' interval optimizeDays: Insert and Update set it from today, Remove clears it.
    ''' </summary>
    Public Sub ProcessOptimizationAlert(ByVal operation As AlertOperation)
        Try
            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            If operation = AlertOperation.Remove Then
                key.DeleteValue("optimizeDate", False)
            Else
                Dim days As Integer = CInt(Val(key.GetValue("optimizeDays", "15")))
                key.SetValue("optimizeDate", Format(Today.AddDays(days), "MM/dd/yyyy"))
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder; returns its path, or "" when cancelled.
    ''' </summary>
    Public Function BrowseForFolder(ByVal hwndOwner As Integer, ByVal title As String, ByVal blnNewFolder As Boolean) As String
        Using dlg As New FolderBrowserDialog
            dlg.Description = title
            dlg.ShowNewFolderButton = blnNewFolder
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.SelectedPath
        End Using
        Return ""
    End Function

End Module

Partial Public Class frmServer
    Public Declare Function DeleteService Lib "advapi32.dll" (ByVal hService As IntPtr) As Integer
    Public Declare Auto Function FormatMessage Lib "kernel32.dll" (ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByRef lpBuffer As String, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer
End Class
