' Event handlers and helpers for the server form cover four areas: audit querying, the database
' connection, moving the document repository, and refreshing the settings shown on screen.
' FillUser loads the audit filter lists. btnAuditBrowse_Click sets the folder ID that
' btnAuditQuery_Click later passes to the audit report. btnDatabse_Click and cmdRepLocation_Click
' both re-read connection and location values from the server's registry key and rely on
' module-level state such as objDB and connWait. DefaultSetting copies the registry and connection
' values into the labels; it runs after a database change, and the repository move ends by calling
' Repository and RefreshIcon.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraWizard
Imports System.Management
Imports System.ServiceProcess
Imports System.ServiceProcess.ServiceController
Imports Microsoft.Win32.Registry
Imports System.Threading
Imports System.Configuration.Install
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports Server_Application.MainModule
Imports DVCommon.ModMain
Imports DVCommon
Imports DevExpress.Utils
Imports DevExpress.XtraBars

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Varibales"
    ''' <summary>
    ''' Holds the vault browser from the latest audit Browse click, so the arrays of the chosen
    ''' entry can be read after the dialog closes.
    ''' </summary>
    Dim objopenvault As OpenVault.frmOpenvault
    ''' <summary>
    ''' Set by btnAuditBrowse_Click. strFileId stays empty when the vault root is chosen, and it is
    ''' passed unchanged to frmAuditNew as the folder filter.
    ''' </summary>
    Dim strfilename, strFileId As String
    ''' <summary>
    ''' Set by cmdRepLocation_Click when the target "DVSB Data" folder already exists, then handed
    ''' to moverepository.
    ''' </summary>
    Dim blnDocsExists As Boolean
    ''' <summary>
    ''' Full target path of the repository move. It starts as the picked folder and ends as
    ''' "&lt;folder&gt;\DVSB Data".
    ''' </summary>
    Private docsPath As String
#End Region

#Region "Controls"
#End Region

