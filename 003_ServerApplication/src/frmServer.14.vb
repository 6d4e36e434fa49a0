' Handles the settings pages of the server form. A left tree picks tab pages by their Tag, and
' license and trial links open dialogs and then re-read the key state. OCR buttons and links open
' purge, watch-folder and summary dialogs, and the interval selector stores an optimization
' interval in the registry. The service helpers call the Windows service control manager through
' native declarations to create, start, delete or set failure-recovery actions for a service, then
' close the handles they got. Most handlers share one error path: the exception text goes to
' WriteLogServer and is shown in a message box only when Show_Error is True.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Security.Principal
Imports System.Security.Permissions
Imports System.Threading.Thread
Imports System.DirectoryServices
Imports System.Management
Imports System.ServiceProcess
Imports System.Configuration.Install
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTab
Imports System.Security.Cryptography
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Data.OleDb
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Drawing
Imports System.Diagnostics
Imports DVCommon.ModMain
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.SqlServer.Management.Smo
Imports System.Resources
Imports TaskScheduler
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList.Columns
Imports TWAIN32
Imports GdPicture
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraBars
Imports DevExpress.XtraRichEdit
Imports System.Security
Imports System.Security.AccessControl
Imports DevExpress.XtraEditors.DXErrorProvider


Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm


#Region "Settings Tab"

#Region "License Tab"

    ''' <summary>
    ''' A Tag of 1 opens the activation dialog in mode "S" unchanged. Any other Tag opens mode "OA"
    ''' and reshapes it before showing: the registration group is hidden, the first/last group takes
    ''' the key group's place, and the key group and grid move down. The form then shrinks and the
    ''' buttons sit below the enlarged keys group. Only an OK result refreshes the key display and
    ''' reloads license state with Licensekey("S").
    ''' </summary>
    Private Sub cmdActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActivate.Click
        Try

            Dim frmAct As frmActivation
            ' Tag is an Object, so this compares by late binding; a Tag of Nothing or any value
            ' other than 1 takes the "OA" branch.
            If cmdActivate.Tag = 1 Then
                frmAct = New frmActivation("S")
            Else
                frmAct = New frmActivation("OA")
                frmAct.grpKey.Text = My.Resources.frmServer_frmAct_grpKey_Text2
                frmAct.grpRegistration.Visible = False
                ' The keys group grows 30 pixels to hold the shifted key group (down 32) and grid
                ' (down 30).
                frmAct.grpKeys.Height = frmAct.grpKeys.Height + 30
                frmAct.grpFirstLast.Location = frmAct.grpKey.Location
                frmAct.grpFirstLast.Visible = True
                frmAct.grpKey.Location = New System.Drawing.Point(frmAct.grpKey.Location.X, frmAct.grpKey.Location.Y + 32)
                frmAct.gdKeys.Location() = New System.Drawing.Point(frmAct.gdKeys.Location.X, frmAct.gdKeys.Location.Y + 30)
                ' The net height change is 35 minus the hidden group's height; for a 120-pixel
                ' registration group, the form loses 85 pixels.
                frmAct.Height = frmAct.Height - frmAct.grpRegistration.Height + 35
                ' Both buttons are placed 20 pixels below the keys group's new height, so they
                ' follow the enlarged group instead of their designer position.
                frmAct.CmdActivate.Top = (frmAct.grpKeys.Height + 20)
                frmAct.cmdCancel.Top = (frmAct.grpKeys.Height + 20)
                frmAct.txtFirst.Focus()
            End If

            ' A cancelled dialog leaves the displayed keys and license state untouched.
            If frmAct.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Keys_Display()
                Licensekey("S")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Shared by two purchase links. A culture value of "tr-TR" leads to the reseller contact page.
    ''' Otherwise an empty key value leads to the purchase page, and any stored key leads to the
    ''' client center. A missing subkey makes OpenSubKey return Nothing, and a missing culture value
    ''' makes GetValue return Nothing; either way the call on it throws and lands in the catch.
    ''' </summary>
    Private Sub hplnkPurchase_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hplnkPurchase.OpenLink, hplnkOCRPurchase.OpenLink
        Try
            Dim lang As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString()
            If lang = "tr-TR" Then '"tr-TR" Turkey language shortcode.
                OpenUrl("http://www.reseller.example/IletisimFormu.aspx")
            Else
                ' GetValue returns an Object, so this is a late-bound string comparison; a missing
                ' value (Nothing) also counts as equal to "" and opens the purchase page.
                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY") = "" Then
                    OpenUrl("http://www.vendor.example/purchase.php")
                Else
                    OpenUrl("https://www.vendor.example/ClientCenter/")
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens a web page with the system's URL handler. Mono here cannot open a URL through
    ''' Process.Start, so the page is handed to xdg-open when that fails.
    ''' </summary>
    Private Sub OpenUrl(ByVal url As String)
        Try
            ' Starting a URL goes through the shell; a shell failure surfaces as Win32Exception
            ' and triggers the fallback, while any other exception type passes to the caller's
            ' catch.
            Process.Start(url)
        Catch ex As System.ComponentModel.Win32Exception
            ' With UseShellExecute False, xdg-open is run as a program and the URL is passed as
            ' one quoted argument, so spaces in it do not split it.
            Process.Start(New ProcessStartInfo("xdg-open", """" & url & """") With {.UseShellExecute = False})
        End Try
    End Sub

    ''' <summary>The licence grid's keys in detail (additional-users keys and their user counts).</summary>
    Private Sub gcLicense_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gcLicense.DoubleClick
        Try
            ' Using disposes the dialog after it closes, even if ShowDialog throws.
            Using frm As New FrmKeyDetails
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>The trial's days left: a click offers the trial extension; the days are read again after it.</summary>
    Private Sub lblDaysRemaing_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDaysRemaing.Click, lblDays.Click
        Try
            Using frm As New frmExtendTrial
                ' AndAlso short-circuits, so the expiry check runs only after OK, and license
                ' state is reloaded only when the trial is still running after the extension.
                If frm.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Not IsTrialPeriodExpired() Then Licensekey("S")
            End Using
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

