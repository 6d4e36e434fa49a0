' Shows the server's licensing, service, repository and logged-in user details on the server form,
' reading most values from the application's key under HKLM\Software and from the database through
' objDB. Keys_Display decrypts the stored activation keys with the machine's CpuId and fills the
' license grid. Licensekey fills the license labels and leaves the shared field strNoOfUsers
' holding the user count. Both set cmdActivate.Tag to 2, which stops Licensekey from resizing that
' button again. Each public routine catches its own exceptions, logs them with WriteLogServer and
' shows them only when Show_Error is set.
Imports System.DirectoryServices
Imports System.Data.SqlClient
Imports DevExpress.Utils
Imports System.Management
Imports Microsoft.Win32
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO.Path
Imports DevExpress.XtraGrid.Columns
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.Data.Filtering
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds one grid row per installed key: the main server key, each additional-users key, the
    ''' OCR add-on when the stored flag allows it, and the web key. Every key is decrypted, cut into
    ''' five-character groups and shown joined with " - ".
    ''' </summary>
    Public Sub Keys_Display()
        Try
            Dim intCharCount As Int16
            Dim i As Int16
            Dim dt = licenseTable()
            ' The five slots hold a 25-character key. The array is reused for every row, so a
            ' decrypted key longer than 25 characters overruns it and the Catch below handles the
            ' exception.
            Dim Keysarray(4) As String
            Dim dr As DataRow
            Dim strData As String
            Dim ProductKey As Int16
            Dim strKeyNo As String
            Dim k As Int16
            Dim strEsubstring As String
            Dim strWebSubstring As String
            Dim strDsSubstring As String
            Dim strNoUsers As Int16
            Dim strLicenseOCR As String
            Dim strOCRSubstring As String
            Dim strWebKey As String

            strEsubstring = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY")
            If strEsubstring IsNot Nothing And strEsubstring <> "" Then
                ' Keys are bound to this machine because the CpuId value is passed as the
                ' decryption passphrase. The other arguments are the same fixed values used by
                ' every Decrypt call in this form.
                strDsSubstring = Decrypt(strEsubstring, CpuId, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                dr = dt.NewRow()
                dr("Product Type") = "Melranex Server"
                intCharCount = 0
                ' Splits the key into five-character groups. For example, a 25-character key gives
                ' groups starting at positions 1, 6, 11, 16 and 21, and these fill slots 0 to 4.
                For k = 1 To strDsSubstring.Trim.Length Step 5
                    Keysarray(intCharCount) = Mid(strDsSubstring, k, 5)
                    intCharCount = intCharCount + 1
                Next
                dr("Activation Key") = String.Join(" - ", Keysarray)
                ' The user count is hidden in four key characters, chosen by edition and NFR
                ' status. Each character's code is lowered by an offset (18, 20 or 21), turned
                ' back into a character and read with Val. The four digits are then combined as
                ' thousands, hundreds, tens and units. For example, digits 0, 2, 5 and 0 give 250.
                If NFR = False Then
                    If blnEnterpriseEdition Then
                        ' Val returns 0 for a character that is not a digit. The Double result is
                        ' narrowed into the Int16 variable.
                        strNoUsers = Val(Chr(Asc(Mid(Keysarray(2), 3, 1)) - 18))
                        strNoUsers = strNoUsers * 1000 + 100 * Val(Chr(Asc(Mid(Keysarray(1), 4, 1)) - 18)) + 10 * Val(Chr(Asc(Mid(Keysarray(3), 4, 1)) - 18)) + Val(Chr(Asc(Mid(Keysarray(4), 4, 1)) - 18))
                    Else
                        strNoUsers = Val(Chr(Asc(Mid(Keysarray(4), 4, 1)) - 20))
                        strNoUsers = strNoUsers * 1000 + 100 * Val(Chr(Asc(Mid(Keysarray(3), 4, 1)) - 20)) + 10 * Val(Chr(Asc(Mid(Keysarray(1), 5, 1)) - 20)) + Val(Chr(Asc(Mid(Keysarray(0), 4, 1)) - 20))
                    End If
                Else
                    strNoUsers = Val(Chr(Asc(Mid(Keysarray(4), 5, 1)) - 21))
                    strNoUsers = strNoUsers * 1000 + 100 * Val(Chr(Asc(Mid(Keysarray(4), 4, 1)) - 21)) + 10 * Val(Chr(Asc(Mid(Keysarray(1), 1, 1)) - 21)) + Val(Chr(Asc(Mid(Keysarray(0), 3, 1)) - 21))
                End If

                dr("# of users") = strNoUsers
                dt.Rows.Add(dr)
                cmdActivate.Tag = 2
            End If

            ' "Key#" is one more than the number of additional keys, which are stored as DVSB1 up
            ' to DVSB(Key#-1). A value of 1 or less adds no rows.
            ProductKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Key#")
            For i = 1 To ProductKey - 1
                strData = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSB" & i)
                strKeyNo = Decrypt(strData, CpuId, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                dr = dt.NewRow()
                dr("Product Type") = "Additional Users"
                intCharCount = 0
                For k = 1 To strKeyNo.Trim.Length Step 5
                    Keysarray(intCharCount) = Mid(strKeyNo, k, 5)
                    intCharCount = intCharCount + 1
                Next
                dr("Activation Key") = String.Join(" - ", Keysarray)
                If NFR = False Then
                    If blnEnterpriseEdition Then
                        ' This writes to the shared field strNoOfUsers rather than the local
                        ' variable, so after the loop the field holds the count from the last
                        ' additional key. In the formula, the thousands digit is counted once more
                        ' on top of the four-digit value. For example, digits 1, 0, 0 and 0 give
                        ' 1001.
                        strNoOfUsers = Val(Chr(Asc(Mid(Keysarray(2), 3, 1)) - 18))
                        strNoOfUsers = strNoOfUsers + (strNoOfUsers * 1000 + 100 * Val(Chr(Asc(Mid(Keysarray(1), 4, 1)) - 18))) + 10 * Val(Chr(Asc(Mid(Keysarray(3), 4, 1)) - 18)) + Val(Chr(Asc(Mid(Keysarray(4), 4, 1)) - 18))
                    Else
                        strNoOfUsers = Val(Chr(Asc(Mid(Keysarray(4), 4, 1)) - 20))
                        strNoOfUsers = strNoOfUsers + (strNoOfUsers * 1000 + 100 * Val(Chr(Asc(Mid(Keysarray(3), 4, 1)) - 20)) + 10 * Val(Chr(Asc(Mid(Keysarray(1), 5, 1)) - 20)) + Val(Chr(Asc(Mid(Keysarray(0), 4, 1)) - 20)))
                    End If
                Else
                    strNoOfUsers = Val(Chr(Asc(Mid(Keysarray(4), 5, 1)) - 21))
                    strNoOfUsers = strNoOfUsers + (strNoOfUsers * 1000 + 100 * Val(Chr(Asc(Mid(Keysarray(4), 4, 1)) - 21))) + 10 * Val(Chr(Asc(Mid(Keysarray(1), 1, 1)) - 21)) + Val(Chr(Asc(Mid(Keysarray(0), 3, 1)) - 21))
                End If
                dr("# of users") = strNoOfUsers
                dt.Rows.Add(dr)
            Next i
            Dim strFlag As String = Registry.LocalMachine.OpenSubKey("Software\SYSDSBK").GetValue("OFLAG")
            ' The OFLAG value is decrypted with a fixed passphrase instead of CpuId, so it does
            ' not depend on the machine. Only "THREE" adds the OCR row. "ONE", "TWO" and any other
            ' value all go straight on to the web key.
            strFlag = Decrypt(strFlag, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            Select Case strFlag
                Case "ONE"
                Case "TWO"
                    GoTo pass
                Case "THREE"
                    strLicenseOCR = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("OCRKey")
                    If strLicenseOCR IsNot Nothing And strLicenseOCR <> "" Then
                        dr = dt.NewRow()
                        strOCRSubstring = Decrypt(strLicenseOCR, CpuId, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                        dr("Product Type") = "OCR Add-on"
                        dr("# of users") = "All"
                        intCharCount = 0
                        For k = 1 To strOCRSubstring.Trim.Length Step 5
                            Keysarray(intCharCount) = Mid(strOCRSubstring, k, 5)
                            intCharCount = intCharCount + 1
                        Next
                        dr("Activation Key") = String.Join(" - ", Keysarray)
                        dt.Rows.Add(dr)
                    End If
            End Select
pass:
            strWebKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBWEBKEY")
            ' The web key row has no user digits and always shows "All" users.
            If strWebKey IsNot Nothing And strWebKey <> "" Then
                strWebSubstring = Decrypt(strWebKey, CpuId, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                If strWebSubstring IsNot Nothing Then

                    dr = dt.NewRow()
                    dr("Product Type") = "Melranex Web"
                    intCharCount = 0

                    For k = 1 To strWebSubstring.Trim.Length Step 5
                        Keysarray(intCharCount) = Mid(strWebSubstring, k, 5)
                        intCharCount = intCharCount + 1
                    Next
                    dr("Activation Key") = String.Join(" - ", Keysarray)
                    dr("# of users") = "All"
                    dt.Rows.Add(dr)
                End If
            End If
            ' The columns are set up only after binding, because the grid creates them from the
            ' DataTable's column names.
            gcLicense.DataSource = dt
            gvLicense.Columns.Item("Product Type").Width = 50
            gvLicense.Columns.Item("Activation Key").Width = 90
            gvLicense.Columns.Item("# of Users").Width = 25
            gvLicense.Columns.Item("Product Type").Caption = My.Resources.Resources.Grid_Cap_ProdType
            gvLicense.Columns.Item("Activation Key").Caption = My.Resources.Resources.Grid_Cap_Actkey
            gvLicense.Columns.Item("# of Users").Caption = My.Resources.Resources.Grid_Cap_NoUsers

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the license panel. In trial mode it shows the trial product, 10 users and the days
    ''' left, then stops. Otherwise it refreshes the user count and, for the default option "S",
    ''' shows the registered name and the formatted main key.
    ''' </summary>
    Public Sub Licensekey(Optional ByVal strOption As String = "S")
        Try

            Dim strProductKey As String
            Dim shtThreadCoiunt As Int16
            Dim strKeys As String
            Dim strLicense As String
            Dim strVkstring As String
            Dim KeysArr(4) As String
            Dim Positon As Int16
            strLicense = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBREG")

            ' DVSBREG holds the registration text, encrypted with the fixed passphrase rather than
            ' CpuId.
            If strLicense <> "" Then
                strLicense = Decrypt(strLicense, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            End If


            ' Counts USERMASTER rows whose DELFLAG is '1'.
            lblUserLogin.Text = objDB.cmdExecuteScalar("SELECT COUNT(USERID) FROM USERMASTER WHERE DELFLAG='1'", False)

            If blnTrail = True Then
                Dim ProductName As String = "Melranex Small Business"
                If blnEnterpriseEdition = True Then
                    ProductName = "Melranex Enterprise"
                End If
                lblLicense.Text = String.Format(My.Resources.frmServer_lblLicense_Text, ProductName)
                lblUser.Text = 10
                lblDays.Text = leftDays
                cmdOCRActivate.Enabled = False
                Exit Sub
            Else
                cmdOCRActivate.Enabled = True
            End If
            ' UserCount runs before strNoOfUsers is read below.
            UserCount()
            strNoOfUsers = strNoOfUsers + Positon
            If strOption = "S" Then
                lblDaysRemaing.Visible = False
                lblDays.Visible = False
                lblLicense.Text = strLicense
                strProductKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY")
                strKeys = Decrypt(strProductKey, CpuId, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                ' Substring needs at least 25 decrypted characters. A shorter key raises an
                ' exception, which the Catch handles, and the labels after this point are then
                ' left as they were.
                KeysArr(0) = strKeys.Substring(0, 5)
                KeysArr(1) = strKeys.Substring(5, 5)
                KeysArr(2) = strKeys.Substring(10, 5)
                KeysArr(3) = strKeys.Substring(15, 5)
                KeysArr(4) = strKeys.Substring(20, 5)
                lblkey.Text = String.Join(" - ", KeysArr)
            End If
            lblUser.Text = CStr(strNoOfUsers)
            strVkstring = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY")
            ' With no main key stored, the purchase link and the activate button are left
            ' unchanged.
            If strVkstring Is Nothing Then
                Exit Sub
            ElseIf strVkstring = "" Then
                Exit Sub
            End If
            shtThreadCoiunt = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Key#")
            hplnkPurchase.Text = My.Resources.frmServer_hplnkPurchase_Text
            ' Tag is compared with the string "1", and the button is widened and moved left only
            ' in that state. Setting Tag to 2 here and in Keys_Display means the resize is not
            ' repeated unless Tag is set back to "1".
            If cmdActivate.Tag = "1" Then
                cmdActivate.Width = cmdActivate.Width + 25
                cmdActivate.Location = New Point(cmdActivate.Location.X - 20, cmdActivate.Location.Y)
            End If
            cmdActivate.Tag = 2
            lblDaysRemaing.Visible = False
            lblDays.Visible = False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the shared docsFileServer controller on each call. If the file server service is
    ''' stopped or stopping, it hides the tabs with ShowTab(False) and updates the tray icon.
    ''' Reading Status for a service that is not installed throws, and the Catch logs it.
    ''' </summary>
    Public Sub CheckService()
        docsFileServer = New ServiceController("MelranexFileServer")
        Try
            docsFileServer.Refresh()
            If docsFileServer.Status = ServiceControllerStatus.Stopped OrElse docsFileServer.Status = ServiceControllerStatus.StopPending Then
                ShowTab(False)
                RefreshIcon()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub chkStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The "Alluser" setting chooses the Run key: the machine-wide one in HKLM when it is
            ' True, otherwise the current user's one. The value is first set to empty and then
            ' overwritten.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("Alluser") = True Then
                Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True).SetValue("DVSMBSvr", "")
            Else
                Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True).SetValue("DVSMBSvr", "")
            End If

            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("Alluser") = True Then
                ' The command line quotes both the executable path and the "S" argument, so paths
                ' that contain spaces still start correctly.
                Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True).SetValue("DVSMBSvr", """" & Application.StartupPath & "\dvSvrMgr.exe"" ""S""")
            Else
                Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True).SetValue("DVSMBSvr", """" & Application.StartupPath & "\dvSvrMgr.exe"" ""S""")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows the SQL instance and database as "instance\database", together with the document
    ''' repository folder, all read from the registry. The values are also kept in the shared fields
    ''' sqlInstanceName and DBName.
    ''' </summary>
    Public Sub Repository()
        Try

            sqlInstanceName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName")
            DBName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName")
            If blnSQLhandleByUS Then
                lblP12.Text = My.Resources.frmServer_lblP12_Text
            Else
                lblP12.Text = My.Resources.frmServer_lblP12_Text1
            End If
            lblRealtimeNote.Text = Message("ER5")
            txtDatabase.Text = sqlInstanceName & "\" & DBName
            txtRepository.Text = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation")
            ' Places the browse button 5 pixels to the right of the repository text box and 2
            ' pixels above its top edge.
            cmdRepLocation.Location = New Point(txtRepository.Location.X + txtRepository.Width + 5, txtRepository.Location.Y)
            cmdRepLocation.Top = txtRepository.Top - 2
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Lists the users whose LOGIN flag is '1'. The SQL CASE turns the LOGINFROM codes '0' and '1'
    ''' into localized captions; any other code shows as NULL.
    ''' </summary>
    Public Sub UserList()
        Dim dsUserList As DataSet
        Try

            ' The captions are inserted straight into the SQL text, so the LOGINFROM comparison
            ' below must use the same resource string.
            dsUserList = objDB.cmdDataset("SELECT USERNAME,COMPUTERNAME,IPADDRESS,LOGINTIME,CASE LOGINFROM WHEN '0' THEN '" & My.Resources.frmServer_gvUserList_Caption2 & "' WHEN '1' THEN '" & My.Resources.frmServer_gvUserList_Caption1 & "' END LOGINFROM,USERID FROM USERMASTER WHERE LOGIN='1'")

            gdUserList.DataSource = dsUserList.Tables(0)
            gvUserList.Columns.Item(0).Caption = My.Resources.frmServer_gvUserList_Col0_Cap
            gvUserList.Columns.Item(1).Caption = My.Resources.frmServer_gvUserList_Col1_Cap
            gvUserList.Columns.Item(2).Caption = My.Resources.frmServer_gvUserList_Col2_Cap
            gvUserList.Columns.Item(3).Caption = My.Resources.frmServer_gvUserList_Col3_Cap
            gvUserList.Columns.Item(4).Caption = My.Resources.frmServer_gvUserList_Col4_Cap
            ' A VisibleIndex of -1 hides USERID while keeping it in the data source for other code
            ' to read.
            gvUserList.Columns.Item(5).VisibleIndex = -1
            gvUserList.Columns.Item(3).DisplayFormat.FormatType = FormatType.DateTime
            gvUserList.Columns.Item(3).DisplayFormat.FormatString = My.Resources.FullDateFormat
            gvUserList.Columns.Item(2).Width = 90

            ' Delete is available only when the focused user logged in from the source whose
            ' caption is Caption1's opposite, i.e. not Caption1. It is off when the list is empty.
            If gvUserList.RowCount > 0 Then
                If gvUserList.GetRowCellValue(gvUserList.FocusedRowHandle, "LOGINFROM") = My.Resources.frmServer_gvUserList_Caption1 Then
                    btnDelete.Enabled = False
                Else
                    btnDelete.Enabled = True
                End If
            Else
                btnDelete.Enabled = False
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
