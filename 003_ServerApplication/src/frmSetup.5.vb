Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Security
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Management
Imports System.String
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports DVCommon


Partial Public Class frmSetup
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Toggles the summary page between showing the database password as bold plain text and
    ''' showing it masked. The link's own caption holds the state: when it equals the first resource
    ''' text, the password is revealed and the caption switches to the second text. Otherwise the
    ''' password is masked and the caption switches back. Which password is shown depends on which
    ''' setup path is selected in the two radio groups.
    ''' </summary>
    Private Sub lnkHideUnhidePwd_OpenLink(sender As Object, e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkHideUnhidePwd.OpenLink
        Try
            If lnkHideUnhidePwd.Text = My.Resources.frmSetup_lnkHideUnhidePwd_Text Then
                ' The first radio group takes precedence, and the existing-instance group is
                ' consulted only when the first is not on index 0. If neither group is on index 0,
                ' the labels keep their current text but the caption still flips.
                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    lblDBUserpwd_summary.Text = "<b>" & txtSApwd.Text.Trim & "</b>"
                ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then
                    lblDBUserpwd_summary.Text = "<b>" & txtDOCSSApwd.Text.Trim & "</b>"
                    ' The admin summary label is written only on the existing-instance path, with
                    ' the same fixed bold text in both branches, so revealing or hiding never
                    ' changes what it shows.
                    lblMelranexAdminpwd_summary.Text = "<b>admin</b>"
                End If
                ' Width is set from the character count of the markup text, bold tags included;
                ' for "<b>admin</b>" that is 12 + 6 = 18 pixels.
                lblMelranexAdminpwd_summary.Width = lblMelranexAdminpwd_summary.Text.Length + 6
                lnkHideUnhidePwd.Text = My.Resources.frmSetup_lnkHideUnhidePwd_Text1
            Else
                If rgdatabaseMelranexInstance.SelectedIndex = 0 Then
                    lblDBUserpwd_summary.Text = HideUnhidePwd(txtSApwd.Text.Trim)
                ElseIf rgdatabaseExistInstance.SelectedIndex = 0 Then
                    lblDBUserpwd_summary.Text = HideUnhidePwd(txtDOCSSApwd.Text.Trim)
                    lblMelranexAdminpwd_summary.Text = "<b>admin</b>"
                End If
                ' Restoring the first caption means the next click takes the reveal branch again.
                lnkHideUnhidePwd.Text = My.Resources.frmSetup_lnkHideUnhidePwd_Text
            End If
            'Set the hide/unhide link position
            lnkHideUnhidePwd.Left = lblDBUserpwd_summary.Left + lblDBUserpwd_summary.Width + 5
        Catch ex As Exception
            ' Errors are always logged, but the full exception text is shown to the user only when
            ' show_error is set; the other handlers in this class follow the same pattern.
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#Region " createMelranexLogin "

    ''' <summary>
    ''' Installs two packages shipped beside the executable, the CLR types package first and the
    ''' management objects package second. Each runs silently with the /q switch, and the method
    ''' blocks until it exits. Exit codes are not read, nothing is returned to the caller, and only
    ''' an exception from starting a process reaches the log.
    ''' </summary>
    Public Sub CLR_SMO_installation()
        Try
            Dim pCLR_installation As Process = Process.Start(Application.StartupPath & "\SQLSysClrTypes_X86.msi", "/q")
            pCLR_installation.WaitForExit()
            Dim pCLR_SMO_installation As Process = Process.Start(Application.StartupPath & "\SharedManagementObjects_X86.msi", "/q")
            pCLR_SMO_installation.WaitForExit()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Connects to the master database of the entered instance with the entered login, loads an
    ''' embedded SQL script and fills in the selected database name and the password typed for the
    ''' application's login. It then runs the script through SMO. Returns True when the script ran
    ''' without error and False after logging any failure. A wait dialog stays up meanwhile and is
    ''' disposed on both paths.
    ''' </summary>
    Public Function createMelranexLogin() As Boolean
        Dim Sqlcon As SqlConnection
        Dim wait As DevExpress.Utils.WaitDialogForm
        Try
            Dim sin As StreamReader
            Dim Resources As String
            Try
                ' The wait dialog is created before anything that can fail, so the catch block can
                ' dispose it. If creating it throws, wait stays Nothing and the Nothing check
                ' below skips disposal.
                wait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New Size(150, 50), Me)
                wait.Show()
                ' The builder escapes the instance, user and password values, so characters such
                ' as ';' or '=' in a password do not break the connection string. The result is
                ' also kept in the shared connectionString field.
                connectionString = (New SqlConnectionStringBuilder With {.DataSource = txtInstanceName.Text.Trim, .InitialCatalog = "master", .UserID = Me.txtDBUser.Text.Trim, .Password = txtpwd.Text.Trim}).ConnectionString
                Sqlcon = New SqlConnection(connectionString)
                Sqlcon.Open()
                ' The already open SqlConnection is wrapped in an SMO ServerConnection so SMO runs
                ' the script instead of a plain SqlCommand. SMO can execute a script split into
                ' batches by GO separators.
                Dim srv As New Server(New ServerConnection((Sqlcon)))
                ' The script is an embedded resource looked up relative to this form's type. If it
                ' is not found, the stream is Nothing, the StreamReader constructor throws, and
                ' the catch below returns False.
                sin = New IO.StreamReader(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), "CREATEMELRANEXLOGIN.sql"))
                Resources = sin.ReadToEnd
                sin.Close()
                sin.Dispose()
                'to replace the string if found .
                Resources = Regex.Replace(Resources, "\bDVSB\b", ledatabase.EditValue.ToString.Trim)
                ' Single quotes in the password are doubled, so ab'c becomes ab''c and stays one
                ' T-SQL string literal inside the script.
                Resources = Resources.Replace("DVSBSA_8uSr@CLd8", txtDOCSSApwd.Text.Trim.Replace("'", "''"))
                ' Any SQL error raised by the script surfaces here as an exception, so the True
                ' below is reached only when the whole script executed.
                srv.ConnectionContext.ExecuteNonQuery(Resources)
                wait.Dispose()
                Return True 'if everything ok. creating login and user credential in database
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                ' When the exception wraps another, such as an SMO execution failure around a SQL
                ' error, the inner message is logged on its own line.
                If ex.InnerException IsNot Nothing Then
                    WriteLogServer(ex.InnerException.Message.ToString())
                End If
                If show_error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                If Not wait Is Nothing Then wait.Dispose()
                Return False
            End Try
        Finally
            ' The outer Finally releases the connection whether the script succeeded or failed.
            ' Sqlcon is Nothing only when the failure came before it was created.
            If Not Sqlcon Is Nothing Then
                Sqlcon.Close()
                Sqlcon.Dispose()
            End If

        End Try
    End Function