#Region "Audit Functions"

    ''' <summary>
    ''' This function fills the user name and Audit event field filters
    ''' </summary>
    ''' <remarks></remarks>
    Private Overloads Sub FillUser()
        ' Receives the user list from objDB.cmdDataset under the table name "FILLUSERNAME".
        Dim ds As New DataSet
        Dim dtAudit As DataTable

        Dim rowAudit As DataRow
        Dim i As Integer
        Dim strColOne As String
        Dim strColTwo As String
        Try
            ' The event table is built in memory, so the event names come from localized resources
            ' rather than the database.
            dtAudit = New DataTable
            dtAudit.Columns.Add("EventName", Type.GetType("System.String"))
            dtAudit.Columns.Add("EventID", Type.GetType("System.Int32"))

            ' There are 23 names here. IDs are i+1 with i starting at 1, so they run from 2 to 24,
            ' and the 18th entry (ID 19) is skipped. The last name (Items35) therefore gets ID 24.
            auditValues = New String() {My.Resources.frmAudit_Events_Items1, My.Resources.frmAudit_Events_Items2, My.Resources.frmAudit_Events_Items3, My.Resources.frmAudit_Events_Items4, My.Resources.frmAudit_Events_Items5, My.Resources.frmAudit_Events_Items6, _
                                        My.Resources.frmAudit_Events_Items7, My.Resources.frmAudit_Events_Items8, My.Resources.frmAudit_Events_Items9, My.Resources.frmAudit_Events_Items10, My.Resources.frmAudit_Events_Items11, My.Resources.frmAudit_Events_Items12, _
                                        My.Resources.frmAudit_Events_Items13, My.Resources.frmAudit_Events_Items14, My.Resources.frmAudit_Events_Items15, My.Resources.frmAudit_Events_Items16, My.Resources.frmAudit_Events_Items17, My.Resources.frmAudit_Events_Items18, _
                                        My.Resources.frmAudit_Events_Items19, My.Resources.frmAudit_Events_Items20, My.Resources.frmAudit_Events_Items21, My.Resources.frmAudit_Events_Items22, My.Resources.frmAudit_Events_Items35}
            i = 1
            For Each strColOne In auditValues
                If i <> 18 Then
                    rowAudit = dtAudit.NewRow()
                    rowAudit.Item("EventName") = strColOne
                    rowAudit.Item("EventID") = i + 1
                    dtAudit.Rows.Add(rowAudit)
                End If
                i = i + 1
            Next

            ' Share-link events are added only when ShowShareLink is set. They are numbered from
            ' i=123, so their 12 names get IDs 124 to 135, leaving a gap after 24.
            If ShowShareLink Then
                i = 123
                auditValues = New String() {My.Resources.frmAudit_Events_Items23, My.Resources.frmAudit_Events_Items24, My.Resources.frmAudit_Events_Items25, My.Resources.frmAudit_Events_Items26, My.Resources.frmAudit_Events_Items27, My.Resources.frmAudit_Events_Items28, _
                                        My.Resources.frmAudit_Events_Items29, My.Resources.frmAudit_Events_Items30, My.Resources.frmAudit_Events_Items31, My.Resources.frmAudit_Events_Items32, My.Resources.frmAudit_Events_Items33, My.Resources.frmAudit_Events_Items34}
                For Each strColTwo In auditValues
                    rowAudit = dtAudit.NewRow()
                    rowAudit.Item("EventName") = strColTwo
                    rowAudit.Item("EventID") = i + 1
                    dtAudit.Rows.Add(rowAudit)
                    i = i + 1
                Next
            End If
            ' The checked combo joins the selected items with ';'. Its value member is EventID, so
            ' the query handler reads numeric IDs, not names.
            chkAudit.Properties.SeparatorChar = ";"c
            chkAudit.Properties.DataSource = dtAudit
            chkAudit.Properties.DisplayMember = "EventName"
            chkAudit.Properties.ValueMember = "EventID"

            ' The value member is a computed column named DELFLAG, built in SQL from USERID and
            ' DELFLAG. USERNAME is only the display text.
            objDB.cmdDataset("SELECT USERNAME,USERID+DELFLAG DELFLAG FROM USERMASTER ORDER BY USERNAME", ds, "FILLUSERNAME")
            chkUser.Properties.DataSource = ds.Tables("FILLUSERNAME")
            chkUser.Properties.DisplayMember = "USERNAME"
            chkUser.Properties.ValueMember = "DELFLAG"


        Catch exp As Exception
            WriteLogServer(exp.ToString)
            If Show_Error Then MessageBox.Show(exp.ToString)
        End Try
    End Sub

    Private Sub btnAuditBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnAuditBrowse.Click
        Try
            ' The browser is opened for the server in "QSEARCH" mode with a "*.msg" filter. Only
            ' the first entry of the returned path arrays is used.
            objopenvault = New OpenVault.frmOpenvault(strUserId, "QSEARCH", "", False, "*.msg", "DV", False, OpenVault.frmOpenvault.OpenVaultCallFrom.Server)
            objopenvault.DefaultLocation = "Melranex"
            If objopenvault.ShowDialog() = DialogResult.OK Then
                ' An ID of "DV" marks the vault root. In that case the fixed root label is shown
                ' and the file ID is cleared, so the audit query is not restricted to a folder.
                If objopenvault.arrIDPath(0) = "DV" Then
                    strfilename = "Melranex"
                    strFileId = ""
                    txtDocsLocation.Text = "Melranex"
                Else
                    strfilename = objopenvault.arrNamePath(0)
                    strFileId = objopenvault.arrIDPath(0)
                    txtDocsLocation.Text = strfilename
                End If
            End If
        Catch exp As Exception
            WriteLogServer(exp.ToString)
            If Show_Error Then MessageBox.Show(exp.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This Sub collects the selected values of fiters like eventname,Username and passes to the FRMAUDIT form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnAuditQuery_Click(sender As System.Object, e As System.EventArgs) Handles btnAuditQuery.Click
        Dim auditEvent As New ArrayList
        Dim Traildate As DateTime
        Dim UserName As New ArrayList

        Dim FromDate As DateTime
        Try
            ' An empty picker gives Nothing, which in a DateTime becomes Date.MinValue. That value
            ' is how the range check below recognises an open-ended bound.
            If dtpTrailFrom.EditValue = Nothing Then
                FromDate = Nothing
            Else
                FromDate = dtpTrailFrom.EditValue
            End If
            If dtpTrailto.EditValue = Nothing Then
                Traildate = Nothing
            Else
                Traildate = dtpTrailto.EditValue
            End If
            ' The order check runs only when both ends are set. For example, From 10 May with To 1
            ' May shows AT2, resets both pickers to today and stops without opening the report.
            If Not (FromDate = Date.MinValue Or Traildate = Date.MinValue) Then
                If Me.dtpTrailFrom.DateTime > dtpTrailto.DateTime Then
                    MessageBox.Show(Message("AT2"), strDVTitleServer, MessageBoxButtons.OK)
                    dtpTrailto.DateTime = Date.Today
                    dtpTrailFrom.DateTime = Date.Today
                    Exit Sub
                End If
            End If

            auditEvent.Clear()
            UserName.Clear()

            Dim i As Integer
            ' Items are scanned by CheckState, not by EditValue, so only explicitly checked
            ' entries become filters. If none are checked, empty lists are passed.
            For i = 0 To chkAudit.Properties.Items.Count - 1
                If chkAudit.Properties.Items.Item(i).CheckState = CheckState.Checked Then
                    ' The item's value is its EventID (FillUser skips ID 19 and numbers the share-link events from 124).
                    auditEvent.Add(chkAudit.Properties.Items.Item(i).Value)
                End If
            Next i
            For i = 0 To chkUser.Properties.Items.Count - 1
                If chkUser.Properties.Items.Item(i).CheckState = CheckState.Checked Then
                    UserName.Add(chkUser.Properties.Items.Item(i).ToString)
                End If
            Next i

            ' The report form receives the dates, the user and event lists, and strFileId from the
            ' last Browse click, which is empty if Browse was never used.
            Dim objAudit As New frmAuditNew(FromDate, Traildate, UserName, auditEvent, strFileId)
            objAudit.ShowDialog()
        Catch exp As Exception
            WriteLogServer(exp.ToString)
            If Show_Error Then MessageBox.Show(exp.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on btnAuditPurge_Click can bind to it.
    ''' </summary>
    Friend WithEvents btnAuditPurge As DevExpress.XtraEditors.SimpleButton

    ''' <summary>
    ''' Purges the audit trail recorded before a chosen date (frmPurgeAudit).
    ''' </summary>
    Private Sub btnAuditPurge_Click(sender As System.Object, e As System.EventArgs) Handles btnAuditPurge.Click
        Try
            ' The Using block disposes the purge dialog whether it closes normally or throws.
            Using objPurge As New frmPurgeAudit
                objPurge.ShowDialog()
            End Using
        Catch exp As Exception
            WriteLogServer(exp.ToString)
            If Show_Error Then MessageBox.Show(exp.ToString)
        End Try
    End Sub

#End Region
#Region "Connection Tab"

    ''' <summary>
    ''' This function is called when user wants to changes database connectivity
    ''' It brings up the dbchange form for re-connecting with new SQL instance for DMS database
    ''' This function also calls the default setting function which fill all the controls with new values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDatabse_Click(sender As System.Object, e As System.EventArgs) Handles btnDatabse.Click
        Dim objDBChange As frmDBChange

        Try
            objDBChange = New frmDBChange
            ' The registry is re-read only on OK, because frmDBChange is the code that writes the
            ' new instance, database and credentials.
            If objDBChange.ShowDialog() = Windows.Forms.DialogResult.OK Then
                sqlInstanceName = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName"))
                DBName = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName"))
                DVsa = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBSa"))
                ' Account passwords are stored encrypted. Both are decrypted with the same fixed
                ' Decrypt arguments used everywhere else in this form.
                DVsa = Decrypt(DVsa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                SApwd = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"))
                SApwd = Decrypt(SApwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                txtDatabase.Text = sqlInstanceName & "\" & DBName
                ' Cleared here so that DefaultSetting, called below, hides the document-location
                ' group for a database chosen through this dialog.
                blnSQLhandleByUS = False
                ' The login name is fixed as DVSBSA. Only the server, database and decrypted
                ' password vary.
                connectionString = "Data Source=" & sqlInstanceName & ";Initial Catalog=" & DBName & ";User ID=DVSBSA;password=" & DVsa
                System.Threading.Thread.Sleep(1000)
                ' objDB is replaced, so every later query on this form, including the collation
                ' query in cmdRepLocation_Click, uses the new connection.
                objDB = New DBOperation.clsSQLDBOperation(connectionString)
            End If
            ' Runs even when the dialog is cancelled, which refreshes the labels from the current
            ' module values.
            DefaultSetting()
            objDBChange.Dispose()
        Catch exp As Exception
            WriteLogServer(exp.ToString)
            If Show_Error Then MessageBox.Show(exp.ToString)
        End Try
    End Sub

#End Region

#Region " Move Repository "

    ''' <summary>
    ''' Select new repository for repository location.
    ''' </summary>
    Private Sub cmdRepLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRepLocation.Click
        Try
            Dim dirbrowse As New FolderBrowserDialog
            Dim driveType As String
            ' The collation strings and the exists-flag are reset on every click, so values from
            ' an earlier move cannot leak into this one.
            preCollation = ""
            postCollation = ""
            blnDocsExists = False
            ' The current instance, password, database, repository path and install flag are
            ' reloaded from the registry into shared variables before the move starts. strdocs is
            ' the old location, and it is used both for duplicate checks and for reattaching.
            sqlinstance = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName"))
            dbpswd = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"))
            databasename = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName"))
            strdocs = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation"))
            sqlinstancebyus = CBool(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("InstallDBbyUs"))
            Try
                If dirbrowse.ShowDialog = DialogResult.OK Then
                    docsPath = dirbrowse.SelectedPath

                    ' Two variants handle a drive root, which already ends in "\" (such as "D:\"),
                    ' and an ordinary folder, which does not. SE30 means the target already holds
                    ' a document folder; SE18 means it is the current location.
                    If docsPath.ToString.EndsWith("\") = True Then
                        If Directory.Exists(docsPath + "DVSB Data\" & [documentFolderName]) = True Then
                            XtraMessageBox.Show(Message("SE30"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        ElseIf strdocs = docsPath & "DVSB Data" Then
                            XtraMessageBox.Show(Message("SE18"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Else
                        If Directory.Exists(docsPath + "\DVSB Data\" & [documentFolderName]) = True Then
                            XtraMessageBox.Show(Message("SE30"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        ElseIf strdocs = docsPath + "\DVSB Data" Then
                            XtraMessageBox.Show(Message("SE18"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                    If docsPath.ToString.Length > 52 Then
                        txtDocsLocation1.RightToLeft = Windows.Forms.RightToLeft.Yes
                    Else
                        txtDocsLocation1.RightToLeft = Windows.Forms.RightToLeft.No
                    End If
                    ' UNC paths are refused before GetDriveType is called. The drive-type code is
                    ' taken from the first two characters, for example "D:".
                    If docsPath.StartsWith("\\") Then
                        XtraMessageBox.Show(Message("SE1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtDocsLocation1.Text = ""
                        Exit Sub
                    Else
                        driveType = GetDriveType(docsPath.Substring(0, 2))
                        ' Codes "3" and "2" are accepted. Code "4" gets the same message as a UNC
                        ' path, and any other code gets SE2.
                        If driveType = "3" OrElse driveType = "2" Then
                            ' If the user picked a "DVSB Data" folder itself, it is cut back to
                            ' its parent. "D:\Repo\DVSB Data" becomes "D:\Repo", and "D:\DVSB
                            ' Data" becomes "D:", which is then given a trailing "\" to make
                            ' "D:\".
                            If InStr(docsPath, "DVSB Data") > 0 Then
                                docsPath = docsPath.Substring(0, docsPath.IndexOf("DVSB Data") - 1)
                                If docsPath.EndsWith(":") Then
                                    docsPath = docsPath + "\"
                                End If
                            End If
                            ' The text box shows the parent folder, while docsPath becomes the
                            ' full target. For example, "D:\Repo" gives "D:\Repo\DVSB Data" and
                            ' "D:\" gives "D:\DVSB Data".
                            txtDocsLocation1.Text = docsPath.Trim
                            If docsPath.EndsWith("\") Then
                                docsPath = txtDocsLocation1.Text & "DVSB Data"
                            Else
                                docsPath = txtDocsLocation1.Text & "\DVSB Data"
                            End If
                            Dim dir As New DirectoryInfo(docsPath)
                            If dir.Exists Then
                                blnDocsExists = True
                            End If
                            dir = Nothing
                        ElseIf driveType = "4" Then
                            XtraMessageBox.Show(Message("SE1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtDocsLocation1.Text = ""
                            Exit Sub
                        Else
                            XtraMessageBox.Show(Message("SE2"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtDocsLocation1.Text = ""
                            Exit Sub
                        End If
                    End If
                Else
                    ' Cancelling the folder dialog exits here. Nothing has changed yet apart from
                    ' the reset flags and the reloaded registry values.
                    Exit Sub
                End If
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If ModMain.show_error Then MessageBox.Show(ex.ToString)
                Exit Sub
            End Try
            ' From here, any Exit Sub still runs the Finally block, which closes the wait dialog
            ' and refreshes the repository view and icon. Exits in the first Try do not trigger
            ' it.
            Try
                'Checks wheather the DocsLocation textbox is empty. If it is empty then show the error message. 
                If txtDocsLocation1.Text.Trim = "" Then
                    XtraMessageBox.Show(Message("SE21"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' The tempdb collation is captured before the move unless the connect mode is
                    ' 3. If strConnectMode is not numeric, CDbl throws and the catch below
                    ' restarts the services.
                    If CDbl(strConnectMode) <> 3 Then
                        preCollation = objDB.cmdExecuteScalar("SELECT DATABASEPROPERTYEX('tempdb', 'Collation') SQLCollation", False)
                    End If


                    If txtDocsLocation1.Text.ToString.EndsWith("\") = True Then
                        If strdocs = txtDocsLocation1.Text.Trim & "DVSB Data" Then
                            XtraMessageBox.Show(Message("SE18"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Else
                        If strdocs = txtDocsLocation1.Text.Trim & "\DVSB Data" Then
                            XtraMessageBox.Show(Message("SE18"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                    If txtDocsLocation1.Text.Trim = "" Then
                        XtraMessageBox.Show(Message("SE21"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ' The wait dialog is stored in the shared connWait, so every branch below and
                    ' the Finally block can dispose it.
                    connWait = New WaitDialogForm("", My.Resources.WaitDlgMsg2, New Size(275, 50), Me)
                    connWait.Show()
                    ' moverepository receives the new path and whether its data folder already
                    ' exists. Afterwards, the shared flags blnDBExists, chkCopyEroor and
                    ' blnMoverepositoryMessage choose one of three outcomes.
                    If blnDocsExists = False Then
                        moverepository(docsPath, blnDocsExists)
                    Else
                        If blnDocsExists = True Then
                            moverepository(docsPath, blnDocsExists)
                        End If
                    End If
                    If blnDBExists = False Then

                        Try
                            ' The database is reattached from strdocs, the old location, and any
                            ' exception from this is discarded so the service restart below still
                            ' runs.
                            Docsdbattach(strdocs)
                        Catch ex As Exception

                        End Try

                        Start_Service(Service.All)
                        If Not connWait Is Nothing Then connWait.Dispose()
                        txtDocsLocation1.Text = ""

                    ElseIf chkCopyEroor = False Then

                        Try

                            Docsdbattach(strdocs)
                        Catch ex As Exception

                        End Try

                        Start_Service(Service.All)
                        If Not connWait Is Nothing Then connWait.Dispose()
                        txtDocsLocation1.Text = ""
                        Start_Service(Service.All)

                    Else
                        If blnMoverepositoryMessage = False Then
                            Start_Service(Service.All)
                            If Not connWait Is Nothing Then connWait.Dispose()
                            txtDocsLocation1.Text = ""
                            Exit Sub
                        Else
                            ' Only this path writes the new DocsLocation to the registry. It then
                            ' restarts the services, reports ER10, and runs changeColation,
                            ' logging a failure instead of showing it.
                            LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server").SetValue("DocsLocation", docsPath)
                            Start_Service(Service.All)
                            connWait.Dispose()
                            XtraMessageBox.Show(Message("ER10"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            If changeColation() = False Then
                                WriteLogServer("ERROR WHILE CHANGE COLLATION")
                            End If
                            Exit Sub
                        End If
                    End If

                End If
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If ModMain.show_error Then MessageBox.Show(ex.ToString)
                ' On any failure the services are restarted before ER2 is shown, so they are not
                ' left stopped after a partial move.
                Start_Service(Service.All)
                XtraMessageBox.Show(Message("ER2"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                If Not connWait Is Nothing Then connWait.Dispose()
                ' Repository and RefreshIcon run after every outcome of the second block, whether
                ' it succeeded, exited early or threw.
                Repository()
                RefreshIcon()
            End Try
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

#End Region

#Region " DefaultSetting "

    ''' <summary>
    ''' Function to fill all values from registry and database of server application in respective controls.
    ''' </summary>
    Private Sub DefaultSetting()
        Try
            ' The location is stored in MainModule.RepoLocation so other code can read the value
            ' loaded here.
            MainModule.RepoLocation = CStr(LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation"))
            txtDocsLocation1.Properties.ReadOnly = True
            ' Shows the parent of the stored location, e.g. "D:\Repo\DVSB Data" gives "D:\Repo" (on Linux it splits at the last "/"). A
            ' value without a separator makes Substring throw, and the handler below logs it.
            txtDocsLocation1.Text = MainModule.RepoLocation.Substring(0, MainModule.RepoLocation.LastIndexOfAny(New Char() {"\"c, "/"c}))

            ' A named instance such as "SRV01\SQLEXPRESS" is split into a server label "SRV01" and
            ' an instance label "SQLEXPRESS". A default instance shows the same name in both
            ' labels.
            If sqlInstanceName.Contains("\") Then
                Dim instancename() As String = sqlInstanceName.Split("\"c)
                lblDatabaseServer_summary.Text = instancename(0).ToString
                lbldbInstaceName.Text = instancename(1).ToString
                lblDatabase_summary.Text = DBName

            Else
                lblDatabaseServer_summary.Text = sqlInstanceName
                lbldbInstaceName.Text = sqlInstanceName
                lblDatabase_summary.Text = DBName


            End If
            ' When the SQL instance was not installed by this product, the document-location group
            ' is hidden and the export group moves into its place, so the layout has no gap.
            If blnSQLhandleByUS = False Then
                gcDocLoc.Visible = False
                gcExport.Location = gcDocLoc.Location
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

End Class
