' Provides the server form's handlers for full-text catalog maintenance, help links, the retention
' module, the backup warning and document export. The rebuild and reload handlers run full-text
' statements through objDB while a wait dialog held in connWait is shown, and each closes that
' dialog in its Finally block. Each help-link handler reads the LNCULTURE registry value and opens
' one of two addresses depending on whether it equals "tr-TR". cmdExport and cmdArchive both call
' ExportFileStream, which loads the non-deleted container rows into dtContainer and writes each
' file and its stored versions under a fixed subfolder of the target. It also lists paths that are
' too long in dtPathLong and can pass file and folder metadata to ExportDocumentInfo. The two
' location buttons turn a picked folder into a path, replacing the drive prefix with UNCPath's
' result when GetDriveType returns "4".
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports RecordManagement
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraBars
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Filled by ExportFileStream with one row per exported document, including FILEID, FOLDERID
    ''' and the computed FILEPATH, and kept at form level so it outlives that call.
    ''' </summary>
    Dim dtContainer As DataTable

    ''' <summary>
    ''' Rebuilds the full-text catalog only after the user confirms. Answering No exits at once, and
    ''' the Finally block still runs on that exit.
    ''' </summary>
    Private Sub cmdRebuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRebuild.Click
        Try
            If XtraMessageBox.Show(Message("IN1"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New Size(225, 50), Me)
                connWait.Show()
                ' The statement runs synchronously, so the wait dialog stays on screen until SQL
                ' Server finishes the rebuild or raises an error.
                objDB.cmdExecuteNonQuery("ALTER FULLTEXT CATALOG DVSB_Catalog REBUILD")
            Else
                Exit Sub
            End If
        Catch Ex As Exception
            ' Every failure is logged. The full exception text is also shown only when Show_Error
            ' is True.
            WriteLog(Ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(Ex.ToString)
            End If
        Finally
            ' Finally runs after success, after a caught error and after Exit Sub, so the wait
            ' dialog is closed on every path.
            If Not connWait Is Nothing Then
                connWait.Dispose()
            End If
        End Try
    End Sub

    Private Sub cmdReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReload.Click
        Try
            ' When blnSQLhandleByUS is False, the user only sees an information message and the
            ' reload still goes ahead.
            If blnSQLhandleByUS = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("FT1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            connWait = New DevExpress.Utils.WaitDialogForm("", My.Resources.App_PleaseWait, New Size(225, 50), Me)
            connWait.Show()
            ' The four sp_fulltext_service calls run in this order: load operating-system word
            ' breakers and filters, turn off signature verification, refresh the registered
            ' languages, then restart the filter daemon hosts so the earlier settings take effect.
            objDB.cmdExecuteNonQuery("exec sp_fulltext_service 'load_os_resources',1")
            objDB.cmdExecuteNonQuery("exec sp_fulltext_service 'verify_signature',0")
            objDB.cmdExecuteNonQuery("EXEC sp_fulltext_service 'update_languages'")
            objDB.cmdExecuteNonQuery("EXEC sp_fulltext_service 'restart_all_fdhosts'")
            ' The extra restart through RestartFullText runs only when blnSQLhandleByUS is True.
            ' Load_Fulltext then refreshes the form's full-text display in both cases.
            If blnSQLhandleByUS = True Then
                RestartFullText("RESTART")
            End If
            Load_Fulltext()
        Catch Ex As Exception
            WriteLog(Ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(Ex.ToString)
            End If
        Finally
            If Not connWait Is Nothing Then
                connWait.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Serves both the indexing-trouble and full-text links. If the registry key or the LNCULTURE
    ''' value is absent, the OpenSubKey or GetValue result is Nothing and the chained call throws,
    ''' which is then logged by WriteLogServer.
    ''' </summary>
    Private Sub lnkIndexingTrouble_OpenLink(ByVal sender As System.Object, _
                    ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkIndexingTrouble.OpenLink, lnkFullText.OpenLink
        Try
            Dim cultureName As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            ' The comparison is an exact, case-sensitive string match, so any other culture name,
            ' such as "tr" alone, takes the Else address.
            If cultureName = "tr-TR" Then
                OpenUrl("http://support.reseller.example/index.php?_m=knowledgebase&_a=viewarticle&kbarticleid=52&nav=0,9")
            Else
                OpenUrl("http://www.vendor.example/redir/sb/fulltextindexing.TS.redir.htm")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same culture switch as the indexing links and picks between two client-connection
    ''' help pages.
    ''' </summary>
    Private Sub lnkClientConn_OpenLink(ByVal sender As System.Object, _
                                   ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkClientConn.OpenLink
        Try
            Dim cultureName As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            If cultureName = "tr-TR" Then
                OpenUrl("http://support.reseller.example/index.php?_m=knowledgebase&_a=viewarticle&kbarticleid=51&nav=0,9")
            Else
                OpenUrl("http://www.vendor.example/redir/sb/connection.TS.redir.htm")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same culture switch to choose the online-help page.
    ''' </summary>
    Private Sub lnkOnlineHelp_OpenLink(ByVal sender As System.Object, _
                                   ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkOnlineHelp.OpenLink
        Try
            Dim cultureName As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            If cultureName = "tr-TR" Then
                OpenUrl("http://support.reseller.example/")
            Else
                OpenUrl("http://www.vendor.example/redir/sb/OnlineHelp-SB.html")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same culture switch to choose the support page.
    ''' </summary>
    Private Sub lnkOpenSupportticket_OpenLink(ByVal sender As System.Object, _
                                   ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkOpenSupportticket.OpenLink
        Try
            Dim cultureName As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            If cultureName = "tr-TR" Then
                OpenUrl("http://support.reseller.example")
            Else
                OpenUrl("http://www.vendor.example/redir/shared/Support.redir.html")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same culture switch to choose the other-resources page.
    ''' </summary>
    Private Sub lnkOthersRes_OpenLink(ByVal sender As System.Object, _
                                   ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkOthersRes.OpenLink
        Try
            Dim cultureName As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            If cultureName = "tr-TR" Then
                OpenUrl("http://www.reseller.example/product.asp?menu=1")
            Else
                OpenUrl("http://www.vendor.example/redir/shared/Resources.redir.html")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same culture switch to choose the what's-new page.
    ''' </summary>
    Private Sub lnkWhatsnew_OpenLink(ByVal sender As System.Object, _
                                   ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkWhatsnew.OpenLink
        Try
            Dim cultureName As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LNCULTURE").ToString
            If cultureName = "tr-TR" Then
                OpenUrl("http://www.reseller.example/ProductYenilikler.asp")
            Else
                OpenUrl("http://www.vendor.example/redir/sb/What'sNew.redir.html")
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdRetentionOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRetentionOpen.Click
        Try
            ' Passes the current strUserId so that the retention module opens for the logged-in
            ' user.
            frmRecords.CallRetentionModule(strUserId)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub hypLnkBackupWarning_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hypLnkBackupWarning.OpenLink
        Try
            Dim frmBkWarning As New FrmBackupWarning
            frmBkWarning.ShowDialog()
            ' The registry value is read again after the dialog closes. The link is hidden only
            ' when bkWarning now compares equal to False, which the dialog can presumably set.
            If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("bkWarning") = False Then
                hypLnkBackupWarning.Visible = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdExportLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportLocation.Click
        Try
            Dim fld As New FolderBrowserDialog
            Dim strImpLoc, strpathdt As String
            fld.Description = My.Resources.frmServer_strBrowseFldr
            If fld.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtExportLocation.Text = fld.SelectedPath
                ' The first two characters, the drive letter and colon, go to GetDriveType. When
                ' it returns "4", the same two characters are replaced by UNCPath's result. For
                ' example, "Z:\Exports" with UNCPath giving "\\srv\share" becomes
                ' "\\srv\share\Exports".
                strImpLoc = GetDriveType(txtExportLocation.Text.Trim.Substring(0, 2))
                If strImpLoc = "4" Then

                    strpathdt = UNCPath(Mid$(txtExportLocation.Text.Trim, 1, 2))
                    ' An empty result from UNCPath stops the handler and leaves the unconverted
                    ' path in the box.
                    If strpathdt = "" Then
                        XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Sub
                    End If
                    txtExportLocation.Text = strpathdt & txtExportLocation.Text.Substring(2)
                End If
                ' The final path, converted or not, must exist. Otherwise the box is cleared, so
                ' ExportFileStream("ENT") later rejects it.
                If Not IO.Directory.Exists(txtExportLocation.Text) Then
                    XtraMessageBox.Show(Message("SE23"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    txtExportLocation.Text = ""
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' app "SB" asks for a folder through BrowseForFolder, and app "ENT" uses txtExportLocation
    ''' after checking that it exists. An empty FolderPath, such as a cancelled browse, ends the
    ''' method without writing anything.
    ''' </summary>
    Private Sub ExportFileStream(ByVal app As String)
        Dim waitdlg As DevExpress.Utils.WaitDialogForm = Nothing
        Try
            Dim FolderPath As String
            Dim dr As DataRow
            If app = "SB" Then
                FolderPath = BrowseForFolder(Me.Handle.ToInt32, My.Resources.frmServer_strBrowseFldr, False)
            ElseIf app = "ENT" Then
                If Not IO.Directory.Exists(txtExportLocation.Text) Then
                    XtraMessageBox.Show(Message("SE23"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    txtExportLocation.Text = ""
                    Exit Sub
                End If
                FolderPath = txtExportLocation.Text
            End If
            If FolderPath <> "" Then
                ' If the target already holds the export subfolder, answering No aborts before any
                ' file is written. Yes writes into the existing tree.
                If IO.Directory.Exists(FolderPath.Trim & "\Melranex") Then
                    If XtraMessageBox.Show(Message("ER3"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
                WaitCursor()
                waitdlg = New DevExpress.Utils.WaitDialogForm("", String.Format(My.Resources.frmServer_waitdlg_msg, vbCrLf), New Size(250, 75), Me)
                Application.DoEvents()
                ' Collects metadata for ExportDocumentInfo. FLAG "B" marks a file row and FLAG "A"
                ' marks a folder row.
                Dim dtExportXML As New DataTable
                dtExportXML.Columns.Add("FFID")
                dtExportXML.Columns.Add("FHEADERID")
                dtExportXML.Columns.Add("FNAME")
                dtExportXML.Columns.Add("FDESC")
                dtExportXML.Columns.Add("FNOTES")
                dtExportXML.Columns.Add("PATH")
                dtExportXML.Columns.Add("FLAG")
                ' Deleted rows, DOCUMENTTYPE '1' rows and names ending in .LNK are excluded.
                ' FILEPATH is the relative path built by dbo.NAMEPATH with 'N'.
                dtContainer = objDB.cmdDataTable("SELECT FILEID,FILENAME,FOLDERID,FILEDESC,NOTES,DOCUMENTTYPE,dbo.NAMEPATH(FILEID,'N') FILEPATH " & _
                                                    "FROM CONTAINER WHERE FILEDELETEFLAG<>'Y' AND DOCUMENTTYPE <> '1' AND FILENAME NOT LIKE '%.LNK'")
                Dim i As Integer
                Dim j As Integer
                Dim dsfileID As DataSet
                Dim sfilepath As String
                For i = 0 To dtContainer.Rows.Count - 1
                    ' A FILEPATH equal to the text "FALSE" skips the row completely: no file, no
                    ' versions and no metadata row.
                    If dtContainer.Rows(i)("FILEPATH").ToString = "FALSE" Then
                    Else
                        ' The full target path may be at most 250 characters. With target "D:\Out"
                        ' the fixed prefix before FILEPATH is 16 characters, so a FILEPATH of 235
                        ' or more characters is listed in dtPathLong with its relative path
                        ' instead of being written.
                        If (FolderPath.Trim & "\Melranex\" & dtContainer.Rows(i)("FILEPATH")).ToString.Length > 250 Then
                            dr = dtPathLong.NewRow
                            dr("FILEFOLDER") = "FL"
                            dr("FILEFOLDERPATH") = "Melranex\" & dtContainer.Rows(i)("FILEPATH")
                            dtPathLong.Rows.Add(dr)
                            Application.DoEvents()
                        Else
                            DownloadFile(FolderPath.Trim & "\Melranex\" & dtContainer.Rows(i)("FILEPATH"), dtContainer.Rows(i)("FILEID"))
                            ' A metadata row is added only when chkExport is checked, and only for
                            ' files that were actually written.
                            If chkExport.Checked = True Then
                                Dim drExportXML As DataRow
                                drExportXML = dtExportXML.NewRow
                                drExportXML("FFID") = dtContainer.Rows(i)("FILEID")
                                drExportXML("FHEADERID") = dtContainer.Rows(i)("FOLDERID")
                                drExportXML("FNAME") = dtContainer.Rows(i)("FILENAME")
                                drExportXML("FDESC") = dtContainer.Rows(i)("FILEDESC")
                                drExportXML("FNOTES") = dtContainer.Rows(i)("NOTES")
                                drExportXML("PATH") = FolderPath.Trim & "\Melranex\" & dtContainer.Rows(i)("FILEPATH")
                                drExportXML("FLAG") = "B"
                                dtExportXML.Rows.Add(drExportXML)
                            End If
                            dsfileID = New DataSet
                            ' Versions are the FILEVERSION rows whose first 10 characters equal
                            ' this FILEID. Single quotes are doubled so that the ID stays a string
                            ' literal.
                            dsfileID = objDB.cmdDataset("SELECT FILEID FROM FILEVERSION WHERE SUBSTRING(FILEID, 1 , 10) ='" & dtContainer.Rows(i)("FILEID").ToString.Replace("'", "''") & "'")
                            Dim version As Integer = 1
                            For j = 0 To dsfileID.Tables(0).Rows.Count - 1
                                ' Each version file sits beside the current file, with the version
                                ' suffix before the extension. For example, FILEPATH
                                ' "A\B\report.docx" and version FILEID "ABCDEFGHIJ-1" give
                                ' "<target>\Melranex\A\B\report-1.docx". When FILEPATH has no
                                ' backslash, LastIndexOf returns -1 and the directory prefix is
                                ' empty.
                                sfilepath = FolderPath.Trim & "\Melranex\" & dtContainer.Rows(i)("FILEPATH").ToString.Substring(0, dtContainer.Rows(i)("FILEPATH").ToString.LastIndexOf("\") + 1) & IO.Path.GetFileNameWithoutExtension(dtContainer.Rows(i)("FILEPATH"))
                                sfilepath = sfilepath & dsfileID.Tables(0).Rows(j)("FILEID").ToString.Substring(10)
                                sfilepath = sfilepath & IO.Path.GetExtension(dtContainer.Rows(i)("FILEPATH"))
                                ' Version files follow the same 250-character rule. The listed
                                ' path drops the target and its following backslash through
                                ' Substring(FolderPath.Trim.Length + 1), which matches the
                                ' relative form used for current files.
                                If sfilepath.Length > 250 Then
                                    dr = dtPathLong.NewRow
                                    dr("FILEFOLDER") = "FL"
                                    dr("FILEFOLDERPATH") = sfilepath.Substring(FolderPath.Trim.Length + 1)
                                    dtPathLong.Rows.Add(dr)
                                    Application.DoEvents()
                                Else
                                    DownloadFile(sfilepath, dsfileID.Tables(0).Rows(j)("FILEID"))
                                End If
                            Next
                            dsfileID.Dispose()
                        End If
                    End If
                Next
                ' Folder rows are added only when metadata export is on. Folders with a null
                ' FOLDERHEADER are skipped, as are folders whose FOLDERID already appears as an
                ' FFID in the table.
                If chkExport.Checked = True Then
                    Dim dtFolder As DataTable = objDB.cmdDataTable("SELECT FOLDERID,FOLDERNAME,FOLDERHEADER,FOLDERDESC,NOTES,dbo.NAMEPATH(FOLDERID,'N') FILEPATH " & _
                                                      "FROM FOLDERSTRUCTURE WHERE FOLDERDELETEFLAG<>'Y'")
                    Dim a As Integer
                    For a = 0 To dtFolder.Rows.Count - 1
                        If IsDBNull(dtFolder.Rows(a)("FOLDERHEADER")) = False Then
                            Dim drCount() As DataRow = dtExportXML.Select("FFID='" & dtFolder.Rows(a)("FOLDERID") & "'")

                            If drCount.Count = 0 Then
                                Dim drFolder As DataRow
                                drFolder = dtExportXML.NewRow
                                drFolder("FFID") = dtFolder.Rows(a)("FOLDERID")
                                drFolder("FHEADERID") = dtFolder.Rows(a)("FOLDERHEADER")
                                drFolder("FNAME") = dtFolder.Rows(a)("FOLDERNAME")
                                drFolder("FDESC") = dtFolder.Rows(a)("FOLDERDESC")
                                drFolder("FNOTES") = dtFolder.Rows(a)("NOTES")
                                ' GetDirectoryName removes the appended FOLDERNAME again, so PATH
                                ' equals the target, the subfolder and the folder's FILEPATH. For
                                ' example, "...\A\B" plus "\Docs" gives "...\A\B".
                                drFolder("PATH") = IO.Path.GetDirectoryName(FolderPath.Trim & "\Melranex\" & dtFolder.Rows(a)("FILEPATH") & "\" & dtFolder.Rows(a)("FOLDERNAME"))
                                drFolder("FLAG") = "A"
                                dtExportXML.Rows.Add(drFolder)
                                ' Creating the directory makes listed folders exist on disk even
                                ' when no file was exported into them.
                                If Not IO.Directory.Exists(FolderPath.Trim & "\Melranex\" & dtFolder.Rows(a)("FILEPATH")) Then
                                    IO.Directory.CreateDirectory(FolderPath.Trim & "\Melranex\" & dtFolder.Rows(a)("FILEPATH"))
                                End If
                            End If
                        End If
                    Next
                    dtFolder.Dispose()
                End If
                ' ExportDocumentInfo is called only when there is at least one row and metadata
                ' export is checked.
                If dtExportXML.Rows.Count > 0 Then
                    If chkExport.Checked = True Then
                        ExportDocumentInfo(dtExportXML)
                    End If
                End If
                dtExportXML.Dispose()
                ' The wait dialog is closed before the completion message. Process.Start then
                ' opens the target folder in the shell.
                waitdlg.Dispose()
                XtraMessageBox.Show(Message("ER1"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Process.Start(FolderPath)
                Application.DoEvents()
                DefaultCursorSB()

                ' Paths skipped for length, whether current files or versions, are shown only
                ' after the export finishes.
                If dtPathLong.Rows.Count > 0 Then
                    Dim ofrmerr As New frmErrorFileList(dtPathLong)
                    ofrmerr.ShowDialog()
                    ofrmerr.Dispose()
                End If
            End If
        Catch ex As Exception
            ' On failure the wait dialog is closed and the cursor restored before logging. Files
            ' already written stay in place.
            If Not waitdlg Is Nothing Then
                waitdlg.Dispose()
            End If
            DefaultCursorSB()
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Try
            ' "ENT" exports to the folder already chosen in txtExportLocation.
            ExportFileStream("ENT")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdArchive.Click
        Try
            ' "SB" asks for a target folder each time.
            ExportFileStream("SB")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same drive-to-UNCPath conversion and existence check as the export location. A
    ''' valid path is also saved as schadvExportPath.
    ''' </summary>
    Private Sub cmdScheExpLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScheExpLocation.Click
        Try
            Dim fld As New FolderBrowserDialog
            Dim strImpLoc, strpathdt As String
            If fld.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtScheExport.Text = fld.SelectedPath
                strImpLoc = GetDriveType(txtScheExport.Text.Trim.Substring(0, 2))
                If strImpLoc = "4" Then

                    strpathdt = UNCPath(Mid$(txtScheExport.Text.Trim, 1, 2))
                    If strpathdt = "" Then
                        XtraMessageBox.Show(Message("SE24"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Sub
                    End If
                    txtScheExport.Text = strpathdt & txtScheExport.Text.Substring(2)

                End If
                If Not IO.Directory.Exists(txtScheExport.Text.Trim) Then
                    XtraMessageBox.Show(Message("SE23"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    txtScheExport.Text = ""
                    Exit Sub
                End If
                ' The key is opened writable under HKEY_LOCAL_MACHINE. A missing key or lack of
                ' write access throws, and the catch block logs it, while the text box keeps the
                ' new path.
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("schadvExportPath", txtScheExport.Text.Trim)
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