#End Region

#Region "OCR Tab"

    Private Sub btnFilePurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilePurge.Click
        Try
            ' A form shown with ShowDialog is not disposed when it closes, hence the explicit
            ' Dispose afterwards.
            Dim purge As New frmPurgeFiles()
            purge.ShowDialog()
            purge.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    Private Sub cmbOptInterval_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOptInterval.SelectedIndexChanged
        Try
            ' Indexes 0, 1 and 2 store "15", "30" and "45" as strings. Any other index, such as -1
            ' for no selection, writes nothing, but the alert below is still updated. Opening the
            ' key writable needs write access to HKLM; without it the call throws into the catch.
            Select Case cmbOptInterval.SelectedIndex
                Case 0
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("optimizeDays", "15")
                Case 1
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("optimizeDays", "30")
                Case 2
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("optimizeDays", "45")
            End Select
            ' Runs after the write so the alert is recomputed from the newly stored interval.
            ProcessOptimizationAlert(AlertOperation.Update)
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

#End Region

#Region "Watch Folder - OCR"

    Private Sub cmdNewWatchFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNewWatchFolder.Click
        Try
            Dim frm As New frmWatchFolderWizard
            ' The watch-folder data is reloaded only when the wizard ends with OK.
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                GetServerWFdata()
            End If
            frm.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

#End Region

