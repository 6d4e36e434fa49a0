' Drives the database step of the server setup wizard and its final commit. Two radio groups act
' as exclusive choices between installing a new local SQL Server instance and using an existing
' one. Each group's handler clears the other group and swaps the visible panel. For an existing
' instance the user picks a server and verifies the credentials to fill the database list. Only
' then does page validation accept the page, because picking a server makes the list read-only
' again until it is reloaded. Validation sets flags such as blnFileStreamExist, which the summary
' commit writes to the registry before it shows the setup status dialog.
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.DirectoryServices.AccountManagement
Imports GdPicture
Imports DVCommon

Partial Public Class frmSetup
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Returns True only when the chosen database option passes every check. Each failure shows or
    ''' logs its reason and returns False, and any exception is logged and also gives False. On the
    ''' existing-instance path the checks go from quick field tests to server queries, and the later
    ''' steps change the server (file stream, CLR components, login), so their order matters.
    ''' </summary>
    Private Function wpdatabase_PageValidating() As Boolean
        Try
            Dim blnFTStatus As Boolean

            If Me.rgdatabaseMelranexInstance.SelectedIndex = 0 Then 'if a new SQL instance is selected then check for SA password
                ' Both SA password boxes must be filled after trimming. The equality test below
                ' compares the untrimmed text, so a trailing space in only one box fails it.
                If Trim(Me.txtSApwd.Text) = "" OrElse Trim(Me.txtSApwdreconfirm.Text) = "" Then
                    XtraMessageBox.Show(Message("SE7"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
                If Me.txtSApwd.Text <> Me.txtSApwdreconfirm.Text Then
                    XtraMessageBox.Show(Message("SE4"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
            ElseIf Me.rgdatabaseExistInstance.SelectedIndex = 0 Then 'if existing instance is selected then chk the SA password 
                ' The existing-instance path needs the server name, the password used by
                ' hyVerifyPwd, and a loaded database list.
                If Trim(Me.txtInstanceName.Text) = "" Then
                    XtraMessageBox.Show(Message("SE9"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Return (False)
                End If
                If Trim(Me.txtpwd.Text) = "" Then
                    XtraMessageBox.Show(Message("SE7"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK)
                    Return (False)
                End If
                ' The list stays read-only until hyVerifyPwd loads it, and hlGetInstance makes it
                ' read-only again when a new server is picked, so this check forces a fresh load
                ' for the current server.
                If Me.ledatabase.Properties.ReadOnly Then
                    XtraMessageBox.Show(Message("SE17"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK)
                    Return (False)
                End If

                If blnNotEmptyDb = True Then
                    XtraMessageBox.Show(Message("SE20"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Return (False)
                End If


                ' This second password pair is the administrator password that the summary commit
                ' stores as both Adminpwd and DVSBSa.
                If Trim(Me.txtDOCSSApwd.Text) = "" OrElse Trim(Me.txtReDOCSSApwd.Text) = "" Then
                    XtraMessageBox.Show(Message("SE31"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
                If Me.txtDOCSSApwd.Text <> Me.txtReDOCSSApwd.Text Then
                    XtraMessageBox.Show(Message("SE32"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    ' Exit Function leaves the Boolean result at its default of False, so a
                    ' mismatch rejects the page just like the other returns.
                    Exit Function
                End If
                ' Length is counted after trimming, so "  abc12 " (five characters once trimmed)
                ' is rejected.
                If Me.txtDOCSSApwd.Text.Trim.Length < 6 Then
                    XtraMessageBox.Show(Message("SE33"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
                ' When blnGotoDBempyfuncion is False, the emptiness check runs here. The page is
                ' rejected only if chkEmpty_DB returns False and blnNotEmptyDb is set, so a False
                ' result with the flag clear lets validation continue.
                If blnGotoDBempyfuncion = False Then
                    If Not chkEmpty_DB() AndAlso blnNotEmptyDb Then Return False
                End If


                ' Only a version number above 9 continues to the server setup steps. A result of 0
                ' is rejected without a message here, and any other value up to 9 shows SE37.
                Dim DBVer As Integer = getDBVersion(Me.txtInstanceName.Text.Trim, Me.txtpwd.Text.Trim, Me.txtDBUser.Text.Trim)
                If DBVer > 9 Then
                    Dim serverName As String
                    ' For a named instance such as "HOST\INST", Split gives {"HOST", "INST"} and
                    ' the part after the backslash goes to enableFileStream. A plain server name
                    ' skips this call.
                    If Me.txtInstanceName.Text.ToString.Contains("\") Then
                        Dim objSplit As String() = Me.txtInstanceName.Text.ToString.Split("\")
                        serverName = objSplit(1).ToString
                        enableFileStream(serverName)
                    End If

                    ' The result code picks a branch: 1 rejects the page, 2 marks an existing file
                    ' stream for reuse, 3 is logged and rejects, and 4 or any other value lets
                    ' validation continue.
                    Dim i As Integer = chkFileStreamStatus(Me.txtInstanceName.Text.Trim, Me.txtpwd.Text.Trim, Me.ledatabase.EditValue.ToString.Trim(), Me.txtDBUser.Text.Trim)

                    If i = 1 Then
                        XtraMessageBox.Show(Message("SE29"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        Return False
                    ElseIf i = 2 Then
                        ' This flag is written to the registry as FileStreamExist when the summary
                        ' page commits.
                        blnFileStreamExist = True
                        WriteLogServer("Selected database already contains Melranex filestream. Melranex will automatically attached the existing filestream")
                    ElseIf i = 3 Then
                        WriteLogServer("error while configure filestream")
                        Return False
                    ElseIf i = 4 Then
                        WriteLogServer("Filestream status return 4")
                    End If

                    ' Full-text support must be available on the instance, or the page is rejected
                    ' with SE34.
                    blnFTStatus = chkFullTextStatus(Me.txtInstanceName.Text.Trim, Me.txtpwd.Text.Trim, Me.txtDBUser.Text.Trim)

                    If blnFTStatus = False Then
                        XtraMessageBox.Show(Message("SE34"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        Return False
                    End If

                    ' Runs before the login is created. A False from the login creation call below
                    ' is the last way this path can reject the page.
                    CLR_SMO_installation()

                    If createMelranexLogin() = False Then
                        Return False
                    End If
                Else
                    If DBVer <> 0 Then
                        XtraMessageBox.Show(Message("SE37"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    End If
                    Return False
                End If
            Else
                ' Reached when neither radio group has index 0, meaning no database option has
                ' been chosen.
                XtraMessageBox.Show(Message("SE10"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                Return False
            End If

            Return True

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Commits the wizard. It derives the instance, database, user, passwords and data folder from
    ''' the chosen option and writes them under the server key in HKEY_LOCAL_MACHINE. It then opens
    ''' the status dialog modally, and setup continues there.
    ''' </summary>
    Private Sub wpSummary_PageCommit(sender As Object, e As System.EventArgs) Handles wpSummary.PageCommit

        Try

            Dim fileDBname As String
            Dim filepwd As String

            Dim DBPath As String

            Dim arrSql As New ArrayList
            Dim DBuser As String
            Dim DVSBSa As String
            Dim DVSQLInstance As String


            ' Both branches fill the same variables. filepwd becomes SAPwd in the registry, and
            ' DVSBSa becomes both Adminpwd and DVSBSa.
            If Me.rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                blnInstallDBbyUs = True
                filepwd = Trim(Me.txtSApwd.Text.Trim())
                ' A new instance is always this machine's, "localhost\Melranex", with database "DVSB"
                ' and user "sa" (Mono resolves the host's own name to its network address, which
                ' the SQL Server on loopback does not listen on).
                DVSQLInstance = "localhost\Melranex"
                fileDBname = "DVSB"
                DVSBSa = Trim(Me.txtSApwd.Text.Trim)
                DBuser = "sa"
            ElseIf Me.rgdatabaseExistInstance.SelectedIndex = 0 Then
                blnInstallDBbyUs = False

                ' For an existing instance, the instance, database and user come straight from the
                ' page that wpdatabase_PageValidating accepted.
                filepwd = Trim(Me.txtpwd.Text.Trim())
                DVSQLInstance = Me.txtInstanceName.Text
                fileDBname = Me.ledatabase.EditValue.ToString.Trim()
                DVSBSa = Trim(Me.txtDOCSSApwd.Text.Trim)

                DBuser = Me.txtDBUser.Text.Trim
            End If


            ' Uses the flag set just above, which the radio handlers also keep in step with the
            ' selection.
            If blnInstallDBbyUs = True Then
                ' Appends the data folder with exactly one separator: "D:\Docs\" and "D:\Docs"
                ' both give "D:\Docs\DVSB Data".
                DBPath = IIf(Me.txtDocsLoc.Text.Trim.ToString.EndsWith("\"), Me.txtDocsLoc.Text.Trim & "DVSB Data", Me.txtDocsLoc.Text.Trim & "\DVSB Data")
            Else
                ' For an existing database, the folder is derived from the path that getDBPath
                ' reports for the selected database.
                DBPath = getDBPath(Me.txtInstanceName.Text.Trim, Me.txtpwd.Text.Trim, Me.ledatabase.EditValue.ToString.Trim(), "DB", Me.txtDBUser.Text.Trim, False)
                ' Keeps everything before the last backslash or slash, so "E:\SQLData\Docs.mdf"
                ' becomes "E:\SQLData". A path with neither separator makes LastIndexOfAny return
                ' -1, Substring then throws, and the Catch logs it.
                DBPath = DBPath.Substring(0, DBPath.LastIndexOfAny({"\"c, "/"c}))

            End If


            ' The form stays disabled during the registry writes and the modal status dialog. It
            ' is re-enabled after that dialog closes, or when a step before fails.
            Me.Enabled = False

            ' CreateSubKey opens the key if it exists or creates it, so each line works on both
            ' fresh and existing installs. Writing under HKEY_LOCAL_MACHINE needs administrative
            ' rights, and an exception here jumps to the Catch, which re-enables the form.
            ' Booleans passed to SetValue are stored in their string form, "True" or "False".
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("InstallDBbyUs", blnInstallDBbyUs)
            ' All three passwords are encrypted with the same Encrypt arguments, so whatever reads
            ' them back must use matching ones.
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("SAPwd", Encrypt(Trim(filepwd), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("Adminpwd", Encrypt(Trim(DVSBSa), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("SQLInstanceName", DVSQLInstance)
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DBName", fileDBname)
            ' blnDBExists is not changed in this part of the class; whatever value it holds at
            ' commit time is stored.
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DBExists", blnDBExists)
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DocsLocation", DBPath)
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("FileStreamExist", blnFileStreamExist)

            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DVSBSa", Encrypt(Trim(DVSBSa), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DBUser", DBuser)
            ' Records the setup version and, on the next line, the current culture name, such as
            ' "en-US".
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("version", "5.7.1025")
            Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("LNCULTURE", Application.CurrentCulture.Name)

            ' A new status dialog is made on each commit. The firewall checkbox value is handed
            ' over before ShowDialog, which blocks until the dialog closes.
            frmSetupStatus = New setupStatus
            frmSetupStatus.blnFireWall = chkFW.Checked
            frmSetupStatus.ShowDialog()
            Me.Enabled = True

        Catch ex As Exception
            ' If the failure came after the dialog was created, the dialog is closed before the
            ' form is re-enabled.
            If frmSetupStatus IsNot Nothing Then frmSetupStatus.Close()
            Me.Enabled = True
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If

        End Try

    End Sub

    'rgDatabase
    Private Sub rgdatabaseInstance_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rgdatabaseMelranexInstance.SelectedIndexChanged

        Try

            ' Choosing index 0 (new instance) clears the other group to -1, moves that group 5
            ' pixels below the SA panel, and shows only the SA password panel. Other indexes do
            ' nothing, so when the other handler clears this group, the layout is left alone.
            If Me.rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                Me.rgdatabaseExistInstance.SelectedIndex = -1
                Me.rgdatabaseExistInstance.Location = New System.Drawing.Point(rgdatabaseMelranexInstance.Location.X, pnlSA.Location.Y + pnlSA.Height + 5)
                Me.pnlSA.Visible = True
                Me.pnlExistanceInstance.Visible = False
                blnInstallDBbyUs = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If

        End Try

    End Sub
    'rgDatabase
    Private Sub rgdatabaseExistInstance_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rgdatabaseExistInstance.SelectedIndexChanged

        Try

            ' Mirrors the handler above: the other group is cleared, this group moves directly
            ' under it, and the existing-instance panel replaces the SA panel.
            If Me.rgdatabaseExistInstance.SelectedIndex = 0 Then
                Me.rgdatabaseMelranexInstance.SelectedIndex = -1
                Me.rgdatabaseExistInstance.Location = New System.Drawing.Point(Me.rgdatabaseMelranexInstance.Location.X, Me.rgdatabaseMelranexInstance.Location.Y + Me.rgdatabaseMelranexInstance.Height)
                Me.pnlSA.Visible = False
                Me.pnlExistanceInstance.Visible = True
                blnInstallDBbyUs = False
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Opens a test connection to master with the typed server, user and password. On success it
    ''' loads the server's databases into ledatabase and unlocks it, which wpdatabase_PageValidating
    ''' requires.
    ''' </summary>
    Private Sub hyVerifyPwd_OpenLink_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hyVerifyPwd.OpenLink

        Dim waitdialog As WaitDialogForm
        ' Leaves before the wait dialog is created when no password has been typed.
        If Me.txtpwd.Text.Trim = "" Then
            Exit Sub
        End If
        Try

            Dim obj As SqlConnection

            ' The wait dialog is disposed in the outer Finally, which also runs on every Exit Sub
            ' below.
            waitdialog = New WaitDialogForm("", My.Resources.App_VerifyConn, New Size(200, 50), Me)
            waitdialog.Show()

            If Me.rgdatabaseExistInstance.SelectedIndex = 0 Then

                Try
                    Dim csb As New SqlConnectionStringBuilder
                    csb.DataSource = Me.txtInstanceName.Text
                    csb.InitialCatalog = "master"
                    csb.UserID = Me.txtDBUser.Text.Trim
                    csb.Password = Me.txtpwd.Text
                    connectionString = csb.ConnectionString
                    obj = New SqlConnection(connectionString)

                    Try
                        obj.Open()
                    Catch ex As Exception
                        ' Errors are sorted by comparing the message with resource strings. The
                        ' password box is cleared in every case, and the inner Finally still
                        ' closes the connection.
                        If ex.Message.Contains(My.Resources.Err_NetworkRelated) Then
                            Me.txtpwd.Text = ""
                            XtraMessageBox.Show(Message("SE11"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                            Exit Sub
                        ElseIf ex.Message.Contains(My.Resources.Err_LoginFailed) Then
                            Me.txtpwd.Text = ""
                            XtraMessageBox.Show(Message("SE12"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            Me.txtpwd.Text = ""
                            XtraMessageBox.Show(Message("SE11"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                            Exit Sub
                        End If

                    End Try

                    ' SQLInfoEnumerator gets the same credentials as the test connection and lists
                    ' the server's databases.
                    objsqlInstance = New SQLINSTANCES.SQLInfoEnumerator
                    objsqlInstance.Username = Me.txtDBUser.Text.Trim
                    objsqlInstance.Password = Me.txtpwd.Text
                    objsqlInstance.SQLServer = Me.txtInstanceName.Text
                    Me.ledatabase.Properties.DataSource = objsqlInstance.EnumerateSQLServersDatabases()
                    Me.ledatabase.Properties.PopulateViewColumns()
                    Me.gvleDatabase.Columns(0).Caption = My.Resources.Cap_Database
                    ' Events are locked while the first row is chosen, so ledatabase change
                    ' handlers do not fire for this programmatic selection.
                    Me.ledatabase.Properties.LockEvents()
                    Me.ledatabase.EditValue = gvleDatabase.GetRowCellValue(0, gvleDatabase.Columns(0).FieldName)
                    Me.ledatabase.Properties.ReadOnly = False
                    Me.ledatabase.Properties.UnLockEvents()


                    Me.lblDB.Enabled = True

                Catch ex As Exception

                    WriteLogServer(ex.ToString())
                    If show_error = True Then
                        Windows.Forms.MessageBox.Show(ex.ToString())
                    End If

                Finally
                    obj.Close()
                    obj.Dispose()
                End Try

            End If

            Exit Sub

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If

        Finally
            waitdialog.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Empties the database list, makes it read-only and disables its label before browsing. A
    ''' database loaded for the previous server therefore cannot be kept, and the user must verify
    ''' again.
    ''' </summary>
    Private Sub hlGetInstance_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlGetInstance.OpenLink

        Try

            Me.ledatabase.EditValue = ""
            Me.ledatabase.Properties.ReadOnly = True
            Me.lblDB.Enabled = False

            Dim frm As New frmSQLInstancesOnNetwork
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' A non-negative handle means a data row was focused; otherwise the instance name
                ' is left unchanged.
                If frm.gvinstances.FocusedRowHandle >= 0 Then
                    Me.txtInstanceName.Text = frm.gvinstances.GetRowCellValue(frm.gvinstances.FocusedRowHandle, frm.gvinstances.Columns(0).FieldName)
                End If
            End If

            frm.Dispose()

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Tests the typed credentials against master and reports the result, but only when the
    ''' existing-instance option is chosen. Unlike hyVerifyPwd, it leaves the password and the
    ''' database list unchanged.
    ''' </summary>
    Private Sub hlSAValidate_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlSAValidate.OpenLink
        Dim obj As SqlConnection
        If Me.rgdatabaseExistInstance.SelectedIndex = 0 Then
            Try

                Dim csb As New SqlConnectionStringBuilder
                csb.DataSource = Me.txtInstanceName.Text
                csb.InitialCatalog = "master"
                csb.UserID = Me.txtDBUser.Text.Trim
                csb.Password = Me.txtpwd.Text
                connectionString = csb.ConnectionString
                obj = New SqlConnection(connectionString)

                Try
                    obj.Open()
                Catch ex As Exception
                    ' Errors are told apart by the start of the English message text: network
                    ' problems give SE11, failed logins SE12, and anything else SE13.
                    If ex.Message.StartsWith("A network-related") Then
                        XtraMessageBox.Show(Message("SE11"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf ex.Message.StartsWith("Login failed") Then
                        XtraMessageBox.Show(Message("SE12"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        XtraMessageBox.Show(Message("SE13"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End Try

                ' SE14 confirms that the connection opened.
                If obj.State = ConnectionState.Open Then

                    XtraMessageBox.Show(Message("SE14"), strDVTitleServer, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)

                End If
            Catch ex As Exception

                WriteLogServer(ex.ToString())
                If show_error = True Then
                    Windows.Forms.MessageBox.Show(ex.ToString())
                End If

            Finally
                obj.Close()
                obj.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Captures the form's screen area to a JPEG in a temp subfolder and places that image in a new
    ''' PDF with GdPicture. The user can then copy the PDF elsewhere, after which both temp files
    ''' are deleted.
    ''' </summary>
    Private Sub hlPDF_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlPDF.OpenLink


        Try

            System.IO.Directory.CreateDirectory(IO.Path.GetTempPath() + "Melranex")
            ' The rectangle uses the form's screen location and outer size, so the title bar and
            ' borders are included.
            Dim captureBounds As Rectangle = New Rectangle(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)
            Dim RightgdImage As Bitmap = New Bitmap(captureBounds.Width, captureBounds.Height)
            Dim RightgrImage As Graphics = System.Drawing.Graphics.FromImage(RightgdImage)
            ' CopyFromScreen reads what is on screen, so any window covering the form at that
            ' moment is captured too.
            RightgrImage.CopyFromScreen(Me.Location.X, Me.Location.Y, 0, 0, New Size(captureBounds.Width, captureBounds.Height))
            ' GDI+ takes the file name as it is (no backslash mapping under Mono), so it is built with Path.Combine.
            RightgdImage.Save(IO.Path.Combine(IO.Path.GetTempPath(), "Melranex", "DVConfigSummary.JPG"), System.Drawing.Imaging.ImageFormat.Jpeg)
            ' Disposing here releases the bitmap before the JPEG is read back below.
            RightgdImage.Dispose()


            Dim lik As Integer
            Dim mybitmap As Bitmap
            Dim gdImage As GdPicture.GdPictureImaging

            Dim xPDF As GdPicture.GdPicturePDF

            Dim lc As GdPicture.LicenseManager

            ' The license is registered and set on both GdPicture objects before any PDF call.
            lc = New GdPicture.LicenseManager
            lc.RegisterKEY("<GDPICTURE_LICENSE_KEY>")

            gdImage = New GdPicture.GdPictureImaging
            gdImage.SetLicenseNumberUpgrade("<GDPICTURE_OLD_LICENSE_KEY>", "<GDPICTURE_LICENSE_KEY>")

            ' Create a new instance of the gdPicturePDF class
            xPDF = New GdPicture.GdPicturePDF 'SDK rendering
            xPDF.SetLicenseNumber("<GDPICTURE_LICENSE_KEY>")


            System.IO.Directory.CreateDirectory(IO.Path.GetTempPath() + "Melranex")
            ' Create a new PDF document
            lik = xPDF.NewPDF()
            ' Bitmap.FromFile keeps the JPEG open until the bitmap is disposed, which happens
            ' before the deletion below.
            mybitmap = Bitmap.FromFile(IO.Path.Combine(IO.Path.GetTempPath(), "Melranex", "DVConfigSummary.JPG"))

            xPDF.AddImageFromBitmap(mybitmap, False, True)
            xPDF.SaveToFile(IO.Path.GetTempPath() + "Melranex\DVConfigSummary.PDF")

            ' Close the current PDF document
            xPDF.CloseDocument()
            mybitmap.Dispose()
            gdImage.Dispose()
            lc = Nothing
            ' Lets pending window messages run before the save dialog opens.
            Application.DoEvents()

            Dim fileDia As New SaveFileDialog

            fileDia.FileName = My.Resources.frmSetup_fledialog_FileName
            fileDia.Filter = "Pdf files (*.PDF)|*.PDF"

            If fileDia.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The copy overwrites any existing file at the chosen path. On Cancel nothing is
                ' copied, but the temp files are still deleted.
                My.Computer.FileSystem.CopyFile(IO.Path.GetTempPath() + "Melranex\DVConfigSummary.PDF", fileDia.FileName, True)
            End If


            fileDia.Dispose()

            ' Delete failures are ignored, so a leftover temp file does not turn a finished export
            ' into an error.
            Try
                My.Computer.FileSystem.DeleteFile(IO.Path.GetTempPath() + "Melranex\DVConfigSummary.PDF", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                My.Computer.FileSystem.DeleteFile(IO.Path.GetTempPath() + "Melranex\DVConfigSummary.JPG", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)


            Catch ex As Exception

            End Try

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error = True Then
                Windows.Forms.MessageBox.Show(ex.ToString())
            End If

        End Try


    End Sub

End Class
