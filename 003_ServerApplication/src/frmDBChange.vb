' Lets the user point the server at an existing SQL Server database. The user picks or types an
' instance, verifies the credentials against master, and then chooses a database from the list
' that verification fills. Each change of selection runs chkEmpty_DB, which checks for the
' expected tables and records the result in blnGotoDBempyfuncion so btnOk_Click can skip a
' repeated check. On OK the code checks the server version, filestream and full-text status, runs
' the embedded login script with the entered password, and writes the instance, database, user and
' encrypted password to the local machine registry. Handlers log exceptions with WriteLogServer
' and show them only when show_error is set.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports DevExpress
Imports DevExpress.XtraEditors
Imports DVCommon
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo
Public Class frmDBChange
    ''' <summary>
    ''' Written to the registry as InstallDBbyUs; btnOk_Click sets it to False before saving.
    ''' </summary>
    Private blnInstallDBbyUs As Boolean
    ''' <summary>
    ''' saPwd, sqlInstanceName and DBName are set only by btnOk_Click, after the login script ran,
    ''' and hold the values it then writes to the registry.
    ''' </summary>
    Private saPwd As String
    Private sqlInstanceName As String
    Private DBName As String
    ''' <summary>The dialog's own connections; the program's connectionString is rebuilt by the caller after OK.</summary>
    Private connectionString As String
    Private dbAdminpwd As String
    ''' <summary>
    ''' Created afresh in lnkVerify_OpenLink with the entered instance and credentials, then used to
    ''' list that instance's databases.
    ''' </summary>
    Dim objsqlInstance As SQLINSTANCES.SQLInfoEnumerator
    ''' <summary>
    ''' Wait dialog shared by btnOk_Click and lnkVerify_OpenLink; each creates a new one and
    ''' disposes it when finished.
    ''' </summary>
    Dim connWait As DevExpress.Utils.WaitDialogForm
    Private Sub hlGetInstance_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlGetInstance.OpenLink
        Try


            ' A different instance makes the current database list stale, so the selection is
            ' cleared and locked until lnkVerify_OpenLink fills the list again.
            ledatabase.EditValue = ""
            ledatabase.Properties.ReadOnly = True
            lblDB.Enabled = False

            Dim frmSqlInsOnNetwork As New frmSQLInstancesOnNetwork

            If frmSqlInsOnNetwork.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' A negative FocusedRowHandle means no row is focused; the instance box then keeps
                ' its old text even though the picker returned OK.
                If frmSqlInsOnNetwork.gvinstances.FocusedRowHandle >= 0 Then
                    ' The instance name is taken from the first column of the focused row.
                    Me.txtInstanceName.Text = frmSqlInsOnNetwork.gvinstances.GetRowCellValue(frmSqlInsOnNetwork.gvinstances.FocusedRowHandle, frmSqlInsOnNetwork.gvinstances.Columns(0).FieldName)
                End If
            End If
            frmSqlInsOnNetwork.Dispose()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub
    Private Sub hlSAValidate_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hlSAValidate.OpenLink
        Dim conAdmin As SqlConnection
        Try
            'code added to test the login information provided when clicke  login test link.

            connectionString = (New SqlConnectionStringBuilder With {.DataSource = txtInstanceName.Text, .InitialCatalog = "master", .UserID = txtDBUser.Text.Trim(), .Password = txtpwd.Text}).ConnectionString

            ' The connection targets master, so it tests only the instance and login, not a
            ' database; the string is also left in the shared connectionString field.
            conAdmin = New SqlConnection(connectionString)
            Try
                conAdmin.Open()
            Catch ex As Exception
                ' The kind of failure is found by matching the exception text against resource
                ' strings: network errors give SE11, failed logins SE12 and anything else SE13,
                ' and each returns before the success message.
                If ex.Message.Contains(My.Resources.Err_NetworkRelated) Then
                    XtraMessageBox.Show(Message("SE11"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf ex.Message.Contains(My.Resources.Err_LoginFailed) Then
                    XtraMessageBox.Show(Message("SE12"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    XtraMessageBox.Show(Message("SE13"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If
            End Try
            If conAdmin.State = ConnectionState.Open Then
                XtraMessageBox.Show(Message("SE14"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            conAdmin.Close()
            conAdmin.Dispose()
        End Try

    End Sub

    Private Sub frmDBChange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            LoadApplicationIcon(Me)

            Me.Text = strDVTitleServer
            lblExistInstance.Text = My.Resources.frmdbchng_lblExistInstance
            ' Clearing the flag makes btnOk_Click run chkEmpty_DB at least once for this dialog,
            ' even if no selection change has fired.
            blnGotoDBempyfuncion = False
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the selected database opens with the entered credentials and holds
    ''' both user tables CONTAINER and FOLDERSTRUCTURE. An empty selection or a failed open leaves
    ''' the Boolean default, False.
    ''' </summary>
    Public Function chkEmpty_DB() As Boolean
        Dim conAdmin As SqlConnection
        Dim DocAdapterPTCTab As SqlDataAdapter
        Dim DocCommandPTCTab As SqlCommand
        Dim dsDBCheck As New DataSet

        Try
            ' Exit Try jumps to Finally with the result still False.
            If ledatabase.EditValue.ToString.Trim = "" Then
                Exit Try
            End If
            connectionString = (New SqlConnectionStringBuilder With {.DataSource = txtInstanceName.Text, .InitialCatalog = ledatabase.EditValue.ToString.Trim, .UserID = txtDBUser.Text.Trim(), .Password = txtpwd.Text}).ConnectionString
            conAdmin = New SqlConnection(connectionString)
            Try
                conAdmin.Open()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error Then
                    MessageBox.Show(ex.ToString)
                End If
                chkEmpty_DB = False
                Exit Try
            End Try

            ' This is set as soon as a connection opens and cleared again when the table check
            ' fails, so btnOk_Click calls this function again only for a database not yet passed.
            blnGotoDBempyfuncion = True
            If conAdmin.State = ConnectionState.Open Then

                ' XTYPE 'U' limits the match to user tables, and the row count must be exactly 2.
                ' For example, a database with only CONTAINER yields 1 row and is refused with
                ' CR3.
                DocCommandPTCTab = New SqlCommand("SELECT * FROM DBO.SYSOBJECTS WHERE XTYPE = 'U' AND (NAME='CONTAINER' OR NAME='FOLDERSTRUCTURE')")
                DocCommandPTCTab.Connection = conAdmin
                DocAdapterPTCTab = New SqlDataAdapter(DocCommandPTCTab)
                DocAdapterPTCTab.Fill(dsDBCheck)
                If dsDBCheck.Tables(0).Rows.Count <> 2 Then
                    XtraMessageBox.Show(Message("CR3"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    chkEmpty_DB = False
                    blnGotoDBempyfuncion = False
                    Exit Try
                Else
                    chkEmpty_DB = True
                End If
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            ' Closes only a connection that actually opened; an exit before the connection was
            ' created leaves conAdmin as Nothing.
            If Not conAdmin Is Nothing AndAlso conAdmin.State = ConnectionState.Open Then
                conAdmin.Close()

            End If

        End Try
    End Function
    Private Sub ledatabase_EditValueChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ledatabase.EditValueChanged
        Try
            ' The result is ignored here because the flag carries it; the call still shows CR3 at
            ' once when the tables are missing.
            chkEmpty_DB()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Checks the inputs in a fixed order and stops at the first failure with its own message. Only
    ''' when every check passes are the login script and the registry writes done and the dialog
    ''' closed with OK.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim conAdmin As SqlConnection
        Dim dbver As Integer

        Try
            'SQL Database not selected
            If ledatabase.EditValue.ToString.Trim = "" Then
                XtraMessageBox.Show(Message("SE28"), strDVTitleServer, MessageBoxButtons.OK)
                Exit Sub
            End If

            If txtInstanceName.Text.Trim = "" Then
                XtraMessageBox.Show(Message("SE9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If txtpwd.Text.Trim = "" Then
                XtraMessageBox.Show(Message("SE7"), strDVTitleServer, MessageBoxButtons.OK)
                Exit Sub
            End If
            ' The table check repeats only if it has not passed for the current selection. A False
            ' result has already shown its message, so the click just returns.
            If blnGotoDBempyfuncion = False Then
                Dim dbempt As Boolean
                dbempt = chkEmpty_DB()
                If dbempt = False Then
                    Exit Sub
                End If
            End If

            ' The version comes from getDBVersion with the entered credentials; values of 9 and
            ' below are refused with SE35 in the Else branch.
            dbver = getDBVersion(txtInstanceName.Text.Trim, txtpwd.Text.Trim, txtDBUser.Text.Trim)

            If dbver > 9 Then

                ' For a named instance such as HOST\INST, only INST, the part after the backslash,
                ' goes to enableFileStream; an instance name without a backslash skips the call.
                If txtInstanceName.Text.ToString.Contains("\") Then
                    Dim instsplitvalue As String() = txtInstanceName.Text.ToString.Split("\")
                    enableFileStream(instsplitvalue(1).ToString)
                End If

                Dim fsexit As Integer
                ' Result codes: 1 shows SE29 and stops, 2 is logged and setup continues, 3 is
                ' logged and stops without a message, and any other value continues.
                fsexit = chkFileStreamStatus(txtInstanceName.Text.Trim, txtpwd.Text.Trim, ledatabase.EditValue.ToString.Trim, txtDBUser.Text.Trim)
                If fsexit = 1 Then
                    XtraMessageBox.Show(Message("SE29"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If fsexit = 2 Then
                    WriteLogServer("DB CHANGE - Selected database already contains Melranex filestream. Melranex will automatically attached the existing filestream")

                ElseIf fsexit = 3 Then
                    WriteLogServer("error while configure filestream please re try")

                    Exit Sub
                End If

                Dim fulltxtexit As Boolean
                ' No database name is passed, so this judges the instance only; False stops with
                ' SE34.
                fulltxtexit = chkFullTextStatus(txtInstanceName.Text.Trim, txtpwd.Text.Trim, txtDBUser.Text.Trim)

                If fulltxtexit = False Then
                    XtraMessageBox.Show(Message("SE34"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            Else
                XtraMessageBox.Show(Message("SE35"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            connectionString = (New SqlConnectionStringBuilder With {.DataSource = txtInstanceName.Text, .InitialCatalog = "master", .UserID = txtDBUser.Text.Trim(), .Password = txtpwd.Text.Trim()}).ConnectionString
            conAdmin = New SqlConnection(connectionString)
            conAdmin.Open()
            ' The opened master connection is wrapped in an SMO Server so the script below runs
            ' through its ConnectionContext.
            Dim SERVER11 As New Server(New ServerConnection(conAdmin))
            'code added for show the wait form 
            connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New Size(150, 50), Me)
            connWait.Show()

            'read the login script from the embedded resource
            Dim objreadcreatelogin As StreamReader = New StreamReader(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.GetType(), "CREATEMELRANEXLOGIN.sql"))
            ' The script is a resource embedded in this assembly, found by the namespace of this
            ' form's type; if it is absent the stream is Nothing, the StreamReader constructor
            ' throws, and the Catch takes over.
            Dim selectscriptlogin As String = objreadcreatelogin.ReadToEnd() 'Read the contents of the file into a string
            objreadcreatelogin.Close()
            objreadcreatelogin.Dispose()

            'put the entered password into the login script
            selectscriptlogin = selectscriptlogin.Replace("DVSBSA_8uSr@CLd8", txtpwd.Text.Trim.Replace("'", "''"))
            ' The preceding Replace has put the trimmed password in place of the script's fixed
            ' token, with each single quote doubled (ab'c becomes ab''c) so the T-SQL string
            ' literal stays valid.
            SERVER11.ConnectionContext.ExecuteNonQuery(selectscriptlogin)

            conAdmin.Close()

            ' The wait dialog closes only after the script succeeded; on an exception the Catch
            ' disposes it instead.
            connWait.Dispose()
            blnInstallDBbyUs = False
            saPwd = txtpwd.Text.Trim
            ' The trimmed password is kept both in the field and in the shared DVsa value.
            DVsa = txtpwd.Text.Trim

            sqlInstanceName = txtInstanceName.Text
            DBName = ledatabase.EditValue.ToString.Trim()

            Dim regInstallbyUs As RegistryKey
            ' Each CreateSubKey below opens or creates the same key under HKEY_LOCAL_MACHINE, so
            ' all values land side by side. A failure to write there goes to the Catch, and the
            ' dialog stays open.
            regInstallbyUs = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            regInstallbyUs.SetValue("InstallDBbyUs", blnInstallDBbyUs)

            Dim reg As RegistryKey
            reg = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            ' SAPwd and DVSBSa both receive the same encrypted form of the trimmed password.
            reg.SetValue("SAPwd", Encrypt(Trim(saPwd), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            Dim regsa As RegistryKey
            regsa = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            regsa.SetValue("DVSBSa", Encrypt(Trim(saPwd), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))

            'code added to create registry key for sql server instance name
            Dim regsql As RegistryKey
            regsql = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            regsql.SetValue("SQLInstanceName", sqlInstanceName)

            'code added to create registry key for database name
            Dim regdbname As RegistryKey
            regdbname = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            regdbname.SetValue("DBName", DBName)

            'code added to create registry key for database user
            Dim reguser As RegistryKey
            reguser = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            reguser.SetValue("DBUser", txtDBUser.Text.Trim)
            ' Reached only after every registry value is written; setting DialogResult closes the
            ' modal dialog with OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
            ' connWait may still be Nothing if the failure came before the wait dialog was
            ' created.
            If Not connWait Is Nothing Then
                connWait.Dispose()
            End If

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' An empty password ends the verification silently, before any wait dialog is shown.
    ''' </summary>
    Private Sub lnkVerify_OpenLink(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkVerify.OpenLink
        If txtpwd.Text.Trim = "" Then
            Exit Sub
        End If

        Dim conwithpwd As SqlClient.SqlConnection

        Try

            ' Disposed in the outer Finally, which also runs on every Exit Sub below.
            connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_VerifyConn, New Size(200, 50), Me)
            connWait.Show()

            Try 'test whether the user provided information has admin permissions on the entered sql server instance. 
                connectionString = (New SqlConnectionStringBuilder With {.DataSource = txtInstanceName.Text, .InitialCatalog = "master", .UserID = txtDBUser.Text.Trim(), .Password = txtpwd.Text}).ConnectionString
                conwithpwd = New SqlClient.SqlConnection(connectionString)
                Try
                    conwithpwd.Open()
                Catch ex As Exception
                    ' Any open failure clears the password box, so btnOk_Click refuses to go on
                    ' until the password is typed again. Unlike hlSAValidate_OpenLink, unmatched
                    ' errors also show SE11.
                    If ex.Message.Contains(My.Resources.Err_NetworkRelated) Then
                        txtpwd.Text = ""
                        XtraMessageBox.Show(Message("SE11"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    ElseIf ex.Message.Contains(My.Resources.Err_LoginFailed) Then
                        txtpwd.Text = ""
                        XtraMessageBox.Show(Message("SE12"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        txtpwd.Text = ""
                        XtraMessageBox.Show(Message("SE11"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End Try
                'connection opened sucessfully.


                objsqlInstance = New SQLINSTANCES.SQLInfoEnumerator
                ' The enumerator gets the same user, untrimmed password and instance that just
                ' opened successfully.
                objsqlInstance.Username = txtDBUser.Text.Trim()
                objsqlInstance.Password = txtpwd.Text
                objsqlInstance.SQLServer = txtInstanceName.Text


                ' The enumerated databases become the lookup's data source, and its columns are
                ' rebuilt from that list before the first column is renamed.
                ledatabase.Properties.DataSource = objsqlInstance.EnumerateSQLServersDatabases
                ledatabase.Properties.PopulateViewColumns()
                gvleDatabase.Columns(0).Caption = My.Resources.Cap_Database
                ' The first listed database is preselected while the editor's events are locked,
                ' then the list is made editable.
                ledatabase.Properties.LockEvents()
                ledatabase.EditValue = gvleDatabase.GetRowCellValue(0, gvleDatabase.Columns(0).FieldName)
                ledatabase.Properties.ReadOnly = False
                ledatabase.Properties.UnLockEvents()
                ' The database label and the OK button become usable only after a successful
                ' listing.
                lblDB.Enabled = True
                btnOk.Enabled = True

            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If show_error Then
                    MessageBox.Show(ex.ToString)
                End If
            Finally

                ' This inner Finally closes the connection even when an Exit Sub in the inner
                ' Catch leaves early.
                conwithpwd.Close()
                conwithpwd.Dispose()
            End Try
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Runs on every path, including the early exits, so no wait dialog stays open.
            connWait.Dispose()
        End Try
    End Sub
End Class
