' Loads, validates, tests and saves the e-mail alert and SMTP settings shown on the server form.
' LoadEmailAlertSettings fills the controls from the TAGNAME/TAGVAL/TAGPARAM rows of
' dtServerSettings and leaves the SMTP fields read-only. btnSaveSMTP_Click then toggles between an
' edit mode and a save mode. Each saved value goes through UpdateAlertFlag, which writes one row
' through the UPDATESERVERSETTINGS stored procedure. Successful changes also set a SMTPChanged
' marker in the server registry key and call RefreshEmailAlertFlags. LockCheckBoxEvent is shared
' between the loader and chkEnableEmailAlerts_CheckedChanged so that a programmatic load is not
' treated as a user toggle.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Management
Imports DevExpress.XtraEditors
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Set to True just before the loader assigns a checkbox, so a CheckedChanged raised by that
    ''' assignment returns early. The handler that sees True clears it itself. If the value does not
    ''' change, no event fires and the loader clears it on the next line.
    ''' </summary>
    Private LockCheckBoxEvent As Boolean

    ''' <summary>
    ''' Nothing is loaded when dtServerSettings is empty. Every Select reads element 0, so a missing
    ''' tag raises IndexOutOfRangeException. That exception is logged by the Catch, and the settings
    ''' after it are left unloaded.
    ''' </summary>
    Private Sub LoadEmailAlertSettings()
        Try
            If dtServerSettings.Rows.Count > 0 Then
                Dim drServerSetting() As DataRow = dtServerSettings.Select("TAGNAME ='ENABLEEMAILALERT'")

                ' Prevents chkEnableEmailAlerts_CheckedChanged from writing the flag back,
                ' prompting, or clearing the queue while values are only being displayed.
                LockCheckBoxEvent = True
                chkEnableEmailAlerts.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGVAL"))
                LockCheckBoxEvent = False
                btnBroadcast.Enabled = chkEnableEmailAlerts.Checked
                drServerSetting = dtServerSettings.Select("TAGNAME ='CLIENTSIDEALERT'")
                LockCheckBoxEvent = True
                chkClientSideAlert.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGVAL"))
                LockCheckBoxEvent = False

                drServerSetting = dtServerSettings.Select("TAGNAME ='SENDERNAME'")
                txtSenderName.Text = drServerSetting(0).Item("TAGVAL").ToString
                drServerSetting = dtServerSettings.Select("TAGNAME ='SENDEREMAIL'")
                ' An empty stored sender shows the resource hint text in italic light gray and
                ' leaves Tag untouched. ValidSMTPSettings rejects that hint text as if the field
                ' were empty.
                If drServerSetting(0).Item("TAGVAL").ToString = "" Then
                    txtSender.Text = My.Resources.frmServer_txtSender_Text
                    txtSender.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    txtSender.ForeColor = Color.LightGray
                Else
                    ' A real address is shown in regular black, and Tag keeps the stored value.
                    txtSender.Text = drServerSetting(0).Item("TAGVAL").ToString
                    txtSender.Tag = drServerSetting(0).Item("TAGVAL").ToString
                    txtSender.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    txtSender.ForeColor = Color.Black
                End If
                drServerSetting = dtServerSettings.Select("TAGNAME ='EMAILTO'")
                If drServerSetting(0).Item("TAGVAL").ToString = "" Then
                    txtTO.Text = My.Resources.frmServer_txtTO_Text
                    txtTO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    txtTO.ForeColor = Color.LightGray
                Else
                    txtTO.Text = drServerSetting(0).Item("TAGVAL").ToString
                    txtTO.Tag = drServerSetting(0).Item("TAGVAL").ToString
                    txtTO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    txtTO.ForeColor = Color.Black
                End If
                ' The SCHDBKP row carries two flags: TAGVAL for the backup alert and TAGPARAM for
                ' its failure-only option. Setting chkAlertSchdBkp raises its handler, which
                ' enables or disables the failure checkbox to match.
                drServerSetting = dtServerSettings.Select("TAGNAME ='SCHDBKP'")
                chkAlertSchdBkp.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGVAL"))
                chkAlertSchdBkpFailure.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGPARAM"))

                drServerSetting = dtServerSettings.Select("TAGNAME ='SERVICEDOWN'")
                chkAlertServiceDown.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGVAL"))

                ' For DOCEXPORT, TAGPARAM holds the number shown in txtExpDocCount rather than a
                ' flag.
                drServerSetting = dtServerSettings.Select("TAGNAME ='DOCEXPORT'")
                chkAlertExport.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGVAL"))
                txtExpDocCount.Text = drServerSetting(0).Item("TAGPARAM").ToString
                drServerSetting = dtServerSettings.Select("TAGNAME ='SMTPHOST'")
                txtSMTPName.Text = drServerSetting(0).Item("TAGVAL").ToString
                drServerSetting = dtServerSettings.Select("TAGNAME ='SMTPPORTNO'")
                txtPortNo.Text = drServerSetting(0).Item("TAGVAL").ToString
                drServerSetting = dtServerSettings.Select("TAGNAME ='SMTPUSERNAME'")
                txtSMTPUserName.Text = drServerSetting(0).Item("TAGVAL").ToString
                drServerSetting = dtServerSettings.Select("TAGNAME ='SMTPPWD'")
                ' The stored password is encrypted. The Decrypt arguments must stay identical to
                ' the Encrypt arguments in btnSaveSMTP_Click, or the saved value will not
                ' round-trip. An empty value is shown as empty instead of being decrypted.
                If drServerSetting(0).Item("TAGVAL").ToString <> "" Then
                    txtSMTPPwd.Text = Decrypt(drServerSetting(0).Item("TAGVAL").ToString, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                Else
                    txtSMTPPwd.Text = ""
                End If


                drServerSetting = dtServerSettings.Select("TAGNAME ='ENABLEDSSL'")
                chkEnabledSSL.Checked = Convert.ToBoolean(drServerSetting(0).Item("TAGVAL"))
                ' The check frequency comes from the registry, not the settings table. If the key
                ' is absent, OpenSubKey returns Nothing and the resulting exception is logged.
                txtEmailCheckFreq.Text = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("EMAILCHECKFREQ"))

                ' The form ends in view mode. btnSaveSMTP_Click decides between edit and save by
                ' comparing this caption.
                btnSaveSMTP.Text = My.Resources.ButtonCaptionEdit
                txtSenderName.Properties.ReadOnly = True
                txtSender.Properties.ReadOnly = True
                txtSMTPName.Properties.ReadOnly = True
                txtPortNo.Properties.ReadOnly = True
                txtSMTPUserName.Properties.ReadOnly = True
                txtSMTPPwd.Properties.ReadOnly = True
                chkEnabledSSL.Properties.ReadOnly = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in display order. The first failure shows its message, focuses the offending
    ''' control and returns False. Any exception also yields False.
    ''' </summary>
    Private Function ValidSMTPSettings() As Boolean
        Try
            If txtSender.Text.Trim = "" Or txtSender.Text = My.Resources.frmServer_txtSender_Text Then
                XtraMessageBox.Show(Message("EA5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSender.Focus()
                Return False
            End If

            If Not IsValidEmailAddress(txtSender.Text.Trim) Then
                XtraMessageBox.Show(Me, Message("LC7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSender.Focus()
                Return False
            End If

            If txtSMTPName.Text.Trim = "" Then
                XtraMessageBox.Show(Message("EA14"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSMTPName.Focus()
                Return False
            End If
            If txtPortNo.Text.Trim = "" Then
                XtraMessageBox.Show(Message("EA15"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtPortNo.Focus()
                Return False
            End If
            ' IsNumeric only checks that the text parses as a number; no port range is enforced
            ' here.
            If Not IsNumeric(txtPortNo.Text.Trim) Then
                txtPortNo.Focus()
                XtraMessageBox.Show(Message("EA4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If txtSMTPUserName.Text.Trim = "" Then
                XtraMessageBox.Show(Message("EA16"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSMTPUserName.Focus()
                Return False
            End If
            If txtSMTPPwd.Text.Trim = "" Then
                XtraMessageBox.Show(Message("EA17"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSMTPPwd.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a test mail using the current text-box values rather than the stored ones, so unsaved
    ''' edits can be tried before saving.
    ''' </summary>
    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Try
            If ValidSMTPSettings() = False Then
                Return 'Do nothing
            End If

            Dim dlgRecepientAddress As New frmRecepientAddress
            If dlgRecepientAddress.ShowDialog = DialogResult.OK Then
                Dim sEmailBody As String
                ' The body is HTML: a full-width Verdana table cell followed by the resource body
                ' text.
                sEmailBody = "<table width=100% cellspacing=0 border=0 align=Left style=""font-family: verdana; font-size: 90%;color: black"">"
                sEmailBody &= "<tr><td align=left>"
                sEmailBody &= My.Resources.frmServer_Email_body
                Dim strResult As String = clsSendEmail.SendEmail(dlgRecepientAddress.txtEmail.Text, "", "", txtSender.Text, My.Resources.frmServer_Email_Subject, sEmailBody, Nothing, txtSMTPName.Text, txtPortNo.Text, txtSMTPUserName.Text, txtSMTPPwd.Text, chkEnabledSSL.Checked, txtSenderName.Text.Trim)
                ' SendEmail returns an empty string on success; otherwise its returned text is
                ' appended to the failure message.
                If strResult = "" Then
                    XtraMessageBox.Show(Message("EA13"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    XtraMessageBox.Show(Message("EA20") + vbCrLf + strResult, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
            ' Reached whether the dialog was accepted or cancelled.
            dlgRecepientAddress.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' One button serves two modes, chosen by its caption. With the Edit caption, it unlocks the
    ''' fields, switches the caption to Save and returns without validating.
    ''' </summary>
    Private Sub btnSaveSMTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveSMTP.Click
        Try
            Dim blnErrorOccured As Boolean
            If btnSaveSMTP.Text = My.Resources.ButtonCaptionEdit Then
                btnSaveSMTP.Text = My.Resources.ButtonCaptionSave
                txtSenderName.Properties.ReadOnly = False
                txtSender.Properties.ReadOnly = False
                txtSMTPName.Properties.ReadOnly = False
                txtPortNo.Properties.ReadOnly = False
                txtSMTPUserName.Properties.ReadOnly = False
                txtSMTPPwd.Properties.ReadOnly = False
                chkEnabledSSL.Properties.ReadOnly = False
                txtSenderName.Focus()
                Return
            End If

            ' Validation failure keeps the form in edit mode so the user can correct the field
            ' that was focused.
            If ValidSMTPSettings() = False Then
                Return
            End If
            ' The ElseIf chain stops at the first failed write and focuses that field. Rows
            ' written before it stay updated, so a failure can leave the settings partly saved.
            If UpdateAlertFlag("SENDERNAME", txtSenderName.Text.Trim, DBNull.Value) = False Then
                txtSenderName.Focus()
                blnErrorOccured = True
            ElseIf UpdateAlertFlag("SENDEREMAIL", txtSender.Text.Trim, DBNull.Value) = False Then
                txtSender.Focus()
                blnErrorOccured = True
            ElseIf UpdateAlertFlag("SMTPHOST", txtSMTPName.Text.Trim, DBNull.Value) = False Then
                txtSMTPName.Focus()
                blnErrorOccured = True
            ElseIf UpdateAlertFlag("SMTPPORTNO", txtPortNo.Text, DBNull.Value) = False Then
                txtPortNo.Focus()
                blnErrorOccured = True
            ElseIf UpdateAlertFlag("SMTPUSERNAME", txtSMTPUserName.Text, DBNull.Value) = False Then
                txtSMTPUserName.Focus()
                blnErrorOccured = True
            ElseIf UpdateAlertFlag("SMTPPWD", Encrypt(txtSMTPPwd.Text, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192), DBNull.Value) = False Then
                txtSMTPPwd.Focus()
                blnErrorOccured = True
            ElseIf UpdateAlertFlag("ENABLEDSSL", chkEnabledSSL.Checked, DBNull.Value) = False Then
                chkEnabledSSL.Focus()
                blnErrorOccured = True
            End If

            ' Only a fully successful save relocks the fields and restores the Edit caption; after
            ' an error the form stays in edit mode.
            If blnErrorOccured = True Then
                XtraMessageBox.Show(Message("EA3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                XtraMessageBox.Show(Message("EA9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnSaveSMTP.Text = My.Resources.ButtonCaptionEdit
                txtSenderName.Properties.ReadOnly = True
                txtSender.Properties.ReadOnly = True
                txtSMTPName.Properties.ReadOnly = True
                txtPortNo.Properties.ReadOnly = True
                txtSMTPUserName.Properties.ReadOnly = True
                txtSMTPPwd.Properties.ReadOnly = True
                chkEnabledSSL.Properties.ReadOnly = True

                ' Opened writable. The key must already exist, or OpenSubKey returns Nothing and
                ' the exception goes to the Catch.
                Using rkServer As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                    rkServer.SetValue("SMTPChanged", "TRUE")
                End Using
                RefreshEmailAlertFlags()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub lnkBroadcastEmail_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs)
    End Sub

    ''' <summary>
    ''' Handles both user toggles and the handler's own programmatic resets. Assigning Checked
    ''' inside this method raises it again before the assignment returns.
    ''' </summary>
    Private Sub chkEnableEmailAlerts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableEmailAlerts.CheckedChanged
        Try
            ' The loader assigned the checkbox, so nothing is saved or prompted. The flag is
            ' cleared here so the next real click is handled.
            If LockCheckBoxEvent = True Then
                LockCheckBoxEvent = False
                Return
            End If
            If chkEnableEmailAlerts.Checked = True Then
                If SMTPSettings.SMTPHost = "" Then
                    XtraMessageBox.Show(Message("EA2"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    chkEnableEmailAlerts.Checked = False
                    Return
                Else
                    txtEmailCheckFreq.Enabled = True
                    grpClientEmail.Enabled = True
                    grpServerEmail.Enabled = True
                    grpbroadcast.Enabled = True
                    ' A blank frequency defaults to 5. Val takes the leading number, so "10"
                    ' stores 10 and non-numeric text stores 0.
                    If txtEmailCheckFreq.Text.Trim = "" Then
                        txtEmailCheckFreq.Text = "5"
                    End If
                    Using rkServer As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                        rkServer.SetValue("EMAILCHECKFREQ", Val(txtEmailCheckFreq.Text))
                        rkServer.SetValue("SMTPChanged", "TRUE")
                    End Using

                    ' The registry values are written before the flag update. If the update fails,
                    ' the frequency stays changed and the checkbox stays checked, with only an
                    ' error shown.
                    If UpdateAlertFlag("ENABLEEMAILALERT", chkEnableEmailAlerts.Checked, DBNull.Value) = False Then
                        chkEnableEmailAlerts.Focus()
                        XtraMessageBox.Show(Message("EA8"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        Using rkServer As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                            rkServer.SetValue("SMTPChanged", "TRUE")
                        End Using

                        RefreshEmailAlertFlags()
                    End If
                End If
            Else
                ' Disabling asks first. Yes deletes every row in EMAILALERTQUEUE, disables the
                ' alert groups and stores the flag as "False". With no host set, unchecking
                ' changes nothing stored.
                If SMTPSettings.SMTPHost <> "" Then
                    If XtraMessageBox.Show(Message("EA19"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        objDB.cmdExecuteNonQuery("DELETE FROM EMAILALERTQUEUE", Nothing, Nothing, Nothing, Nothing)

                        txtEmailCheckFreq.Enabled = False
                        grpClientEmail.Enabled = False
                        grpServerEmail.Enabled = False
                        grpbroadcast.Enabled = False

                        If UpdateAlertFlag("ENABLEEMAILALERT", chkEnableEmailAlerts.Checked, DBNull.Value) = False Then
                            chkEnableEmailAlerts.Focus()
                            XtraMessageBox.Show(Message("EA8"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            Using rkServer As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                                rkServer.SetValue("SMTPChanged", "TRUE")
                            End Using

                            RefreshEmailAlertFlags()
                        End If
                    Else
                        ' No re-checks the box, which re-enters this handler through the checked
                        ' branch. That run writes the registry values and the enabled flag again.
                        chkEnableEmailAlerts.Checked = True
                    End If
                End If
            End If
            ' Broadcast follows the final checkbox state, including any reset made above.
            btnBroadcast.Enabled = chkEnableEmailAlerts.Checked
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The failure-only option is meaningful only when scheduled-backup alerts are on.
    ''' </summary>
    Private Sub chkAlertSchdBkp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlertSchdBkp.CheckedChanged
        chkAlertSchdBkpFailure.Enabled = chkAlertSchdBkp.Checked
    End Sub

    ''' <summary>
    ''' Writes one settings row and returns True unless the call throws; any error is logged and
    ''' reported as False. The TAGNAME, TAGVAL and TAGPARAM names and values must stay in matching
    ''' positions because they are passed as parallel lists. Every caller here passes DBNull.Value
    ''' for TAGPARAM.
    ''' </summary>
    Private Function UpdateAlertFlag(ByVal tagnm As String, ByVal tagval As String, ByVal tagparam As Object) As Boolean
        Try
            ' arrParam and arrValue are not locals of this method. Replacing them with new lists
            ' drops values left over from any earlier call, which makes the following Clear calls
            ' redundant.
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Clear()
            arrValue.Clear()
            arrParam.Add("TAGNAME")
            arrValue.Add(tagnm)
            arrParam.Add("TAGVAL")
            arrValue.Add(tagval)
            arrParam.Add("TAGPARAM")
            arrValue.Add(tagparam)

            objDB.storeProcedureNonQuery("UPDATESERVERSETTINGS", arrParam, arrValue)
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function


End Class