#Region "Services"

    ''' <summary>
    ''' Opens the service control manager with create rights and creates a self-hosted, auto-start
    ''' service from a fixed executable path under a fixed account. It then starts the service and
    ''' closes both handles. A zero handle from CreateService means creation failed; the manager
    ''' handle is closed and the method returns without raising anything.
    ''' </summary>
    Private Sub Services_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Services.Click
        Dim path As String = "D:\Projects\Test Application\installService\installService\bin\Release\installService.exe"
        Dim serviceName As String = "installService"
        Dim displayName As String = "Install Service"
        Try
            Dim serviceControlManager = OpenSCManager(Nothing, Nothing, SC_MANAGER_CREATE_SERVICE)
            ' Native handles signal failure as zero, so only a nonzero manager handle goes on to
            ' create the service.
            If serviceControlManager.ToInt32 <> 0 Then
                Dim service = CreateService(
                  serviceControlManager, serviceName, displayName, SERVICE_ALL_ACCESS, SERVICE_WIN32_OWN_PROCESS,
                  SERVICE_AUTO_START, SERVICE_ERROR_NORMAL, path, Nothing, 0, Nothing, "DOMAIN\serviceuser", "<password>"
                )
                If service.ToInt32 = 0 Then
                    CloseServiceHandle(serviceControlManager)
                    Exit Sub
                End If
                Dim res = StartService(service, 0, Nothing)
                If res = 0 Then
                End If
                ' The service handle is closed before the manager handle that it was obtained
                ' from.
                CloseServiceHandle(service)
                CloseServiceHandle(serviceControlManager)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Opens the manager for writing and the named service with delete rights, then calls
    ''' DeleteService. Returns True only when DeleteService returns nonzero. Each failing step
    ''' returns False after closing the handles opened so far.
    ''' </summary>
    Public Function UnInstallService(ByVal svcName As String) As Boolean
        'http://www.pinvoke.net/default.aspx/Constants/ACCESS_MASK.html
        Dim GENERIC_WRITE As Integer = &H40000000
        Dim sc_hndl As IntPtr = OpenSCManager(Nothing, Nothing, GENERIC_WRITE)

        If sc_hndl.ToInt32() <> 0 Then
            'http://www.pinvoke.net/default.aspx/Enums.ServiceAccessRights
            Dim DELETE As Integer = &H10000
            Dim svc_hndl As IntPtr = OpenService(sc_hndl, svcName, DELETE)

            If svc_hndl.ToInt32() <> 0 Then
                ' The service handle is closed before the result is checked, so both branches
                ' below only need to close the manager handle.
                Dim i As Integer = frmServer.DeleteService(svc_hndl)
                CloseServiceHandle(svc_hndl)
                If i <> 0 Then
                    CloseServiceHandle(sc_hndl)
                    Return True
                Else
                    CloseServiceHandle(sc_hndl)
                    Return False
                End If
            Else
                CloseServiceHandle(sc_hndl)
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Sub SimpleButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton4.Click
        ' The service control manager matches service names case-insensitively, so this targets
        ' the service that Services_Click creates as "installService".
        UnInstallService("InstallService")
    End Sub

    ''' <summary>
    ''' Builds two SC_ACTION entries in one unmanaged buffer, each a restart after one minute, and
    ''' points a SERVICE_FAILURE_ACTIONS at them with a one-day reset period. It then applies that
    ''' with ChangeServiceConfig2 at info level 2. Success and errors are only written to the event
    ''' log under "MyService", and no value is assigned to the return, so callers get Nothing either
    ''' way. The Finally block closes whichever handles were opened.
    ''' </summary>
    Public Function changeServiceRecovery()
        Dim serviceControlManager As IntPtr = IntPtr.Zero
        Dim serviceHandle As IntPtr = IntPtr.Zero
        Dim serviceName As String = "InstallService"

        Try
            'http://pinvoke.net/default.aspx/Constants/ServiceControlManagerAccessRights.html
            serviceControlManager = OpenSCManager(Nothing, Nothing, &HF003F)
            If serviceControlManager = IntPtr.Zero Then
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg1, Marshal.GetLastWin32Error()))
            End If
            'http://pinvoke.net/default.aspx/Constants/ServiceAccessRights.html
            serviceHandle = OpenService(serviceControlManager, serviceName, &HF01FF)
            If serviceHandle = IntPtr.Zero Then
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg2, Marshal.GetLastWin32Error()))
            End If

            ' Set Failure Action
            Dim _actions As New SC_ACTION()
            _actions.SCActionType = SC_ACTION_TYPE.SC_ACTION_RESTART
            ' Delay is in milliseconds: one minute gives 60000.
            _actions.Delay = CInt(TimeSpan.FromMinutes(1).TotalMilliseconds)

            ' Define action pointer
            Dim lpNewActions As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(_actions) * 2)

            ' Check pointer
            If lpNewActions = IntPtr.Zero Then
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg3, Marshal.GetLastWin32Error()))
            End If
            ' False because the buffer is fresh from AllocHGlobal and holds no earlier structure
            ' to release.
            Marshal.StructureToPtr(_actions, lpNewActions, False)
            Dim lpNewActionsDummy As IntPtr = New IntPtr(lpNewActions.ToInt64() + Marshal.SizeOf(_actions))

            ' Declare second one
            _actions.SCActionType = SC_ACTION_TYPE.SC_ACTION_RESTART
            _actions.Delay = CInt(TimeSpan.FromMinutes(1).TotalMilliseconds)
            Marshal.StructureToPtr(_actions, lpNewActionsDummy, False)


            ' Form a struct with two actions
            Dim failureActions As New SERVICE_FAILURE_ACTIONS()
            ' The reset period is in seconds: one day gives 86400, after which the failure count
            ' starts over.
            failureActions.dwResetPeriod = CInt(TimeSpan.FromDays(1).TotalSeconds)
            failureActions.lpRebootMsg = ""
            failureActions.lpCommand = ""
            ' Must equal the number of SC_ACTION structures written into the lpsaActions buffer,
            ' here two.
            failureActions.cActions = 2
            failureActions.lpsaActions = lpNewActions

            ' Allocate the pointer
            Dim lpInfo As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(failureActions))

            If lpInfo = IntPtr.Zero Then
                Marshal.FreeHGlobal(lpNewActions)
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg4, Marshal.GetLastWin32Error()))
            End If
            Marshal.StructureToPtr(failureActions, lpInfo, False)
            ' Both unmanaged buffers are freed on the failure path before throwing, and again on
            ' the success path below, because the Finally block only closes handles.
            If ChangeServiceConfig2(serviceHandle, 2, lpInfo) = False Then
                Marshal.FreeHGlobal(lpInfo)
                Marshal.FreeHGlobal(lpNewActions)
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg5, Marshal.GetLastWin32Error()))
            End If
            Marshal.FreeHGlobal(lpInfo)
            Marshal.FreeHGlobal(lpNewActions)
            EventLog.WriteEntry("MyService", "Service modification completed")
        Catch ex As Exception
            EventLog.WriteEntry("MyService", ex.Message)
        Finally
            ' Runs after success or any throw, so a failure partway through still releases the
            ' handles that were opened.
            If serviceHandle <> IntPtr.Zero Then
                CloseServiceHandle(serviceHandle)
            End If
            If serviceControlManager <> IntPtr.Zero Then
                CloseServiceHandle(serviceControlManager)
            End If
        End Try
    End Function

    Private Sub SimpleButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton5.Click
        changeServiceRecovery()
    End Sub

    ''' <summary>
    ''' Same recovery setup as changeServiceRecovery, but for three actions. Each action is written
    ''' into a flat Integer array as a (type, delay) pair instead of as SC_ACTION structures.
    ''' Results go only to the "installservice" event log source.
    ''' </summary>
    Sub changeServiceRecoveryTest()
        Dim serviceControlManager As IntPtr = IntPtr.Zero
        Dim serviceHandle As IntPtr = IntPtr.Zero
        Dim serviceName As String = "installservice"
        Dim nActions As Integer = 3
        ' nActions * 2 - 1 is the upper bound, so three actions give six elements at indexes 0 to
        ' 5.
        Dim actions(CInt(nActions * 2 - 1)) As Integer
        Dim infoPtr As IntPtr
        Dim failureActions As SERVICE_FAILURE_ACTIONS
        Dim actionsPtr As IntPtr
        Dim iAction As Short
        Try
            ' open the service control manager and the service for modification
            serviceControlManager = OpenSCManager(Nothing, Nothing, &HF003F)
            If serviceControlManager = IntPtr.Zero Then
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg1, Marshal.GetLastWin32Error()))
            End If

            serviceHandle = OpenService(serviceControlManager, serviceName, &HF01FF)
            If serviceHandle = IntPtr.Zero Then
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg2, Marshal.GetLastWin32Error()))
            End If

            ' Build Action array
            For iAction = 0 To actions.Count - 1
                If iAction = 0 Then 'first fail
                    actions(iAction) = 1
                ElseIf iAction = 2 Then '2nd fail
                    actions(iAction) = 3
                ElseIf iAction = 4 Then '3rd fail
                    actions(iAction) = 0
                End If
                iAction = iAction + 1
                actions(iAction) = CInt(TimeSpan.FromMinutes(1).TotalMilliseconds())
            Next
            ' Each pair is two 4-byte Integers, so 8 bytes per action; three actions give 24
            ' bytes, and Marshal.Copy moves all six Integers.
            actionsPtr = Marshal.AllocHGlobal(nActions * 8)
            Marshal.Copy(actions, 0, actionsPtr, nActions * 2)
            failureActions = New SERVICE_FAILURE_ACTIONS()
            failureActions.cActions = nActions
            failureActions.dwResetPeriod = CInt(TimeSpan.FromDays(1).TotalSeconds)
            failureActions.lpRebootMsg = ""
            ' lpCommand is the command line stored with the failure actions for the service
            ' manager to use.
            failureActions.lpCommand = "C:\Program Files (x86)\Melranex SB\Client\dvclient.exe"
            failureActions.lpsaActions = actionsPtr

            ' Set the new action.
            infoPtr = Marshal.AllocHGlobal(Marshal.SizeOf(failureActions))
            If infoPtr = IntPtr.Zero Then
                Marshal.FreeHGlobal(actionsPtr)
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg4, Marshal.GetLastWin32Error()))
            End If
            Marshal.StructureToPtr(failureActions, infoPtr, False)
            If ChangeServiceConfig2(serviceHandle, 2, infoPtr) = False Then
                Marshal.FreeHGlobal(infoPtr)
                Marshal.FreeHGlobal(actionsPtr)
                Throw New Exception(String.Format(My.Resources.frmServer_Errmsg5, Marshal.GetLastWin32Error()))
            End If
            Marshal.FreeHGlobal(infoPtr)
            Marshal.FreeHGlobal(actionsPtr)
            EventLog.WriteEntry("installservice", "Service modification completed")
        Catch ex As Exception
            EventLog.WriteEntry("installservice", ex.Message)
        Finally
            If serviceHandle <> IntPtr.Zero Then
                CloseServiceHandle(serviceHandle)
            End If
            If serviceControlManager <> IntPtr.Zero Then
                CloseServiceHandle(serviceControlManager)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Asks FormatMessage for the system's text for a Windows error code. The buffer is allocated
    ''' by the call, the text comes from the system tables and inserts are ignored. Language id 0
    ''' leaves the language choice to the system. A zero return means no text was produced, and the
    ''' method throws with the code in the "ERR" message.
    ''' </summary>
    Shared Function GetErrorMessage(ByVal errorCode As Integer) As String
        Dim FORMAT_MESSAGE_ALLOCATE_BUFFER As Integer = &H100
        Dim FORMAT_MESSAGE_IGNORE_INSERTS As Integer = &H200
        Dim FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

        Dim messageSize As Integer = 255
        Dim lpMsgBuf As String = Nothing
        Dim dwFlags As Integer = FORMAT_MESSAGE_ALLOCATE_BUFFER Or FORMAT_MESSAGE_FROM_SYSTEM Or FORMAT_MESSAGE_IGNORE_INSERTS

        Dim ptrlpSource As IntPtr = IntPtr.Zero
        Dim prtArguments As IntPtr = IntPtr.Zero

        Dim retVal As Integer = frmServer.FormatMessage(dwFlags, ptrlpSource, errorCode, 0, lpMsgBuf, messageSize, prtArguments)
        If 0 = retVal Then
            Throw New System.Exception(String.Format(Message("ERR"), errorCode.ToString()))
        End If

        Return lpMsgBuf
    End Function

    Shared Function ValidateW(ByVal UserName As String, ByVal Password As String) As Boolean
        Try
            Dim isValid As Boolean = False
            Dim domain As String = ""
            If UserName.IndexOf("\") <> -1 Then
                ' Split on "\" keeps only the first two parts, so "A\B\C" becomes domain "A" and
                ' user "B".
                Dim up() As String = UserName.Split("\")
                domain = up(0)
                UserName = up(1)
            End If
            Dim ctxType As DirectoryServices.AccountManagement.ContextType = DirectoryServices.AccountManagement.ContextType.Domain
            If domain.Length = 0 Then
                domain = System.Environment.MachineName
                ctxType = DirectoryServices.AccountManagement.ContextType.Machine
            End If
            Using context As New System.DirectoryServices.AccountManagement.PrincipalContext(ctxType, domain)
                isValid = context.ValidateCredentials(UserName, Password)
            End Using
            Return isValid
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

#End Region

#End Region

#Region "Homepage"

    ''' <summary>
    ''' Each homepage link opens the OCR summary dialog modally. The handlers differ only in the
    ''' OCRlist value passed to the constructor, which sets the kind of list shown.
    ''' </summary>
    Private Sub bleFileOCRed_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hleFileOCRed.OpenLink
        Try
            Dim OcrSummary As New frmOCRSummary(frmOCRSummary.OCRlist.FileOCRed)
            OcrSummary.ShowDialog()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub hleNotmarkedOCR_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hleNotmarkedOCR.OpenLink
        Try
            Dim OcrSummary As New frmOCRSummary(frmOCRSummary.OCRlist.NotMarkedOCR)
            OcrSummary.ShowDialog()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub bleFailedOCR_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hleFailedOCR.OpenLink
        Try
            Dim OcrSummary As New frmOCRSummary(frmOCRSummary.OCRlist.FailedOCRed)
            OcrSummary.ShowDialog()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub hlePendingOCR_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlePendingOCR.OpenLink
        Try
            Dim OcrSummary As New frmOCRSummary(frmOCRSummary.OCRlist.PendingOCRed)
            OcrSummary.ShowDialog()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the other summary links, with the text-base list kind.
    ''' </summary>
    Private Sub hleTextBase_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hleTextBase.OpenLink
        Try
            Dim OcrSummary As New frmOCRSummary(frmOCRSummary.OCRlist.TextBaseOCR)
            OcrSummary.ShowDialog()
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