#End Region

    ''' <summary>
    ''' Builds a mask with one asterisk per character of val, so "abc" gives "***". For an empty
    ''' string the loop never runs and the unassigned result, Nothing, is returned. A Nothing
    ''' argument throws on Length, and the error is logged.
    ''' </summary>
    Public Function getPasswordString(ByVal val As String) As String
        Dim strpwd As String
        Dim xy As Integer
        Try
            For xy = 0 To val.Length - 1
                strpwd = strpwd & "*"
            Next
            Return strpwd
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Looks up a logical disk through WMI's Win32_LogicalDisk class, logs a localized description
    ''' of its DriveType code and returns that code as an integer. Because of On Error Resume Next,
    ''' a failed lookup does not throw; execution simply continues with the following statements.
    ''' </summary>
    Public Function GetDriveType(ByVal DriveLetter As String) As Integer
        On Error Resume Next
        Dim DType As ManagementObject
        Dim sType As String
        Dim sDriveText As String

        ' DeviceID values take the form of a letter plus a colon, so "C:" builds the key
        ' win32_logicaldisk.deviceid="C:" and a bare letter finds no disk.
        DType = New ManagementObject("win32_logicaldisk.deviceid=""" + DriveLetter + """")
        DType.Get()
        sType = DType("DriveType").ToString()

        ' Codes 0 to 6 are the DriveType values WMI defines, for example 3 for a local disk and 4
        ' for a network drive. Each code picks its own resource text, and any other value falls
        ' back to the text used for 0.
        Select Case sType
            Case "0"
                sDriveText = My.Resources.frmSetup_sDriveDescription
            Case "1"
                sDriveText = My.Resources.frmSetup_sDriveDescription1
            Case "2"
                sDriveText = My.Resources.frmSetup_sDriveDescription2
            Case "3"
                sDriveText = My.Resources.frmSetup_sDriveDescription3
            Case "4"
                sDriveText = My.Resources.frmSetup_sDriveDescription4
            Case "5"
                sDriveText = My.Resources.frmSetup_sDriveDescription5
            Case "6"
                sDriveText = My.Resources.frmSetup_sDriveDescription6
            Case Else
                sDriveText = My.Resources.frmSetup_sDriveDescription
        End Select
        DType = Nothing
        ' The log line joins the raw code and its description through a format resource. The
        ' return then converts the string code to the Integer return type, so "3" comes back as 3.
        WriteLogServer(String.Format(My.Resources.frmSetup_ErrorMsg, sType, sDriveText))
        Return (sType)
    End Function

    'To capture the summary form
    Private Function CaptureScreen() As Image
        ' Copies the pixels on screen inside the form's bounds into a bitmap the size of the form,
        ' including anything overlapping it. The image is saved as DVConfigSummary.jpg in a
        ' Melranex folder under the temp path. There is no error handling, so that folder must
        ' exist and any exception from the copy or save reaches the caller.
        Dim myBitmap As Bitmap
        Dim myImage As Image
        Dim myGraphics As Graphics
        Dim captureRectangle As Rectangle
        captureRectangle = New Rectangle(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)
        myBitmap = New Bitmap(captureRectangle.Width, captureRectangle.Height)
        myGraphics = Graphics.FromImage(myBitmap)
        ' CopyFromScreen takes screen coordinates, which is why the form's Location is the source
        ' origin and 0,0 the destination in the bitmap.
        myGraphics.CopyFromScreen(Me.Location.X, Me.Location.Y, 0, 0, New Size(captureRectangle.Width, captureRectangle.Height))
        myGraphics.Dispose()
        myBitmap.Save(System.IO.Path.GetTempPath & "Melranex\DVConfigSummary.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        myBitmap.Dispose()
    End Function

#Region "Windows search"

    ''' <summary>
    ''' Chooses a download route from the Windows version: 5.1 and 5.2 (query values XP and Win2K3)
    ''' fetch an executable, and 6.0 (Vista) fetches an .msu package. Version 5.0 and every other
    ''' version do nothing and return True. For a supported version, a web page is asked for the
    ''' real download address, which comes back in a response header; the file is then downloaded,
    ''' silently installed and deleted. Returns False when the page is unreachable, no address is
    ''' found, or the download or install fails.
    ''' </summary>
    Public Function InstallWindowsSearch() As Boolean
        Try
            Dim Major As Integer
            Dim Minor As Integer
            Dim lines() As String
            Dim datavalue As String
            Dim OS_Type As Integer
            ' ProgramW6432 is set only on 64-bit Windows, so its presence decides whether 64 or 32
            ' is sent as OS_type.
            If Not String.IsNullOrWhiteSpace(Environment.GetEnvironmentVariable("ProgramW6432")) Then
                OS_Type = 64
            Else
                OS_Type = 32
            End If

            Major = Environment.OSVersion.Version.Major
            Select Case Major.ToString
                Case "5"
                    Minor = Environment.OSVersion.Version.Minor
                    Select Case Minor.ToString
                        Case "0"
                            'Windows 2000 - No more support
                        Case "1"
                            datavalue = String.Empty
                            Dim objweb_request As HttpWebRequest
                            Dim objweb_response As HttpWebResponse
                            Try
                                ' Only the response headers of this request are used; the body is
                                ' never read.
                                objweb_request = CType(HttpWebRequest.Create("http://vendor.example/windows search/WindowsSearchLink4.php?OS_str=XP&OS_type=" & OS_Type), HttpWebRequest)
                                objweb_response = CType(objweb_request.GetResponse(), HttpWebResponse)
                            Catch ex As Exception
                                DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.Err_InDownloading & vbCrLf & My.Resources.Err_FileNotExist & vbCrLf & My.Resources.frmSetup_Errormsg3, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End Try
                            ' Headers.ToString yields "Name: value" lines separated by CRLF. The
                            ' loop takes the first line whose first four characters match LINK,
                            ' ignoring case, and keeps everything from index 6 onward, so a line
                            ' "Link: X" yields X after trimming.
                            lines = Microsoft.VisualBasic.Split(objweb_response.Headers.ToString, vbCrLf)
                            Dim Counter As Integer
                            For Counter = 0 To lines.Length - 1
                                If Not lines(Counter) = "" Then
                                    If StrComp(lines(Counter).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                                        datavalue = lines(Counter).Substring(6)
                                        datavalue = datavalue.Trim
                                        Exit For
                                    End If
                                End If
                            Next
                            ' The header response is closed before the download starts, so this
                            ' connection is not held open during the transfer.
                            objweb_response.Close()
                            objweb_request.Abort()
                            objweb_request = Nothing
                            ' When no Link header was found, datavalue still holds the
                            ' String.Empty it started with, and the method returns False.
                            If datavalue IsNot String.Empty Then
                                ' DownloadWindowsSearch both downloads and runs the installer and
                                ' waits for it to finish, so the file can be deleted right
                                ' afterwards. It is deleted even when the install failed, and only
                                ' then is False returned.
                                Dim blnDownloaded As Boolean = CBool(DownloadWindowsSearch(datavalue, Application.StartupPath & "\WindowsDesktopSearch.exe"))
                                System.Windows.Forms.Application.DoEvents()
                                If (System.IO.File.Exists(Application.StartupPath & "\WindowsDesktopSearch.exe")) Then
                                    System.IO.File.Delete(Application.StartupPath & "\WindowsDesktopSearch.exe")
                                End If
                                If Not blnDownloaded Then Return False
                            Else
                                Return False
                            End If
                        ' Same sequence as the XP branch, with the Win2K3 query value.
                        Case "2"
                            datavalue = String.Empty
                            Dim objweb_request As HttpWebRequest
                            Dim objweb_response As HttpWebResponse
                            Try
                                objweb_request = CType(HttpWebRequest.Create("http://vendor.example/windows search/WindowsSearchLink4.php?OS_str=Win2K3&OS_type=" & OS_Type), HttpWebRequest)
                                objweb_response = CType(objweb_request.GetResponse(), HttpWebResponse)
                            Catch ex As Exception
                                DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.Err_InDownloading & vbCrLf & My.Resources.Err_FileNotExist & vbCrLf & My.Resources.frmSetup_Errormsg3, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End Try
                            lines = Microsoft.VisualBasic.Split(objweb_response.Headers.ToString, vbCrLf)
                            Dim Counter As Integer
                            For Counter = 0 To lines.Length - 1
                                If Not lines(Counter) = "" Then
                                    If StrComp(lines(Counter).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                                        datavalue = lines(Counter).Substring(6)
                                        datavalue = datavalue.Trim
                                        Exit For
                                    End If
                                End If
                            Next
                            objweb_response.Close()
                            objweb_request.Abort()
                            objweb_request = Nothing
                            If datavalue IsNot String.Empty Then
                                Dim blnDownloaded As Boolean = CBool(DownloadWindowsSearch(datavalue, Application.StartupPath & "\WindowsDesktopSearch.exe"))
                                System.Windows.Forms.Application.DoEvents()
                                If (System.IO.File.Exists(Application.StartupPath & "\WindowsDesktopSearch.exe")) Then
                                    System.IO.File.Delete(Application.StartupPath & "\WindowsDesktopSearch.exe")
                                End If
                                If Not blnDownloaded Then Return False
                            Else
                                Return False
                            End If
                    End Select
                ' Vista uses the same header lookup, but the file is saved with an .msu name.
                ' Process.Start goes through the shell, so that extension decides which program
                ' runs it.
                Case "6"
                    Minor = Environment.OSVersion.Version.Minor
                    Select Case Minor.ToString
                        Case "0"
                            datavalue = String.Empty
                            Dim objweb_request As HttpWebRequest
                            Dim objweb_response As HttpWebResponse
                            Try
                                objweb_request = CType(HttpWebRequest.Create("http://vendor.example/windows search/WindowsSearchLink4.php?OS_str=Vista&OS_type=" & OS_Type), HttpWebRequest)
                                objweb_response = CType(objweb_request.GetResponse(), HttpWebResponse)
                            Catch ex As Exception
                                DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.Err_InDownloading & vbCrLf & My.Resources.Err_FileNotExist & vbCrLf & My.Resources.frmSetup_Errormsg3, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                            End Try
                            lines = Microsoft.VisualBasic.Split(objweb_response.Headers.ToString, vbCrLf)
                            Dim Counter As Integer
                            For Counter = 0 To lines.Length - 1
                                If Not lines(Counter) = "" Then
                                    If StrComp(lines(Counter).Substring(0, 4).ToUpper(Cl_En), "LINK", CompareMethod.Text) = 0 Then
                                        datavalue = lines(Counter).Substring(6)
                                        datavalue = datavalue.Trim
                                        Exit For
                                    End If
                                End If
                            Next

                            objweb_response.Close()
                            objweb_request.Abort()
                            objweb_request = Nothing
                            If datavalue IsNot String.Empty Then
                                Dim blnDownloaded As Boolean = CBool(DownloadWindowsSearch(datavalue, Application.StartupPath & "\Windows6.0.msu"))
                                System.Windows.Forms.Application.DoEvents()
                                If (System.IO.File.Exists(Application.StartupPath & "\Windows6.0.msu")) Then
                                    System.IO.File.Delete(Application.StartupPath & "\Windows6.0.msu")
                                End If
                                If Not blnDownloaded Then Return False
                            Else
                                Return False
                            End If

                    End Select
            End Select
            ' Reached after a successful install and also for every OS version without a matching
            ' branch.
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Downloads the address in fleName to whereToSave in 4096-byte chunks, then starts the saved
    ''' file with /Quiet and waits for it to exit. With no declared return type it returns an Object
    ''' holding a Boolean, which callers convert with CBool. Returns False if the request, the write
    ''' or the process start fails.
    ''' </summary>
    Public Function DownloadWindowsSearch(ByVal fleName As String, ByVal whereToSave As String)
        Dim byteSize As Integer
        Dim downField As Long
        Try
            Dim diskLoc As FileStream
            Dim objWebRequest As HttpWebRequest
            Dim objWebResponse As HttpWebResponse
            Dim bytesReadSize As Integer
            Try
                objWebRequest = CType(WebRequest.Create(fleName), HttpWebRequest)
                objWebResponse = CType(objWebRequest.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.Err_InDownloading & vbCrLf & My.Resources.Err_FileNotExist & vbCrLf & My.Resources.frmSetup_Errormsg3, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            downField = objWebResponse.ContentLength
            Try
            ' FileMode.Create overwrites any earlier copy at the same path.
            diskLoc = New FileStream(whereToSave, System.IO.FileMode.Create)
            Do
                Dim bytes(4095) As Byte
                ' A Read result of 0 marks the end of the stream. Because the check comes before
                ' the write, the final empty read writes nothing.
                bytesReadSize = objWebResponse.GetResponseStream.Read(bytes, 0, 4096)
                byteSize = byteSize + bytesReadSize
                If bytesReadSize = 0 Then Exit Do
                diskLoc.Write(bytes, 0, bytesReadSize)
                ' The download runs on the UI thread, so DoEvents lets the form repaint between
                ' chunks.
                System.Windows.Forms.Application.DoEvents()

            Loop
            Finally
            ' The Finally closes the file before the installer is started, so this process holds
            ' no lock on it. An error inside the loop still propagates to the outer Catch.
            If diskLoc IsNot Nothing Then diskLoc.Close()
            objWebResponse.GetResponseStream.Close()
            End Try

            System.Windows.Forms.Application.DoEvents()
            Try
                ' The installer's exit code is not examined, so True means only that the process
                ' started and ended, not that installation succeeded.
                Dim pWindowsdesktopsearch_installation As Process = Process.Start(whereToSave, "/Quiet")
                pWindowsdesktopsearch_installation.WaitForExit()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                Return False
            End Try
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try


    End Function

#End Region



#Region "Database if exists"

    ''' <summary>
    ''' Checks the selected database before setup uses it: opens it with the entered credentials and
    ''' counts user tables. If any exist, it checks whether both CONTAINER and FOLDERSTRUCTURE are
    ''' present. The shared flags blnDBExists, blnNotEmptyDb and blnGotoDBempyfuncion are set for
    ''' later wizard steps. Returns False for a missing selection, a connection or query failure, or
    ''' a non-empty database lacking either table, and True otherwise.
    ''' </summary>
    Function chkEmpty_DB() As Boolean
        Dim Sqlcon As SqlConnection
        Dim sqlcom As SqlCommand
        Dim sqlda As SqlDataAdapter
        Dim rs As New DataSet
        ' blnNotEmptyDb is cleared first so a result from an earlier call cannot leak into this
        ' return value.
        blnNotEmptyDb = False
        Dim count As Integer
        Try
            If ledatabase.EditValue Is Nothing Then
                Return False
            Else
                If ledatabase.EditValue.ToString().Trim() = "" Then Return False
            End If
            ' Unlike createMelranexLogin, this connects straight to the chosen database, so the
            ' login needs access to it. The instance name and password are not trimmed here.
            connectionString = (New SqlConnectionStringBuilder With {.DataSource = txtInstanceName.Text, .InitialCatalog = ledatabase.EditValue.ToString.Trim, .UserID = txtDBUser.Text.Trim, .Password = txtpwd.Text}).ConnectionString
            Sqlcon = New SqlConnection(connectionString)

            Try
                Sqlcon.Open()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                Return False
            End Try
            If Sqlcon.State = ConnectionState.Open Then
                ' Rows in sysobjects with xtype 'U' are user tables, so a count of 0 means an
                ' empty database, which is treated as usable.
                sqlcom = New SqlCommand("SELECT COUNT(*) FROM DBO.SYSOBJECTS WHERE XTYPE = 'U'")
                sqlcom.Connection = Sqlcon
                Try
                    count = sqlcom.ExecuteScalar()
                    If count > 0 Then
                        sqlcom = New SqlCommand("SELECT * FROM DBO.SYSOBJECTS WHERE XTYPE = 'U' AND (NAME='CONTAINER' OR NAME='FOLDERSTRUCTURE')")
                        sqlcom.Connection = Sqlcon
                        sqlda = New SqlDataAdapter(sqlcom)
                        sqlda.Fill(rs)
                        ' Two rows means both named tables were found. A database holding both
                        ' tables plus others sets blnDBExists and returns True. One holding only
                        ' other tables gets zero rows, shows the SE20 message, sets blnNotEmptyDb
                        ' and returns False.
                        If rs.Tables(0).Rows.Count = 2 Then
                            blnDBExists = True
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("SE16"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("SE20"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            blnDBExists = False
                            blnNotEmptyDb = True
                        End If
                        sqlda.Dispose()
                    Else
                        blnDBExists = False
                    End If
                    ' Set whenever the table check completed, whatever its outcome.
                    blnGotoDBempyfuncion = True
                Catch ex As Exception
                    WriteLogServer(ex.ToString)
                    If show_error = True Then
                        MessageBox.Show(ex.ToString)
                    End If
                    blnDBExists = False
                    ' A query failure returns False but leaves blnNotEmptyDb cleared.
                    Return False
                Finally
                    sqlcom.Dispose()
                End Try

            End If

            Sqlcon.Dispose()
            ' An empty database and one with both tables both return True here; blnDBExists tells
            ' them apart.
            Return Not blnNotEmptyDb
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Disposing again covers the early returns made after the connection was created, and
            ' disposing an already disposed connection has no effect. If the outer Catch ran, the
            ' function falls through and returns the default False.
            If Not Sqlcon Is Nothing Then Sqlcon.Dispose()
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Opens the wizard's help page through the shell, so it appears in the default browser.
    ''' </summary>
    Private Sub setupWC_HelpClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraWizard.WizardButtonClickEventArgs) Handles setupWC.HelpClick
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/redir/sb/SB.ConfigWiz.Help.redir.htm")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Any edit to the password clears blnVerify, so a connection verified with the earlier
    ''' password no longer counts and must be verified again.
    ''' </summary>
    Private Sub txtpwd_TextChanged(sender As Object, e As System.EventArgs) Handles txtpwd.TextChanged
        Try
            blnVerify = False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
