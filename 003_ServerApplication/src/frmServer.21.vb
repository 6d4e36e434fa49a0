' Manages the server's document repository and its SQL Server services from the server console
' form. Moving the repository stops all services, restarts only SQL Server, and detaches the
' database. It then either copies the DB and file-store folders to a new root or reuses copies
' already there, and reattaches from the new root through SMO. Shared form fields carry the
' outcome back to callers: blnMoverepositoryMessage, blnDBExists and chkCopyEroor. The remaining
' routines handle collation rebuilds, start, stop and restart of services with a wait dialog,
' input checks and exit.
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports System.IO
Imports System.Data.SqlClient
Imports System.Collections.Specialized
Imports System.Management
Imports DevExpress.XtraEditors.Controls
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.DirectoryServices
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Menu
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid.Views.Card.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Threading.Thread
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common


Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Moves the repository to path. When flag is False the target is always filled by copying;
    ''' when True, an existing set of files at the target may be reused instead.
    ''' blnMoverepositoryMessage is cleared only when the user declines a prompt, chkCopyEroor is
    ''' cleared only when a copy fails, and blnDBExists reflects the reuse check. Any exception is
    ''' logged, shown if enabled, and rethrown to the caller.
    ''' </summary>
    Private Sub moverepository(ByVal path As String, ByVal flag As Boolean)
        blnMoverepositoryMessage = True
        blnDBExists = True
        chkCopyEroor = True
        Try
            ' Docsdbattach later reloads dbpswd from a different registry value, so this decrypted
            ' value is replaced before the attach runs.
            dbpswd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd")
            dbpswd = Decrypt(dbpswd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            If XtraMessageBox.Show(Message("ER7"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' All services are stopped first and then SQL Server alone is started, so the
                ' database can be detached and reattached while nothing else holds it.
                Stop_Service(Service.All, False)
                Start_Service(Service.SQL_Server)
                ' The move is only carried out when sqlinstancebyus is True; otherwise the method
                ' ends after restarting SQL Server and does nothing else.
                If sqlinstancebyus = True Then
                    If flag = False Then
                        Dim folder As New System.IO.DirectoryInfo(path)
                        ' An existing folder is used as it is; only a missing one is created
                        ' before the copy.
                        If folder.Exists Then

                        Else
                            System.IO.Directory.CreateDirectory(path)
                        End If
                        srvconnection()
                        ' The database is detached before copying so its data and log files are no
                        ' longer held open by SQL Server.
                        dbDetach(True)
                        blnCopyRepException = False
                        ' copyDirectory returning True is treated as a failed copy. Or evaluates
                        ' both copies even when the first one fails. The copied folders are removed
                        ' so a partial copy is not kept.
                        If copyDirectory(strdocs & "\DB", path & "\DB", False) Or copyDirectory(strdocs & "\" & FSname, path & "\" & FSname, False) Then
                            If Directory.Exists(path & "\DB") Then DeleteFolder(path & "\DB")
                            If Directory.Exists(path & "\" & FSname) Then DeleteFolder(path & "\" & FSname)
                            chkCopyEroor = False
                            XtraMessageBox.Show(Message("SE27"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        ' The attach runs from the new root, so the database now points at the
                        ' copied files.
                        Docsdbattach(path)
                    ElseIf flag = True Then
                        Dim fi As New System.IO.FileInfo(path & "\" & databaseFolderName & "\" & DBName & ".mdf")
                        Dim flTlog As New System.IO.FileInfo(path & "\" & databaseFolderName & "\" & DBName & "_log.ldf")
                        Dim di As New System.IO.DirectoryInfo(path & "\" & FSname)
                        ' Reuse is offered only when the data file, the log file and the
                        ' file-store folder are all present under the target.
                        If fi.Exists() And flTlog.Exists() And di.Exists = True Then
                            If XtraMessageBox.Show(Message("SE15"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                ' dbExist detaches the current database, attaches the target's
                                ' files and validates them. A False result ends the move with
                                ' blnDBExists already False.
                                blnDBExists = dbExist(path)
                                If blnDBExists = False Then
                                    Exit Sub
                                End If
                            Else
                                blnMoverepositoryMessage = False
                                Exit Sub
                            End If
                        Else
                            ' At least one required item is missing at the target, so this branch
                            ' falls back to the same copy-then-attach sequence as the flag = False
                            ' branch. It does not create the folder or reset blnCopyRepException.
                            srvconnection()
                            dbDetach(True)
                            If copyDirectory(strdocs & "\DB", path & "\DB", False) Or copyDirectory(strdocs & "\" & FSname, path & "\" & FSname, False) Then
                                If Directory.Exists(path & "\DB") Then DeleteFolder(path & "\DB")
                                If Directory.Exists(path & "\" & FSname) Then DeleteFolder(path & "\" & FSname)
                                chkCopyEroor = False
                                XtraMessageBox.Show(Message("SE27"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            Docsdbattach(path)

                        End If
                    End If
                End If
            Else
                blnMoverepositoryMessage = False
                Exit Sub
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Attaches the database from path and checks that it is usable, returning the result and also
    ''' storing it in blnDBExists. A connection failure, a missing table, or a FILESTREAM status
    ''' other than 2 all give False. The Finally block disposes the connection on every exit,
    ''' including the early returns.
    ''' </summary>
    Private Function dbExist(ByVal path As String) As Boolean

        Dim strConnection As String = "Data Source='" & sqlinstance & "';Initial Catalog=" & DBName & ";Persist Security Info=True;User ID=DVSBSA;Password='" & DVsa & "'"
        Dim sqlconn1 As New System.Data.SqlClient.SqlConnection(strConnection)
        Dim cmd1 As SqlCommand
        Dim da As SqlDataAdapter
        Dim chk As New DataSet
        ' The current repository root is read from the registry, so the detach choice below
        ' depends on where the live files are, not on the target path.
        strDocsLocation = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation")
        blnDBExists = False

        Try
            srvconnection()

            ' dbDetach receives True when both the data and log files exist at the current
            ' location and False otherwise.
            If File.Exists(strDocsLocation & "\DB\" & DBName & ".mdf") And File.Exists(strDocsLocation & "\DB\" & DBName & "_log.ldf") Then

                dbDetach(True)
            Else

                dbDetach(False)
            End If
            Docsdbattach(path)
            Try
                sqlconn1.Open()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If DVCommon.ModMain.show_error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                blnDBExists = False
                Return blnDBExists
            End Try

            If sqlconn1.State = ConnectionState.Open Then
                ' A valid repository must contain both user tables, so exactly two rows are
                ' expected. For example, a database holding only CONTAINER returns one row and is
                ' rejected with SE26.
                cmd1 = New SqlCommand("SELECT * FROM DBO.SYSOBJECTS WHERE XTYPE = 'U' AND (NAME='CONTAINER' OR NAME='FOLDERSTRUCTURE')")
                cmd1.Connection = sqlconn1
                da = New SqlDataAdapter(cmd1)
                da.Fill(chk)
                If chk.Tables(0).Rows.Count = 2 Then
                    ' A FILESTREAM status of 2 is the only accepted value. Any other status shows
                    ' SE30 and gives False.
                    If chkFileStreamStatus(sqlinstance, SApwd, DBName, dbUserName) <> 2 Then
                        XtraMessageBox.Show(Message("SE30"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        blnDBExists = False
                    Else
                        blnDBExists = True
                    End If
                    Try
                        da.Dispose()
                        cmd1.Dispose()
                        sqlconn1.Dispose()
                        Return blnDBExists
                    Catch ex As Exception
                    End Try
                Else
                    XtraMessageBox.Show(Message("SE26"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    da.Dispose()
                    cmd1.Dispose()
                    sqlconn1.Dispose()
                    ' The rejected database is detached again so it does not stay attached from
                    ' the wrong location.
                    srvconnection()
                    dbDetach()
                    blnDBExists = False
                End If

            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            blnDBExists = False
        Finally
            sqlconn1.Dispose()
        End Try
        Return blnDBExists
    End Function
    ''' <summary>
    ''' Attaches the database from the DB folder and the file-store folder under dbpath through SMO,
    ''' rebuilding the log. The connection opened first serves only to confirm the instance is
    ''' reachable. If it cannot open, the failure is logged and the method returns quietly without
    ''' attaching, so callers get no exception in that case.
    ''' </summary>
    Private Sub Docsdbattach(ByVal dbpath As String)
        Dim strConnection As String
        dbpswd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa")
        dbpswd = Decrypt(dbpswd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
        ' No Initial Catalog is given, so the connection goes to the login's default database
        ' rather than to the database about to be attached.
        strConnection = "Data Source='" & sqlinstance & "';Persist Security Info=True;User ID=DVSBSA;Password='" & dbpswd & "'"

        Dim sqlconn1 As New System.Data.SqlClient.SqlConnection(strConnection)
        Dim cmd1 As New SqlCommand()
        Try

            Try

                sqlconn1.Open()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If DVCommon.ModMain.show_error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                Exit Sub
            End Try
            Dim srvconn1 As ServerConnection = New ServerConnection(sqlinstance, "DVSBSA", dbpswd)
            Dim sqlsrv1 As Microsoft.SqlServer.Management.Smo.Server = New Microsoft.SqlServer.Management.Smo.Server(srvconn1)

            Dim strMdfFullPath As String
            Dim strLdfFullPath As String
            Dim strFsFullPath As String
            Dim filecoll As StringCollection = New StringCollection

            strMdfFullPath = dbpath & "\DB\" & DBName & ".mdf"
            strLdfFullPath = dbpath & "\DB\" & DBName & "_log.ldf"
            strFsFullPath = dbpath & "\" & FSname
            ' The file list is filled only when the data file, log file and file-store folder all
            ' exist. Otherwise AttachDatabase is called with an empty list.
            If File.Exists(strMdfFullPath) And File.Exists(strLdfFullPath) And Directory.Exists(strFsFullPath) Then
                filecoll.Add(strMdfFullPath)
                filecoll.Add(strLdfFullPath)
                filecoll.Add(strFsFullPath)
            End If
            ' RebuildLog lets SMO create a new log if the supplied one cannot be used.
            sqlsrv1.AttachDatabase(DBName, filecoll, AttachOptions.RebuildLog)

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If DVCommon.ModMain.show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            ' Attach failures are rethrown after logging, so moverepository's handler sees them
            ' too.
            Throw ex
        Finally
            sqlconn1.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the drive through the WMI Win32_LogicalDisk class and returns its numeric
    ''' DriveType. The text description is used only for the log line. For example, "C:" on a fixed
    ''' disk gives "3", which is logged as "Local Disk" and returned as 3.
    ''' </summary>
    Public Function GetDriveType(ByVal DriveLetter As String) As Integer
        'Function     : GetDriveType(DriveLetter As String) As Integer
        'Description  : Reterives the type of drive pointed to by DriveLetter

        On Error Resume Next

        Dim disk As ManagementObject = New ManagementObject("win32_logicaldisk." & _
                                      "deviceid=""" & DriveLetter & """")
        disk.Get()
        Dim strDriveType, strDriveDesc As String

        strDriveType = disk("DriveType").ToString()

        Select Case strDriveType
            Case "0"
                strDriveDesc = "Unknown"
            Case "1"
                strDriveDesc = "No Root Directory"
            Case "2"
                strDriveDesc = "Removable Disk"
            Case "3"
                strDriveDesc = "Local Disk"
            Case "4"
                strDriveDesc = "Network Drive"
            Case "5"
                strDriveDesc = "Compact Disc"
            Case "6"
                strDriveDesc = "RAM Disk"
            Case Else
                strDriveDesc = "Unknown"
        End Select
        disk = Nothing
        WriteLogServer("Disk drive type is " & strDriveType & " and description is " & strDriveDesc)
        Return CInt(strDriveType)

    End Function

    ''' <summary>
    ''' Compares the database collation read now (postCollation) with preCollation set elsewhere.
    ''' When they differ, and the console is not in user mode, it rebuilds the instance's system
    ''' databases with the new collation. It then re-enables FILESTREAM, reattaches the data through
    ''' restoreDBatach, recreates the service login and restarts services. It returns True when no
    ''' rebuild is needed or the rebuild succeeds, and False after a logged exception.
    ''' </summary>
    Private Function changeColation() As Boolean
        Try
            Try

                Dim SQLResult As String = CType(objDB.cmdExecuteScalar("SELECT DATABASEPROPERTYEX('" & DBName & "', 'Collation') SQLCollation", False), String)
            Catch ex As Exception
            End Try
            Try
                postCollation = CType(objDB.cmdExecuteScalar("SELECT DATABASEPROPERTYEX('" & DBName & "', 'Collation') SQLCollation", False), String)

                If Not strConnectMode = connMode.User Then
                    ' In VB string comparison Nothing equals "", so both halves test the same
                    ' thing. The rebuild runs only when both collations are non-empty and differ,
                    ' for example pre "SQL_Latin1_General_CP1_CI_AS" against post
                    ' "Latin1_General_CI_AS".
                    If ((Not postCollation = Nothing And Not preCollation = Nothing) Or (Not postCollation = "" And Not preCollation = "")) AndAlso Not postCollation = preCollation Then
                        WriteLogServer("PostCollation is : " & postCollation & " and PreCollation is : " & preCollation)
                        XtraMessageBox.Show(Message("BR60"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        connWait = New DevExpress.Utils.WaitDialogForm(My.Resources.WaitDlgMsg_Collation1, My.Resources.WaitDlgMsg_Collation, New System.Drawing.Size(My.Resources.WaitDlgMsg_Collation1.Length + 425, 78), Me)
                        connWait.Show()

                        Dim value As Integer
                        If is64Bit() Then
                            value = 64
                        Else
                            value = 32
                        End If
                        Dim strSAPwd As String
                        strSAPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd")
                        strSAPwd = Decrypt(strSAPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)

                        WriteLogServer("MELRANEX IS REBUILD SQL DATABASE BASE ON THE POST COLLATION")
                        ' SQL Setup is run quietly with the RebuildDatabase action, which
                        ' recreates the system databases using the new collation. The sa password
                        ' is passed so the instance remains reachable with the stored credentials
                        ' afterwards.
                        Dim strarg As String = "/q /ACTION=RebuildDatabase /INSTANCENAME=melranex /SAPWD=" & strSAPwd & " /SQLSYSADMINACCOUNTS=BUILTIN\ADMINISTRATORS /SqlCollation=" & postCollation & " /hideconsole"
                        Dim proc As Process = Process.Start(System.Windows.Forms.Application.StartupPath & "\SQL\SETUP.exe", strarg)
                        ' The method blocks until setup exits, because the connection that follows
                        ' needs the rebuilt instance.
                        proc.WaitForExit()
                        WriteLogServer("MELRANEX DATABASE IS REBUILDED AND CHANGED THE COLLATION")
                        Dim connstring As String = "Data Source=" & sqlInstanceName & ";Initial Catalog=master;User ID=sa;Password=" & strSAPwd

                        Dim sqlCon As SqlConnection = New SqlConnection(connstring)
                        sqlCon.Open()
                        Dim sqlcmd As New SqlCommand()
                        ' Level 1 enables FILESTREAM for T-SQL access at the instance level, which
                        ' the attached repository needs after the rebuild resets instance
                        ' settings.
                        sqlcmd.CommandText = "EXEC sp_configure filestream_access_level, 1 RECONFIGURE"
                        sqlcmd.Connection = sqlCon
                        sqlcmd.ExecuteNonQuery()
                        sqlCon.Close()
                        WriteLogServer("FILESTREAM CONFIGURE SUCCESSFULLY AT INSTANCE LEVEL.")
                        restoreDBatach("recollation")
                        Dim sqlconn As SqlConnection = New SqlConnection(connstring)
                        Dim sqlsrvsql As Microsoft.SqlServer.Management.Smo.Server = New Microsoft.SqlServer.Management.Smo.Server(New ServerConnection(sqlconn))
                        Dim sr As StreamReader = New StreamReader(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.GetType(), "CREATEMELRANEXLOGIN.sql"))
                        Dim strQuery As String = sr.ReadToEnd
                        sr.Close()
                        sr.Dispose()

                        ' The fixed login literal in the embedded script is swapped for the
                        ' configured password, with single quotes doubled so the value stays a
                        ' valid T-SQL string literal.
                        strQuery = strQuery.Replace("DVSBSA_8uSr@CLd8", DVsa.Replace("'", "''"))

                        Try
                            sqlsrvsql.ConnectionContext.ExecuteNonQuery(strQuery)
                        Finally
                            sqlconn.Dispose()
                        End Try
                        WriteLogServer("MELRANEX LOGIN CREATED SUCCESSFULLY")
                        Start_Service(Service.All)
                        connWait.Dispose()
                    End If
                End If

                Return True
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
                Return False
            End Try
        Finally
            ' The wait dialog is disposed here on every exit, including the exception path, so it
            ' never stays on screen.
            If Not connWait Is Nothing Then
                connWait.Dispose()
            End If


        End Try

    End Function

    ''' <summary>
    ''' Asks for confirmation before stopping all services. Declining exits before any wait dialog
    ''' is created. On success the tab state, service status and tray icon are refreshed.
    ''' </summary>
    Private Sub StopAllServices()
        Try
            If XtraMessageBox.Show(Message("SR1"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New System.Drawing.Size(170, 50), Me)
                connWait.Show()
                Stop_Service(Service.All, False)
                showtab_change(False, 4)
            Else
                Exit Sub
            End If
            service_status()
            RefreshIcon()
            connWait.Dispose()
        Catch ex As Exception
            If Not connWait Is Nothing Then
                connWait.Dispose()
            End If
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Starts all services and then picks the tab layout by connection mode: user mode gets
    ''' showtab_change(False, 3) and other modes get showtab_change(True, 0). The Finally block
    ''' disposes the wait dialog even when the catch exits early.
    ''' </summary>
    Private Sub StartAllServices()
        Try

            Try

                connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New System.Drawing.Size(170, 50), Me)
                connWait.Show()
                Start_Service(Service.All)
                If strConnectMode = connMode.User Then
                    showtab_change(False, 3)
                Else
                    showtab_change(True, 0)
                End If
                service_status()
                ' The logged-in user count is refreshed after start, since sessions may have
                ' changed while services were down.
                lblusercount.Text = userLoggedInCount()
                RefreshIcon()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
                Exit Sub
            End Try
        Finally
            connWait.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Performs a full stop followed by a full start, then refreshes the same state that
    ''' StartAllServices does.
    ''' </summary>
    Private Sub RestartAllServices()
        Try

            Try

                connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.frmServer_Waitdlgmsg11, New System.Drawing.Size(275, 50), Me)
                connWait.Show()
                Stop_Service(Service.All, False)
                Start_Service(Service.All)
                If strConnectMode = connMode.User Then
                    showtab_change(False, 3)
                Else
                    showtab_change(True, 0)
                End If
                service_status()
                lblusercount.Text = userLoggedInCount()
                RefreshIcon()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
                Exit Sub
            End Try
        Finally
            connWait.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Focuses the first top-level tree node whose first column text matches the resource caption.
    ''' If no node matches, nothing changes.
    ''' </summary>
    Private Sub hlDetails_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlDetails.OpenLink
        Try

            Dim ind As Integer
            For ind = 0 To trvleft.Nodes.Count - 1
                If trvleft.Nodes(ind)(0).ToString = My.Resources.frmServer_trvLeft_Node8 Then
                    trvleft.SetFocusedNode(trvleft.Nodes(ind))
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try


    End Sub


    ''' <summary>
    ''' Handles the exit button. It saves the current skin, clears the stored window handle, and
    ''' ends the process.
    ''' </summary>
    Private Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            ' The tray icon is cleared and disposed before ending so it does not linger in the
            ' notification area.
            dvpNotifyIcon.Icon = Nothing
            dvpNotifyIcon.Dispose()
            blnExit = True
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("skin", strskinname)
            Registry.CurrentUser.OpenSubKey("Software\Melranex\Server", True).SetValue("DVHandle", "")  'Added for Assisted Automation
            ' Pending messages are processed before End, because End stops the process at once
            ' without further cleanup.
            Application.DoEvents()
            End
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns False and shows BR4 when the backup schedule location is blank or whitespace. If an
    ''' exception is caught, the function falls through and returns the default False.
    ''' </summary>
    Function checkScheduleData() As Boolean
        Try
            If txtBackupSchLoc.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("BR4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Uses the same rule as checkScheduleData but applies it to the restore location text box.
    ''' </summary>
    Function checkRestoreData() As Boolean
        Try
            If txtRestoreLocation.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("BR4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens TempServer modally and disposes it once the dialog closes.
    ''' </summary>
    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton1.Click
        Dim frmTemp As New TempServer()
        frmTemp.ShowDialog()
        frmTemp.Dispose()
    End Sub
End Class