#End Region

#Region "All SubTabs"

    ''' <summary>
    ''' Maps the focused node's first-column text to a tab Tag and selects that tab. The texts come
    ''' from resource strings, so matching follows the current UI culture, and "Services" is also
    ''' accepted literally. The Node3, Node14 and Node18 cases expand their node and focus its first
    ''' child. Text matching no case changes nothing.
    ''' </summary>
    Private Sub trvleft_FocusedNodeChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles trvleft.FocusedNodeChanged
        Try
            Select Case e.Node(0).ToString()
                Case My.Resources.frmServer_trvLeft_Node1, "Services"
                    selectTab("SERVICE")

                Case My.Resources.frmServer_trvLeft_Node2
                    selectTab("OCR")

                Case My.Resources.frmServer_trvLeft_Node3
                    selectTab("USER")
                    ' Node3 and Node4 both select "USER", so moving focus to the child keeps the
                    ' same tab.
                    e.Node.ExpandAll()
                    trvleft.SetFocusedNode(e.Node.Nodes.FirstNode)

                Case My.Resources.frmServer_trvLeft_Node4
                    selectTab("USER")

                Case My.Resources.frmServer_trvLeft_Node5
                    selectTab("GROUPS")

                Case My.Resources.frmServer_trvLeft_Node6
                    selectTab("AD")
                Case My.Resources.frmServer_trvLeft_Node7
                    selectTab("PROFILE")
                Case My.Resources.frmServer_trvLeft_Node8
                    selectTab("CLIENT")
                Case My.Resources.frmServer_trvLeft_Node9
                    selectTab("WF")
                Case My.Resources.frmServer_trvLeft_Node10
                    selectTab("AUDITTRAIL")
                Case My.Resources.frmServer_trvLeft_Node11
                    selectTab("OTHER")
                Case My.Resources.frmServer_trvLeft_Node12
                    selectTab("LICENCE")
                Case My.Resources.frmServer_trvLeft_Node13
                    selectTab("ABOUT")
                Case My.Resources.frmServer_trvLeft_Node14 'REPO
                    selectTab("REPOSITORY")
                    e.Node.ExpandAll()
                    trvleft.SetFocusedNode(e.Node.Nodes.FirstNode)
                Case My.Resources.frmServer_trvLeft_Node15
                    selectTab("REPOSITORY")
                Case My.Resources.frmServer_trvLeft_Node16
                    selectTab("EMAILALERT")
                    ' Each time this node is focused, the email alert controls are enabled or
                    ' disabled to match the master checkbox.
                    txtEmailCheckFreq.Enabled = chkEnableEmailAlerts.Checked
                    grpClientEmail.Enabled = chkEnableEmailAlerts.Checked
                    grpServerEmail.Enabled = chkEnableEmailAlerts.Checked
                    grpbroadcast.Enabled = chkEnableEmailAlerts.Checked
                Case My.Resources.frmServer_trvLeft_Node17 'Mail Setup
                    selectTab("EMAILSETUP")
                    ' The mail setup values are loaded again each time this node is focused.
                    LoadEmailAlertSettings()
                Case My.Resources.frmServer_trvLeft_Node18 'Email Alert Global Node
                    selectTab("EMAILALERT")
                    e.Node.ExpandAll()
                    trvleft.SetFocusedNode(e.Node.Nodes.FirstNode)
                Case My.Resources.frmServer_trvLeft_Node19
                    selectTab("BR")
                Case My.Resources.frmServer_trvLeft_Node20
                    selectTab("RESTORE")
                Case My.Resources.frmServer_trvLeft_Node22
                    selectTab("HP")
                Case My.Resources.frmServer_trvLeft_Node23
                    selectTab("FS")
                Case My.Resources.frmServer_trvLeft_Node21
                    selectTab("RT")
                Case My.Resources.frmServer_trvLeft_Node32
                    selectTab("EX")
                Case My.Resources.frmServer_trvLeft_NodeReport
                    selectTab("Reports")
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tab pages in order and selects the first one whose Tag equals the given string,
    ''' then stops. An unknown tag leaves the current page selected. Tag is an Object, so the
    ''' comparison is late-bound.
    ''' </summary>
    Sub selectTab(ByVal tag As String)
        Try
            For Each TAB As DevExpress.XtraTab.XtraTabPage In tcServer.TabPages
                If TAB.Tag = tag Then
                    tcServer.SelectedTabPage = TAB
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

#End Region

End Class
