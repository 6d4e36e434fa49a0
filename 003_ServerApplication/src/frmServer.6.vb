' Handles two tabs of the server settings form. The email-alert tab checks the recipient list and
' export-count threshold, then saves four alert settings through UpdateAlertFlag. The OCR tab
' works out an OCR status from registry values decrypted with Decrypt, and switches the OCR
' Windows service on or off. The sender and recipient boxes show grey italic hint text that is
' cleared on focus, and the Apply handler treats that hint as an empty box. OCR option controls
' write to the server registry key on every change; the service start mode goes through WMI, while
' the running state goes through the docsOCR controller.
Option Explicit On

Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.ServiceProcess
Imports System.Management
Imports System.DirectoryServices.AccountManagement
Imports System.Drawing.Imaging
Imports DVCommon.ModMain
Imports DBOperation.ModMain
Imports System.Data.SqlClient


Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Email Alert"

    ''' <summary>
    ''' Checks the form, then saves the settings. Only when every save succeeds does it flag the
    ''' SMTP change in the registry and reload the flags with RefreshEmailAlertFlags.
    ''' </summary>
    Private Sub btnApplyEmailAlert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApplyEmailAlert.Click
        Try

            ' Stays False unless one of the UpdateAlertFlag calls below returns False.
            Dim bFlag As Boolean
            ' The grey hint text that txtTO_Leave puts back counts as no recipient.
            If txtTO.Text.Trim = "" Or txtTO.Text = My.Resources.frmServer_txtTO_Text Then
                XtraMessageBox.Show(Message("EA6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtTO.Focus()
                Exit Sub
            End If

            'verification of Valid Email Addresses
            Dim sToAddressArr() As String = txtTO.Text.Split(",")
            For index As Int16 = 0 To sToAddressArr.Length - 1
                If IsValidEmailAddress(sToAddressArr(index)) = False Then
                    XtraMessageBox.Show(Me, Message("LC7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtTO.Focus()
                    Exit Sub
                End If
            Next

            'checking txtExpDocCount
            If chkAlertExport.Checked Then
                ' The count is checked only when export alerts are on. It must be present, numeric
                ' and at least 1: "abc" gets EA4, while "0" or "-3" pass IsNumeric and then get
                ' EA7.
                If txtExpDocCount.Text.Trim = "" Then
                    txtExpDocCount.Focus()
                    XtraMessageBox.Show(Message("EA4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If IsNumeric(txtExpDocCount.Text.Trim) = False Then
                        txtExpDocCount.Focus()
                        XtraMessageBox.Show(Message("EA4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        If Val(txtExpDocCount.Text.Trim) < 1 Then
                            txtExpDocCount.Focus()
                            XtraMessageBox.Show(Message("EA7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The ElseIf chain stops at the first setting that fails to save. Settings after it
            ' are not written, and focus moves to the control of the failed setting.
            If UpdateAlertFlag("EMAILTO", txtTO.Text, DBNull.Value) = False Then
                txtTO.Focus()
                bFlag = True
            ElseIf UpdateAlertFlag("DOCEXPORT", chkAlertExport.Checked, Val(txtExpDocCount.Text)) = False Then
                chkAlertExport.Focus()
                bFlag = True
            ElseIf UpdateAlertFlag("SCHDBKP", chkAlertSchdBkp.Checked, chkAlertSchdBkpFailure.Checked.ToString) = False Then
                chkAlertSchdBkp.Focus()
                bFlag = True
            ElseIf UpdateAlertFlag("SERVICEDOWN", chkAlertServiceDown.Checked, DBNull.Value) = False Then
                chkAlertServiceDown.Focus()
                bFlag = True
            End If

            If bFlag Then
                'show error message
                XtraMessageBox.Show(Message("EA8"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show(Message("EA9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Opening with True makes the key writable. If the key is missing, OpenSubKey
                ' returns Nothing and the call throws into the Catch below.
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("SMTPChanged", "TRUE") 'SMTP changed
                RefreshEmailAlertFlags()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the hint on entry. Testing either the grey colour or the hint text also catches the
    ''' hint set at design time, before any Leave has run.
    ''' </summary>
    Private Sub txtSender_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSender.GotFocus
        If txtSender.ForeColor = Color.LightGray Or txtSender.Text = My.Resources.frmServer_txtSender_Text Then
            txtSender.Text = ""
            txtSender.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            txtSender.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Puts the hint back when the box is left empty or holding only spaces, which the Apply checks
    ''' then treat as blank.
    ''' </summary>
    Private Sub txtSender_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtSender.Leave
        If txtSender.Text.Trim = "" Then
            txtSender.Text = My.Resources.frmServer_txtSender_Text
            txtSender.Font = New Font("Verdana", 8.25!, FontStyle.Italic, GraphicsUnit.Point, CType(0, Byte))
            txtSender.ForeColor = Color.LightGray
        End If
    End Sub

    ''' <summary>
    ''' Same hint handling as the sender box, for the recipient list.
    ''' </summary>
    Private Sub txtTO_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtTO.GotFocus
        If txtTO.ForeColor = Color.LightGray Or txtTO.Text = My.Resources.frmServer_txtTO_Text Then
            txtTO.Text = ""
            txtTO.Font = New Font("Verdana", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            txtTO.ForeColor = Color.Black
        End If
    End Sub

    Private Sub txtTO_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtTO.Leave
        If txtTO.Text.Trim = "" Then
            txtTO.Text = My.Resources.frmServer_txtTO_Text
            txtTO.Font = New Font("Verdana", 8.25!, FontStyle.Italic, GraphicsUnit.Point, CType(0, Byte))
            txtTO.ForeColor = Color.LightGray
        End If
    End Sub

#End Region
#Region "OCR Tab"

    ''' <summary>
    ''' Maps the decrypted OFLAG value to a status string: "ONE" and any unknown value give status1,
    ''' and "TWO" gives status2. "THREE" gives status3 only when OCRKey is present and its
    ''' decryption gives something other than Nothing; otherwise it gives status2. If anything
    ''' throws, the error is logged and the function ends without a Return, so the caller gets
    ''' Nothing.
    ''' </summary>
    Public Function OCR_Status() As String
        Try
            Dim strOCRStatus As String
            Dim strOCRVerify As String
            strOCRStatus = Registry.LocalMachine.OpenSubKey("Software\SYSDSBK").GetValue("OFLAG")
            strOCRStatus = Decrypt(strOCRStatus, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            Select Case strOCRStatus
                Case "ONE"
                    Return My.Resources.frmServer_OCR_status1
                Case "TWO"
                    Return My.Resources.frmServer_OCR_status2
                Case "THREE"
                    strOCRVerify = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("OCRKey")
                    If strOCRVerify <> "" Then
                        ' OCRKey is decrypted with CpuId as the pass phrase, unlike OFLAG above. A
                        ' Nothing result is read as an unverified key.
                        strOCRVerify = Decrypt(strOCRVerify, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                    Else
                        Return My.Resources.frmServer_OCR_status2
                    End If
                    If strOCRVerify IsNot Nothing Then
                        Return My.Resources.frmServer_OCR_status3
                    Else
                        Return My.Resources.frmServer_OCR_status2
                    End If
                Case Else
                    Return My.Resources.frmServer_OCR_status1
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    Public Sub Enable_OCRService()
        Try
            ' Through WMI, a service whose start mode is Disabled is switched to Automatic; any
            ' other start mode is left as it is. Errors are only logged here, never shown.
            Using MO_ocrsvc As New ManagementObject("Win32_Service.Name='MelranexOCRSB'")
            MO_ocrsvc.Get()
            Dim obj As ManagementBaseObject
            If MO_ocrsvc("StartMode").ToString() = "Disabled" Then
                obj = MO_ocrsvc.GetMethodParameters("ChangeStartMode")
                obj("StartMode") = "Automatic"
                Dim outPara As ManagementBaseObject
                outPara = MO_ocrsvc.InvokeMethod("ChangeStartMode", obj, Nothing) 'set Property
            End If
            End Using
            ' Runs after the Using block, so the WMI object is released first. Start_OCRService
            ' only starts the service when it is Stopped.
            Start_OCRService()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub

    Public Sub Disable_OCRService()
        Try
            ' The service is stopped before its start mode is changed. WMI reports automatic start
            ' as "Auto", so only that mode is switched to Disabled, and Manual stays as it is.
            Stop_OCRService()
            Using MO_ocrsvc As New ManagementObject("Win32_Service.Name='MelranexOCRSB'")
            MO_ocrsvc.Get()
            Dim obj As ManagementBaseObject
            If MO_ocrsvc("StartMode").ToString() = "Auto" Then
                obj = MO_ocrsvc.GetMethodParameters("ChangeStartMode")
                obj("StartMode") = "Disabled"
                Dim outPara As ManagementBaseObject
                outPara = MO_ocrsvc.InvokeMethod("ChangeStartMode", obj, Nothing) 'set Property
            End If
            End Using
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub

    Public Sub Start_OCRService()
        Try
            ' Refresh reloads the cached status so the Stopped test sees the current state.
            docsOCR.Refresh()
            If docsOCR.Status = ServiceControllerStatus.Stopped Then
                docsOCR.Start()
                ' Blocks the form until the service reaches Running. After 30 seconds the wait
                ' throws, and the Catch logs it.
                docsOCR.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Public Sub Stop_OCRService()
        Try
            ' Only a Running service is stopped, and the wait below gives up after 30 seconds.
            docsOCR.Refresh()
            If docsOCR.Status = ServiceControllerStatus.Running Then
                docsOCR.Stop()
                docsOCR.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 records the choice, sets automatic start, starts the service and enables the
    ''' dependent controls; index 1 undoes each step. The registry value is written first, and the
    ''' service helpers catch their own errors, so the choice is saved even if the service change
    ''' fails.
    ''' </summary>
    Private Sub rgOCRService_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rgOCRService.SelectedIndexChanged
        Try
            If rgOCRService.SelectedIndex = 0 Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRService", "True")
                Enable_OCRService()
                pnlP21.Enabled = True
                lblP22.Enabled = True

            ElseIf rgOCRService.SelectedIndex = 1 Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRService", "False")
                Disable_OCRService()
                pnlP21.Enabled = False
                lblP22.Enabled = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the check state as a Boolean registry value on every change, including changes made
    ''' by code while loading.
    ''' </summary>
    Private Sub ceOCRPDF_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ceOCRPDF.CheckStateChanged
        Try
            If ceOCRPDF.Checked = True Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRPDFImports", True)

            ElseIf ceOCRPDF.Checked = False Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRPDFImports", False)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box records OCRVerNot. After a Yes to OCR1 and an OK on the warning form, it
    ''' runs OCRVERDELETE with empty parameter lists. Declining either step leaves the value set but
    ''' deletes nothing. Unchecking only clears the value.
    ''' </summary>
    Private Sub ceOCRVer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ceOCRVer.CheckedChanged
        Try
            If ceOCRVer.Checked = True Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRVerNot", True)
                Dim DOR As DialogResult
                DOR = XtraMessageBox.Show(Message("OCR1"), strDVTitleLongServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If DOR = Windows.Forms.DialogResult.Yes Then
                    Dim frmWarn As New frmWarningForm
                    If frmWarn.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        objDB.storeProcedureNonQuery("OCRVERDELETE", New ArrayList, New ArrayList)
                    End If
                    ' Disposed outside the If, so the dialog is released whatever it returned.
                    frmWarn.Dispose()
                End If
            ElseIf ceOCRVer.Checked = False Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRVerNot", False)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Indexes 0, 1 and 2 are stored as OCRRunMode "1", "2" and "3". Any other index, such as -1
    ''' when nothing is selected, writes nothing.
    ''' </summary>
    Private Sub rgOCRProcess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rgOCRProcess.SelectedIndexChanged
        Try
            Select Case rgOCRProcess.SelectedIndex
                Case 0
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRRunMode", "1")
                Case 1
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRRunMode", "2")
                Case 2
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRRunMode", "3")
            End Select
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                Windows.Forms.MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
