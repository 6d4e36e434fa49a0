#Region "Imports"
Imports Microsoft.Win32
Imports System.IO
Imports System.Net
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Management
Imports System.ServiceProcess
Imports DevExpress.XtraEditors
#End Region

''' <summary>
''' A form that drives a resumable upgrade of the database server. On load it starts StartUpdate on
''' a worker thread. StartUpdate walks the download, unpack, uninstall, install, schema script and
''' document transfer steps, and stores the last finished step in the registry value UpdateStep so a
''' rerun resumes at the same point. Every UI change goes back through Me.Invoke into changeLables,
''' and btnOK becomes the way out once a stage finishes or fails.
''' </summary>
Public Class frmUpdateStatus

#Region "Variables"
    ''' <summary>
    ''' Progress callback for the download percentage label. It is bound to changePercentage inside
    ''' the download overload just before its read loop first uses it.
    ''' </summary>
    Dim showPercentage As DisplayPer
    ''' <summary>
    ''' UI callback bound to changeLables at the top of StartUpdate. Every step method calls it
    ''' through Me.Invoke, so it must be assigned before any of them runs on the worker thread.
    ''' </summary>
    Dim showDispaly As DisplaySafe
    ''' <summary>
    ''' Set only in SqlDownloading, to 32 or 64 from is64Bit, and 0 until then. The download query
    ''' string, CLR_SMO_installation and powershell_installation_WIN2003 all branch on it.
    ''' </summary>
    Dim OS_type As Integer
    ''' <summary>
    ''' Becomes True only at the very end of DocsToFileStream. btnOK_Click returns Cancel while it
    ''' is False and OK once it is True.
    ''' </summary>
    Dim blnUpdaterStatus As Boolean = False
    ''' <summary>
    ''' Holds the transfer error table as Tables(0). DocsToFileStream builds it and mirrors it to
    ''' ERROR.XML, and btnOK_Click shows its rows when there are any.
    ''' </summary>
    Dim DS As New DataSet
#End Region

#Region "Delegate"
    Delegate Sub DisplayPer(ByVal val As Long)
    ''' <summary>
    ''' Matches changeLables so worker-thread code can run it on the UI thread with Me.Invoke. The
    ''' Boolean that changeLables returns comes back as Invoke's Object result, which UnRARFile
    ''' compares with True.
    ''' </summary>
    Delegate Function DisplaySafe(ByVal type As String, ByVal blnStartStop As Object, ByVal cuspos As Integer, ByVal maxpos As Integer, ByVal filename As String) As Boolean
#End Region

#Region "Label Update"
    ''' <summary>
    ''' Applies one UI change named by type and must run on the UI thread. Types "1", "2" and "3"
    ''' drive the transfer bar: set its range, move it, and show the current file name. The stage
    ''' names show a spinner and message when blnStartStop is True, and a struck-through label with
    ''' a done image when it is False. The FAIL cases stop the spinner, usually show a message, and
    ''' enable btnOK. Only UNRARFAILED sets a return value; every other case returns the default
    ''' False.
    ''' </summary>
    Public Function changeLables(ByVal type As String, ByVal blnStartStop As Boolean, ByVal cuspos As Integer, ByVal maxpos As Integer, ByVal filename As String) As Boolean
        Try
            Select Case type.ToUpper(cl)
                Case "1"
                    ' The range is 1..maxpos and the value is cuspos+1, so resuming at currentPos
                    ' 250 of 1000 files puts the bar at 251 of 1000.
                    prgFileTransfer.Properties.Minimum = 1
                    prgFileTransfer.Properties.Maximum = maxpos
                    prgFileTransfer.EditValue = cuspos + 1
                    prgFileTransfer.Update()
                Case "2"
                    ' No +1 is added here, unlike case "1". Callers already pass currentPos + 1,
                    ' or containerCount + currentPos + 1 in the watch-folder phase, when they mean
                    ' the next item.
                    prgFileTransfer.EditValue = cuspos
                    prgFileTransfer.Update()

                Case "3"
                    lblFilename.Text = filename
                    lblFilename.Update()

                Case "FILETRANSFER"
                    ' Start of the transfer stage. The filename argument can be one of two marker
                    ' values that switch the file label to a collecting-files message or to blank,
                    ' instead of naming a file.
                    If blnStartStop = True Then
                        peFileTransfer_Process.Visible = True
                        lblFileTransfer.Visible = True
                        lblFileTransfer_Dot.Visible = True
                        lblFilename.Visible = True
                        lblFileTransfer_msg.Visible = True
                        prgFileTransfer.Visible = True

                        If filename = "<1@#$1>" Then
                            lblFilename.Text = My.Resources.Collect_file
                            lblFilename.Update()

                        ElseIf filename = "<2@#$2>" Then
                            lblFilename.Text = ""
                            lblFilename.Update()
                        End If

                    Else
                        ' Finished state of the last stage StartUpdate runs: the label is struck
                        ' through, the spinner and file details are hidden, and btnOK is enabled.
                        lblFileTransfer.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Strikeout, Font.Unit)
                        lblFileTransfer_Dot.Visible = False
                        lblFileTransferDone.Visible = True
                        peFileTransfer_Image.Visible = True
                        lblFileTransfer.Visible = True
                        lblFilename.Visible = False
                        lblFileTransfer_msg.Visible = False
                        peFileTransfer_Process.Visible = False
                        lblFileTransfer_Dot.Visible = False
                        btnOK.Enabled = True

                    End If


                Case "DOWNLOAD"
                    If blnStartStop = True Then
                        ' The font is set back to Regular and the text back to the download
                        ' message, because lblSQLDownload is shared with the VALIDATION case,
                        ' which changes its text and strikes it through.
                        lblSQLDownload.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular, Font.Unit)
                        lblSQLDownload.Text = My.Resources.DownloadSQL
                        lblSQLDownload.Visible = True
                        lblSQLDownload_dot.Visible = True
                        peSQLDownload_Process.Visible = True
                        lblSQLDownload_msg.Visible = True
                        lblSQLDownload_Per.Visible = True
                        ' Hides the done image and label, so a repeated download after a failed
                        ' unpack starts again from the in-progress look.
                        peSQLDownload_Image.Visible = False
                        lblSQLDownload_Done.Visible = False
                    Else
                        lblSQLDownload.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Strikeout, Font.Unit)
                        lblSQLDownload_dot.Visible = False
                        lblSQLDownload_Done.Visible = True
                        peSQLDownload_Image.Visible = True
                        peSQLDownload_Process.Visible = False
                        lblSQLDownload_msg.Visible = False


                    End If

                Case "FAILSQL"
                    peSQLDownload_Process.Visible = False
                    ' The message resource is formatted with three newlines for its positional
                    ' placeholders.
                    XtraMessageBox.Show(String.Format(My.Resources.M7, vbNewLine, vbNewLine, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    btnOK.Enabled = True

                Case "UNINSTALL"
                    If blnStartStop = True Then
                        lblSqlUninstall.Visible = True
                        lblSQLUninstall_dot.Visible = True
                        peSQLUninstall_Process.Visible = True
                        lblSQLUnistall_msg.Visible = True
                    Else
                        lblSqlUninstall.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Strikeout, Font.Unit)
                        lblSQLUninstall_dot.Visible = False
                        lblSQLUninstall_Done.Visible = True
                        peSQLUninstall_Image.Visible = True
                        peSQLUninstall_Process.Visible = False
                        lblSQLUnistall_msg.Visible = False
                    End If

                Case "INSTALL"
                    If blnStartStop = True Then
                        lblSqlInstall.Visible = True
                        lblSQLInstall_dot.Visible = True
                        peSQLInstall_Process.Visible = True
                        lblSQLInstall_msg.Visible = True

                    Else
                        lblSqlInstall.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Strikeout, Font.Unit)
                        lblSQLInstall_dot.Visible = False
                        lblSQLInstall_Done.Visible = True
                        peSQLInstall_Image.Visible = True
                        peSQLInstall_Process.Visible = False
                        lblSQLInstall_msg.Visible = False
                    End If

                Case "UNRARFAILED"
                    ' Hides the uninstall spinner shown before the unpack attempt, then asks the
                    ' user through frmMessageUnrar. OK returns True, which UnRARFile takes as
                    ' permission to delete the archive and retry. Any other answer returns False,
                    ' after which UnRARFile ends the application.
                    lblSqlUninstall.Visible = False
                    lblSQLUninstall_dot.Visible = False
                    peSQLUninstall_Process.Visible = False
                    lblSQLUnistall_msg.Visible = False
                    Dim frm As New frmMessageUnrar
                    If frm.ShowDialog(Me) = DialogResult.OK Then
                        Return True
                    Else
                        Return False
                    End If
                Case "VALIDATION"
                    If blnStartStop = True Then
                        ' Reuses the download row's controls to show validation of an existing
                        ' server. In that branch nothing is downloaded, so the row is free.
                        lblSQLDownload.Text = My.Resources.ValidateSQLVersion
                        lblSQLDownload.Visible = True
                        lblSQLDownload_dot.Visible = True
                        peSQLDownload_Process.Visible = True
                        lblSQLDownload_msg.Visible = True
                    Else
                        lblSQLDownload.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Strikeout, Font.Unit)
                        lblSQLDownload_dot.Visible = False
                        lblSQLDownload_Done.Visible = True
                        peSQLDownload_Image.Visible = True
                        peSQLDownload_Process.Visible = False
                        lblSQLDownload_msg.Visible = False
                    End If

                Case "UPDATESCRIPT"
                    If blnStartStop = True Then
                        lblDBUpgrade.Visible = True
                        lblDBUpgrade_dot.Visible = True
                        peDBUpgrade_Process.Visible = True
                        lblDBUpgrade_msg.Visible = True
                    Else
                        lblDBUpgrade.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Strikeout, Font.Unit)
                        lblDBUpgrade_dot.Visible = False
                        lblDBUpgrade_Done.Visible = True
                        peDBUpgrade_Image.Visible = True
                        peDBUpgrade_Process.Visible = False
                        lblDBUpgrade_msg.Visible = False
                    End If

                Case "FAILVALIDATION"
                    ' Most validation failures have already shown their own message inside
                    ' validateCurrentSql, so this case only stops the spinner and enables btnOK.
                    peSQLDownload_Process.Visible = False
                    btnOK.Enabled = True

                Case "UNINSTALLFAIL"
                    peSQLUninstall_Process.Visible = False
                    XtraMessageBox.Show(My.Resources.M8, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    btnOK.Enabled = True

                Case "INSTALLFAIL"
                    peSQLInstall_Process.Visible = False
                    btnOK.Enabled = True
                    XtraMessageBox.Show(String.Format(My.Resources.M4, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)

                Case "INSTALLBYUSFALSE"
                    ' When the database server is not installed by this tool there is nothing to
                    ' uninstall or install, so pnlUIProcess is hidden.
                    pnlUIProcess.Visible = False

                Case "SCRIPTFAIL"
                    peDBUpgrade_Process.Visible = False
                    XtraMessageBox.Show(String.Format(My.Resources.M9, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    btnOK.Enabled = True

                Case "FILETRANSFERFAIL"
                    prgFileTransfer.Visible = False
                    lblFileTransfer_msg.Visible = False
                    lblFilename.Visible = False
                    peFileTransfer_Process.Visible = False
                    XtraMessageBox.Show(String.Format(My.Resources.M10, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    btnOK.Enabled = True

            End Select
            ' Pumps pending messages so the change paints right away while the worker thread waits
            ' inside Invoke.
            Application.DoEvents()
        Catch ex As Exception
            ' Errors are logged and shown only when show_error is set; the function then returns
            ' the default False.
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
#End Region

#Region "Form Load"
    Private Sub frmUpdateStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Resets the success flag and clears the file label before any work starts.
            blnUpdaterStatus = False
            lblFilename.Text = ""

            Call LoadApplicationIcon(Me)

            ' Runs the whole update on a background thread so Load returns and the form can paint.
            ' StartUpdate reaches the UI only through Me.Invoke, which works because the form's
            ' handle exists by the time Load runs.
            Dim t As New Threading.Thread(AddressOf StartUpdate)
            t.Start()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region "Docs to FileStream"
    ''' <summary>
    ''' Copies every document file into the database through the UPDATEFILESTREAM procedure in two
    ''' phases: container documents with their older versions, then watch-folder files. Both phases
    ''' fetch rows 500 at a time with GET_CONTAINERDATA and write the last finished ID to the
    ''' LastProcessedID registry value after each item. An interrupted run therefore resumes from
    ''' the position GET_FILEPOSITION returns for that ID. Files that can't be read are recorded in
    ''' DS.Tables(0) and ERROR.XML and sent as DBNull, so one bad file does not stop the run.
    ''' </summary>
    Private Function DocsToFileStream() As Boolean
        Dim strFilePath As String = ""
        Dim currentPos As Integer = 0
        Dim containerCount As Integer = 0
        Dim watchFileCount As Integer = 0
        Dim totalFiles As Integer = 0
        Dim batchSize As Short = 500
        Dim lastProcessedID As String = ""
        Dim dt As New DataTable
        Dim rsDT, rsFiles, rsWF As DataTable
        Dim arrParameter, arrValue, arrOutPara, arrOutVal, arrTypeId, arrFileSize As ArrayList
        Dim ByteImage() As Byte
        Dim fromNo As Integer
        Dim toNo As Integer
        Dim dr As DataRow

        Dim fileSize As Long
        Dim i, j As Integer
        Dim rsContainerversions As DataTable
        Dim s As Short

        Try
            ' Root for all document files. Container paths from the database are appended right
            ' after this trailing backslash, and watch-folder files sit under its WF subfolder.
            strFilePath = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation") & "\Docs\"

            ' Shows the transfer stage with the collecting-files text while CalFolder runs; the
            ' second call below blanks the file label again.
            Me.Invoke(showDispaly, "FILETRANSFER", True, 0, 0, "<1@#$1>")
            WriteLogServer("Collecting file information process started.")

            ' Registers folders on disk that have no FOLDERSTRUCTURE row and removes empty ones.
            ' Its result is only logged, and the transfer goes on either way.
            If CalFolder(strFilePath) = False Then
                WriteLogServer("Collecting file information process failed.")
            End If
            WriteLogServer("Collecting file information process successed.")
            Me.Invoke(showDispaly, "FILETRANSFER", True, 0, 0, "<2@#$2>")

            ' Error table layout. ERROR.XML is written from and read back into this table, so the
            ' column names must stay in step with that file.
            dt.Columns.Add("ID", System.Type.GetType("System.String")) ' FILEID
            dt.Columns.Add("NAME", System.Type.GetType("System.String")) ' FILENAME
            dt.Columns.Add("DESC", System.Type.GetType("System.String")) ' DESC like : Large File or Exception message
            dt.Columns.Add("PATH", System.Type.GetType("System.String")) ' PATH of file
            dt.Columns.Add("NAMEPATH", System.Type.GetType("System.String")) ' NAMEPATH of file

            dt.Columns("ID").Caption = My.Resources.colID
            dt.Columns("NAME").Caption = My.Resources.colName
            dt.Columns("DESC").Caption = My.Resources.colDesc
            dt.Columns("PATH").Caption = My.Resources.colPath
            dt.Columns("NAMEPATH").Caption = My.Resources.colNamePath

            DS.Tables.Add(dt)

            arrParameter = New ArrayList
            arrValue = New ArrayList
            arrOutVal = New ArrayList
            arrOutPara = New ArrayList
            arrTypeId = New ArrayList
            arrFileSize = New ArrayList

            ' On a first run the value is created empty, so later reads that call ToString on it
            ' do not meet a missing value.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LastProcessedID") Is Nothing Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("LastProcessedID", "")
            Else
                lastProcessedID = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LastProcessedID")
            End If

            If OpenConn() = False Then
                Me.Invoke(showDispaly, "FILETRANSFERFAIL", True, 0, 0, "")
                WriteLogServer("File Transfer  failed")
                Return False
            End If

            ' Reloads errors left by an earlier interrupted run, so the grid btnOK shows also
            ' covers files that failed before the restart.
            If File.Exists(strFilePath & "\ERROR.XML") = True Then
                DS.ReadXml(strFilePath & "\ERROR.XML")
            End If

            ' The two counts set the progress range: totalFiles is containers plus watch-folder
            ' rows, so 1,200 + 300 gives a bar running up to 1,500.
            cmd = New SqlClient.SqlCommand
            cmd.CommandText = "SELECT COUNT(*) FROM CONTAINER"
            cmd.Connection = conn
            containerCount = cmd.ExecuteScalar
            cmd.Dispose()


            cmd = New SqlClient.SqlCommand
            cmd.CommandText = "SELECT COUNT(*) FROM WATCHFILEFOLDERSTRUCTURE"
            cmd.Connection = conn
            watchFileCount = cmd.ExecuteScalar
            cmd.Dispose()

            totalFiles = containerCount + watchFileCount


            ' Resume point for the container phase. An empty checkpoint starts at 0, and a
            ' WF-prefixed one means containers are finished, so their position is not needed.
            If lastProcessedID <> "" AndAlso Not lastProcessedID.StartsWith("WF") Then

                arrParameter.Add("MODE")
                arrValue.Add(1) ' Mode of container data 1 for where Containerversion >1 , 2 for where containerversion=1

                arrParameter.Add("FILEID")
                arrValue.Add(lastProcessedID)

                ' Mode 1 asks for the position of the checkpointed container. Its first column
                ' becomes currentPos, so the next batch begins at currentPos + 1; if no row comes
                ' back, currentPos stays 0.
                rsDT = storeProcedureDataTable("GET_FILEPOSITION", arrParameter, arrValue, Nothing)
                If rsDT.Rows.Count > 0 Then
                    currentPos = rsDT.Rows(0).Item(0)
                End If
                rsDT.Dispose()


            End If

            ' Sets the bar's range to all files and its value to the resume position.
            Me.Invoke(showDispaly, "1", True, currentPos, totalFiles, "")

            OptimizeMemory()

            WriteLogServer("Container file transfer started.")

            ' Reads the registry again rather than using lastProcessedID. A value starting with WF
            ' skips the whole container phase.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LastProcessedID").ToString.StartsWith("WF") = False Then
                For i = currentPos + 1 To containerCount

                    ' Batch window of up to batchSize rows. With currentPos 0 and 1,200 containers
                    ' the windows are 1-500, 501-1,000 and 1,001-1,200, because currentPos grows
                    ' by one per row handled and toNo is capped at containerCount.
                    fromNo = currentPos + 1
                    toNo = currentPos + batchSize
                    If toNo > containerCount Then toNo = containerCount

                    ' The six lists are shared by every call and cleared before each one, because
                    ' each call reads them as parallel lists indexed by parameter.
                    arrParameter.Clear()
                    arrValue.Clear()
                    arrOutVal.Clear()
                    arrOutPara.Clear()
                    arrTypeId.Clear()
                    arrFileSize.Clear()

                    arrParameter.Add("MODE")
                    arrValue.Add(1)  ' Mode of container data 1 for where Containerversion >1 , 2 for where containerversion=1

                    arrParameter.Add("FROMNO")
                    arrValue.Add(fromNo)

                    arrParameter.Add("TONO")
                    arrValue.Add(toNo)

                    rsFiles = storeProcedureDataTable("GET_CONTAINERDATA", arrParameter, arrValue, Nothing)

                    For j = 0 To rsFiles.Rows.Count - 1

                        ' Shows the container's name before its bytes are read, so the name of a
                        ' slow file stays on screen while it loads.
                        Me.Invoke(showDispaly, "3", True, currentPos, totalFiles, rsFiles.Rows(j).Item("FILENAME").ToString)  ' Container name

                        arrParameter.Clear()
                        arrValue.Clear()
                        arrOutVal.Clear()
                        arrOutPara.Clear()
                        arrTypeId.Clear()
                        arrFileSize.Clear()


                        ' FILEID is sent as a 15-character Char parameter. arrOutVal, arrTypeId
                        ' and arrFileSize each get one entry per parameter so they stay aligned
                        ' with arrParameter.
                        arrParameter.Add("FILEID")
                        arrValue.Add(rsFiles.Rows(j).Item("FILEID").ToString)
                        arrOutVal.Add(1)
                        arrTypeId.Add(SqlDbType.Char)
                        arrFileSize.Add(15)

                        arrParameter.Add("DOCUMENT")
                        Try

                            ' The file on disk is the stored FILEPATH plus the extension of
                            ' FILENAME. For example, FILEPATH "F1\DOC7" with FILENAME "report.pdf"
                            ' gives strFilePath & "F1\DOC7.pdf". A missing file sends DBNull
                            ' without adding an error row.
                            If File.Exists(strFilePath & rsFiles.Rows(j).Item("FILEPATH").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString)) Then
                                ByteImage = GetBytesFromFile(strFilePath & rsFiles.Rows(j).Item("FILEPATH").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString))
                                arrValue.Add(ByteImage)
                            Else
                                ByteImage = Nothing
                                arrValue.Add(DBNull.Value)
                            End If

                        Catch omex As OutOfMemoryException
                            ' A file that exhausts memory when read lands here. Its row gets the
                            ' LargeFile text and a folder path from DBO.NAMEPATH, and ERROR.XML is
                            ' rewritten at once so the record survives a failure later in the run.
                            dr = DS.Tables(0).NewRow
                            dr("ID") = rsFiles.Rows(j).Item("FILEID").ToString
                            dr("NAME") = rsFiles.Rows(j).Item("FILENAME").ToString
                            dr("DESC") = My.Resources.LargeFile
                            dr("PATH") = strFilePath & rsFiles.Rows(j).Item("FILEPATH").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString)

                            cmd = New SqlClient.SqlCommand
                            cmd.CommandText = "SELECT DBO.NAMEPATH(@FILEID,'X')"
                            cmd.Parameters.AddWithValue("@FILEID", rsFiles.Rows(j).Item("FILEID").ToString)
                            cmd.Connection = conn
                            dr("NAMEPATH") = cmd.ExecuteScalar()
                            cmd.Dispose()

                            DS.Tables(0).Rows.Add(dr)
                            DS.Tables(0).WriteXml(strFilePath & "\ERROR.XML")

                            ByteImage = Nothing
                            arrValue.Add(DBNull.Value)
                        Catch ex As Exception
                            ' Any other read failure is recorded the same way, with the exception
                            ' message as DESC, and the procedure is still called with DBNull.
                            dr = DS.Tables(0).NewRow
                            dr("ID") = rsFiles.Rows(j).Item("FILEID").ToString
                            dr("NAME") = rsFiles.Rows(j).Item("FILENAME").ToString
                            dr("DESC") = ex.Message
                            dr("PATH") = strFilePath & rsFiles.Rows(j).Item("FILEPATH").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString)

                            cmd = New SqlClient.SqlCommand
                            cmd.CommandText = "SELECT DBO.NAMEPATH(@FILEID,'X')"
                            cmd.Parameters.AddWithValue("@FILEID", rsFiles.Rows(j).Item("FILEID").ToString)
                            cmd.Connection = conn
                            dr("NAMEPATH") = cmd.ExecuteScalar()
                            cmd.Dispose()

                            DS.Tables(0).Rows.Add(dr)
                            DS.Tables(0).WriteXml(strFilePath & "\ERROR.XML")

                            ByteImage = Nothing
                            arrValue.Add(DBNull.Value)

                        End Try

                        ' The VarBinary size is the byte count, or 0 when no bytes were read, so a
                        ' missing or unreadable file still gets its UPDATEFILESTREAM call.
                        arrOutVal.Add(1)
                        arrTypeId.Add(SqlDbType.VarBinary)
                        If ByteImage IsNot Nothing Then
                            fileSize = ByteImage.Length
                        Else
                            fileSize = 0
                        End If
                        arrFileSize.Add(fileSize)

                        storeProcedureNonQuery("UPDATEFILESTREAM", arrParameter, arrValue, arrOutVal, arrOutPara, arrTypeId, arrFileSize)

                        'If Mode of container data is 1 for where Containerversion >1  then only run this code
                        If rsFiles.Rows(j).Item("VERSIONS") > 1 Then
                            ' Older versions are the FILEVERSION rows whose first 10 characters
                            ' equal the container's FILEID. The ID has its quotes doubled before
                            ' it goes into the SQL text.
                            rsContainerversions = cmdDataTable("SELECT FILEID FROM FILEVERSION WHERE SUBSTRING(FILEID,1,10)='" & rsFiles.Rows(j).Item("FILEID").ToString.Replace("'", "''") & "'")

                            For s = 0 To rsContainerversions.Rows.Count - 1

                                ' The label keeps showing the container's name while each of its
                                ' versions is sent.
                                Me.Invoke(showDispaly, "3", True, currentPos, totalFiles, rsFiles.Rows(j).Item("FILENAME").ToString)  ' Container name

                                arrParameter.Clear()
                                arrValue.Clear()
                                arrOutVal.Clear()
                                arrOutPara.Clear()
                                arrTypeId.Clear()
                                arrFileSize.Clear()

                                arrParameter.Add("FILEID")
                                arrValue.Add(rsContainerversions.Rows(s).Item("FILEID").ToString)
                                arrOutVal.Add(1)
                                arrTypeId.Add(SqlDbType.Char)
                                arrFileSize.Add(15)

                                arrParameter.Add("DOCUMENT")
                                Try

                                    ' A version file shares the container's folder and extension
                                    ' but is named by the version FILEID. For example, FILEPATH
                                    ' "F1\DOC7", version ID V and FILENAME "report.pdf" give
                                    ' strFilePath & "F1\" & V & ".pdf".
                                    If File.Exists(strFilePath & Path.GetDirectoryName(rsFiles.Rows(j).Item("FILEPATH").ToString) & "\" & rsContainerversions.Rows(s).Item("FILEID").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString)) Then
                                        ByteImage = GetBytesFromFile(strFilePath & Path.GetDirectoryName(rsFiles.Rows(j).Item("FILEPATH").ToString) & "\" & rsContainerversions.Rows(s).Item("FILEID").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString))
                                        arrValue.Add(ByteImage)
                                    Else
                                        ByteImage = Nothing
                                        arrValue.Add(DBNull.Value)

                                    End If

                                Catch omex As OutOfMemoryException
                                    dr = DS.Tables(0).NewRow
                                    dr("ID") = rsContainerversions.Rows(s).Item("FILEID").ToString
                                    dr("NAME") = rsFiles.Rows(j).Item("FILENAME").ToString
                                    dr("DESC") = My.Resources.LargeFile
                                    dr("PATH") = strFilePath & Path.GetDirectoryName(rsFiles.Rows(j).Item("FILEPATH").ToString) & "\" & rsContainerversions.Rows(s).Item("FILEID").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString)

                                    cmd = New SqlClient.SqlCommand
                                    cmd.CommandText = "SELECT DBO.NAMEPATH(@FILEID,'X')"
                                    ' NAMEPATH is looked up with the first 10 characters of the
                                    ' version ID, so the reported folder path is the container's.
                                    cmd.Parameters.AddWithValue("@FILEID", rsContainerversions.Rows(s).Item("FILEID").ToString.Substring(0, 10))
                                    cmd.Connection = conn
                                    dr("NAMEPATH") = cmd.ExecuteScalar()
                                    cmd.Dispose()

                                    DS.Tables(0).Rows.Add(dr)
                                    DS.Tables(0).WriteXml(strFilePath & "\ERROR.XML")

                                    ByteImage = Nothing
                                    arrValue.Add(DBNull.Value)
                                Catch ex As Exception
                                    dr = DS.Tables(0).NewRow
                                    dr("ID") = rsContainerversions.Rows(s).Item("FILEID").ToString
                                    dr("NAME") = rsFiles.Rows(j).Item("FILENAME").ToString
                                    dr("DESC") = ex.Message
                                    dr("PATH") = strFilePath & Path.GetDirectoryName(rsFiles.Rows(j).Item("FILEPATH").ToString) & "\" & rsContainerversions.Rows(s).Item("FILEID").ToString & Path.GetExtension(rsFiles.Rows(j).Item("FILENAME").ToString)

                                    cmd = New SqlClient.SqlCommand
                                    cmd.CommandText = "SELECT DBO.NAMEPATH(@FILEID,'X')"
                                    cmd.Parameters.AddWithValue("@FILEID", rsContainerversions.Rows(s).Item("FILEID").ToString.Substring(0, 10))
                                    cmd.Connection = conn
                                    dr("NAMEPATH") = cmd.ExecuteScalar()
                                    cmd.Dispose()

                                    DS.Tables(0).Rows.Add(dr)
                                    DS.Tables(0).WriteXml(strFilePath & "\ERROR.XML")

                                    ByteImage = Nothing
                                    arrValue.Add(DBNull.Value)

                                End Try

                                arrOutVal.Add(1)
                                arrTypeId.Add(SqlDbType.VarBinary)

                                If ByteImage IsNot Nothing Then
                                    fileSize = ByteImage.Length
                                Else
                                    fileSize = 0
                                End If

                                arrFileSize.Add(fileSize)
                                storeProcedureNonQuery("UPDATEFILESTREAM", arrParameter, arrValue, arrOutVal, arrOutPara, arrTypeId, arrFileSize)

                            Next
                            rsContainerversions.Dispose()
                        End If


                        ' Checkpoint written after the container and all its versions. A stop
                        ' while versions are being sent resumes by sending that container and its
                        ' versions again.
                        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("LastProcessedID", rsFiles.Rows(j).Item("FILEID").ToString)
                        currentPos += 1
                        ' Moves the bar to the next item; case "2" uses this value without adding
                        ' 1.
                        Me.Invoke(showDispaly, "2", True, currentPos + 1, totalFiles, rsFiles.Rows(j).Item("FILENAME").ToString)
                    Next

                    ' Called once per batch rather than once per file.
                    OptimizeMemory()
                Next

                WriteLogServer("Container file transfer completed.")
            End If


            'Watch folder Start
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LastProcessedID").ToString.StartsWith("FL") Then
                ' After the container phase, a checkpoint beginning with FL is replaced by the
                ' bare WF marker. The check below reads that marker as "start the watch-folder
                ' phase at 0".
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("LastProcessedID", "WF")
            End If
            ' The position is reset for the watch-folder phase. Only a checkpoint other than the
            ' bare marker looks up a stored position.
            currentPos = 0

            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("LastProcessedID").ToString <> "WF" Then
                ' Mode 2 asks GET_FILEPOSITION for the watch-folder position of lastProcessedID,
                ' the checkpoint read when this method started.
                arrParameter.Add("MODE")
                arrValue.Add(2)  ' Mode of watch folder fetch data

                arrParameter.Add("FILEID")
                arrValue.Add(lastProcessedID)

                rsWF = storeProcedureDataTable("GET_FILEPOSITION", arrParameter, arrValue, Nothing)
                If rsWF.Rows.Count > 0 Then
                    currentPos = rsWF.Rows(0).Item(0)
                End If
                rsWF.Dispose()
            End If

            WriteLogServer("WF file transfer started.")
            ' Same 500-row windowing as the container phase, bounded by watchFileCount, with mode
            ' 2 selecting watch-folder rows.
            For i = currentPos + 1 To watchFileCount

                fromNo = currentPos + 1
                toNo = currentPos + batchSize
                If toNo > watchFileCount Then toNo = watchFileCount

                arrParameter.Clear()
                arrValue.Clear()
                arrOutVal.Clear()
                arrOutPara.Clear()
                arrTypeId.Clear()
                arrFileSize.Clear()

                arrParameter.Add("MODE")
                arrValue.Add(2) ' Mode 2 for watch folder data

                arrParameter.Add("FROMNO")
                arrValue.Add(fromNo)

                arrParameter.Add("TONO")
                arrValue.Add(toNo)

                rsFiles = storeProcedureDataTable("GET_CONTAINERDATA", arrParameter, arrValue, Nothing)

                For j = 0 To rsFiles.Rows.Count - 1
                    Me.Invoke(showDispaly, "3", True, currentPos, totalFiles, Path.GetFileName(rsFiles.Rows(j).Item("PHYSICALPATH").ToString))

                    arrParameter.Clear()
                    arrValue.Clear()
                    arrOutVal.Clear()
                    arrOutPara.Clear()
                    arrTypeId.Clear()
                    arrFileSize.Clear()


                    ' Watch-folder rows are keyed by FFID, and each file sits at strFilePath &
                    ' "WF\" & PHYSICALPATH.
                    arrParameter.Add("FILEID")
                    arrValue.Add(rsFiles.Rows(j).Item("FFID").ToString)
                    arrOutVal.Add(1)
                    arrTypeId.Add(SqlDbType.Char)
                    arrFileSize.Add(15)

                    arrParameter.Add("DOCUMENT")
                    Try

                        If File.Exists(strFilePath & "WF" & "\" & rsFiles.Rows(j).Item("PHYSICALPATH").ToString) Then
                            ByteImage = GetBytesFromFile(strFilePath & "WF" & "\" & rsFiles.Rows(j).Item("PHYSICALPATH").ToString)
                            arrValue.Add(ByteImage)
                        Else
                            ByteImage = Nothing
                            arrValue.Add(DBNull.Value)
                        End If

                    Catch omex As OutOfMemoryException
                        ' Error rows here use the full disk path for both PATH and NAMEPATH,
                        ' because no database folder-path lookup is made for watch-folder files.
                        dr = DS.Tables(0).NewRow
                        dr("ID") = rsFiles.Rows(j).Item("FFID").ToString
                        dr("NAME") = Path.GetFileName(rsFiles.Rows(j).Item("PHYSICALPATH").ToString)
                        dr("DESC") = My.Resources.LargeFile
                        dr("PATH") = strFilePath & "WF" & "\" & rsFiles.Rows(j).Item("PHYSICALPATH").ToString
                        dr("NAMEPATH") = strFilePath & "WF" & "\" & rsFiles.Rows(j).Item("PHYSICALPATH").ToString

                        DS.Tables(0).Rows.Add(dr)
                        DS.Tables(0).WriteXml(strFilePath & "\ERROR.XML")

                        ByteImage = Nothing
                        arrValue.Add(DBNull.Value)
                    Catch ex As Exception
                        dr = DS.Tables(0).NewRow
                        dr("ID") = rsFiles.Rows(j).Item("FFID").ToString
                        dr("NAME") = Path.GetFileName(rsFiles.Rows(j).Item("PHYSICALPATH").ToString)
                        dr("DESC") = ex.Message
                        dr("PATH") = strFilePath & "WF" & "\" & rsFiles.Rows(j).Item("PHYSICALPATH").ToString
                        dr("NAMEPATH") = strFilePath & "WF" & "\" & rsFiles.Rows(j).Item("PHYSICALPATH").ToString

                        DS.Tables(0).Rows.Add(dr)
                        DS.Tables(0).WriteXml(strFilePath & "\ERROR.XML")

                        ByteImage = Nothing
                        arrValue.Add(DBNull.Value)

                    End Try

                    arrOutVal.Add(1)
                    arrTypeId.Add(SqlDbType.VarBinary)
                    If ByteImage IsNot Nothing Then
                        fileSize = ByteImage.Length
                    Else
                        fileSize = 0
                    End If
                    arrFileSize.Add(fileSize)

                    storeProcedureNonQuery("UPDATEFILESTREAM", arrParameter, arrValue, arrOutVal, arrOutPara, arrTypeId, arrFileSize)

                    ' Checkpoint after each watch-folder file, so a restart resumes after the last
                    ' FFID sent.
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("LastProcessedID", rsFiles.Rows(j).Item("FFID").ToString)

                    currentPos += 1
                    ' Watch-folder progress is offset by containerCount: with 1,200 containers,
                    ' finishing the first watch-folder file sets the bar to 1,200 + 1 + 1 = 1,202.
                    Me.Invoke(showDispaly, "2", True, containerCount + currentPos + 1, totalFiles, Path.GetFileName(rsFiles.Rows(j).Item("PHYSICALPATH").ToString))
                Next
                OptimizeMemory()
            Next
            WriteLogServer("WF file transfer completed.")

            ' Forces the bar to full and marks the stage done, which also enables btnOK.
            Me.Invoke(showDispaly, "2", True, totalFiles, totalFiles, "")
            Me.Invoke(showDispaly, "FILETRANSFER", False, 0, 0, "")
            OptimizeMemory()
            WriteLogServer("File Transfer successfully")
            ' Stamps SETTING.DBVERSION with the same version text UpdateScript uses as dbVersion,
            ' then flags success for btnOK_Click.
            cmdExecuteNonQuery("UPDATE SETTING SET DBVERSION='5.0.0930'", Nothing, Nothing, Nothing, Nothing)
            blnUpdaterStatus = True
            Return True

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            ' Any unhandled error marks the stage failed. The registry checkpoint is kept, so the
            ' next run resumes after the last finished item.
            Me.Invoke(showDispaly, "FILETRANSFERFAIL", True, 0, 0, "")
            WriteLogServer("File Transfer  failed")
            Return False
        End Try

    End Function
#End Region

#Region "Start update with process"
    ''' <summary>
    ''' Runs on the worker thread and sequences the upgrade as a resumable state machine keyed on
    ''' the registry value UpdateStep. Empty means a fresh start; later code writes 1 after the
    ''' download, 2 after unpacking, 3 after uninstall, 4 once the new server is up, 5 when the
    ''' install step ends and 6 after the schema scripts. Each resume case replays the start and
    ''' stop UI calls for the steps already done, then runs the rest. A failed step shows its FAIL
    ''' case and exits, leaving UpdateStep at the last step that finished.
    ''' </summary>
    Public Sub StartUpdate()
        Dim strUpdateStep As String = ""
        Try

            ' Must come first, because every step below calls Me.Invoke with this delegate.
            showDispaly = New DisplaySafe(AddressOf changeLables)

            ' A missing value is created empty so later reads find it, and empty takes the
            ' fresh-start path.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("UpdateStep") Is Nothing Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", "")
            Else
                strUpdateStep = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("UpdateStep")
            End If

            If strUpdateStep = "" Then

                If blnInstallDBbyUs = True Then
                    ' Download-and-unpack loop. Each pass downloads if needed and records step 1.
                    ' UnRARFile returns False only after the user chose to retry, having deleted
                    ' the archive and cleared UpdateStep, so the next pass downloads again. If the
                    ' user refuses, UnRARFile ends the application.
                    Do
                        If SqlDownloading() = False Then
                            WriteLogServer("SQL download failed")
                            Exit Sub
                        Else
                            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 1)
                            WriteLogServer("SQL downloaded successfully")
                            Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                        End If
                    Loop While UnRARFile() = False
                Else
                    ' For an existing server only validation runs; there is nothing to download or
                    ' unpack.
                    If validateCurrentSql() = False Then
                        Me.Invoke(showDispaly, "FAILVALIDATION", False, 0, 0, "")
                        WriteLogServer("Current SQL validation failed")
                        Exit Sub
                    Else
                        WriteLogServer("Current SQL Validation success")
                    End If
                End If

                ' Uninstall and install run only when this tool owns the database server.
                ' Otherwise the UI for those steps is hidden and the flow goes straight to the
                ' scripts.
                If blnInstallDBbyUs = True Then
                    If UnInstall() = False Then
                        Me.Invoke(showDispaly, "UNINSTALLFAIL", False, 0, 0, "")
                        Exit Sub
                    Else
                        If SQLinstallation() = False Then
                            Me.Invoke(showDispaly, "INSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If
                    End If
                Else
                    Me.Invoke(showDispaly, "INSTALLBYUSFALSE", True, 0, 0, "")
                End If

                ' The schema scripts and the document transfer run on both paths, in this order.
                If UpdateScript() = False Then
                    Me.Invoke(showDispaly, "SCRIPTFAIL", False, 0, 0, "")
                    Exit Sub
                End If

                If DocsToFileStream() = False Then
                    Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                    Exit Sub
                End If

            Else

                Select Case strUpdateStep

                    Case "1"
                        ' The download finished earlier, so its UI is replayed. Unpacking is then
                        ' retried, falling back to the same download loop as a fresh run while the
                        ' archive can't be unpacked.
                        Me.Invoke(showDispaly, "DOWNLOAD", True, 0, 0, "")
                        Me.Invoke(showDispaly, "DOWNLOAD", False, 0, 0, "")
                        Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")

                        If UnRARFile() = False Then
                            Do
                                If SqlDownloading() = False Then
                                    WriteLogServer("SQL download failed")
                                    Exit Sub
                                Else
                                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 1)
                                    WriteLogServer("SQL download successfully")
                                    Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                                End If
                            Loop While UnRARFile() = False

                        End If

                        If UnInstall() = False Then
                            Me.Invoke(showDispaly, "UNINSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If SQLinstallation() = False Then
                            Me.Invoke(showDispaly, "INSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If UpdateScript() = False Then
                            Me.Invoke(showDispaly, "SCRIPTFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If DocsToFileStream() = False Then
                            Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                    Case "2"
                        ' Unpacking finished earlier, so the run resumes at uninstall.
                        Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                        If UnInstall() = False Then
                            Me.Invoke(showDispaly, "UNINSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If SQLinstallation() = False Then
                            Me.Invoke(showDispaly, "INSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If UpdateScript() = False Then
                            Me.Invoke(showDispaly, "SCRIPTFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If DocsToFileStream() = False Then
                            Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                    Case "3"
                        ' Uninstall finished earlier; only its done look is replayed before
                        ' installing.
                        Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                        Me.Invoke(showDispaly, "UNINSTALL", False, 0, 0, "")

                        If SQLinstallation() = False Then
                            Me.Invoke(showDispaly, "INSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If UpdateScript() = False Then
                            Me.Invoke(showDispaly, "SCRIPTFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If DocsToFileStream() = False Then
                            Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                    Case "4"
                        ' The server was installed but the database not yet attached, so only
                        ' dbAttach runs here. On success step 5 is written, as SQLinstallation
                        ' would have done.
                        Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                        Me.Invoke(showDispaly, "UNINSTALL", False, 0, 0, "")
                        Me.Invoke(showDispaly, "INSTALL", True, 0, 0, "")

                        If dbAttach() = False Then
                            Me.Invoke(showDispaly, "INSTALLFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        Me.Invoke(showDispaly, "INSTALL", False, 0, 0, "")

                        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 5)

                        If UpdateScript() = False Then
                            Me.Invoke(showDispaly, "SCRIPTFAIL", False, 0, 0, "")
                            Exit Sub
                        End If

                        If DocsToFileStream() = False Then
                            Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                            Exit Sub
                        End If


                    Case "5"

                        ' The install step finished; the scripts and the transfer run again.
                        Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                        Me.Invoke(showDispaly, "UNINSTALL", False, 0, 0, "")
                        Me.Invoke(showDispaly, "INSTALL", True, 0, 0, "")
                        Me.Invoke(showDispaly, "INSTALL", False, 0, 0, "")

                        If UpdateScript() = False Then
                            Me.Invoke(showDispaly, "SCRIPTFAIL", False, 0, 0, "")
                            Exit Sub
                        End If


                        If DocsToFileStream() = False Then
                            Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                            Exit Sub
                        End If


                    Case "6"

                        ' The scripts finished; only the transfer remains, and it resumes itself
                        ' from LastProcessedID.
                        Me.Invoke(showDispaly, "UNINSTALL", True, 0, 0, "")
                        Me.Invoke(showDispaly, "UNINSTALL", False, 0, 0, "")
                        Me.Invoke(showDispaly, "INSTALL", True, 0, 0, "")
                        Me.Invoke(showDispaly, "INSTALL", False, 0, 0, "")
                        Me.Invoke(showDispaly, "UPDATESCRIPT", True, 0, 0, "")
                        Me.Invoke(showDispaly, "UPDATESCRIPT", False, 0, 0, "")


                        If DocsToFileStream() = False Then
                            Me.Invoke(showDispaly, "FILETRANSFERFAIL", False, 0, 0, "")
                            Exit Sub
                        End If
                End Select

            End If
        Catch ex As Exception
            ' Errors outside the step methods are logged, and shown when show_error is set; no
            ' FAIL case is displayed for them.
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region "SQL Downolad : Start Downloading SQL 2008 Express if RAR file not exist.then call Downolad"
    ''' <summary>
    ''' Runs on the UI thread through showPercentage. Errors are swallowed, so a label failure never
    ''' comes back through Invoke into the download loop.
    ''' </summary>
    Public Sub changePercentage(ByVal Val As Short)
        Try
            lblSQLDownload_Per.Text = Val & "%"

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Makes sure the server setup files are present before unpacking. An existing SQL.RAR, or an
    ''' already unpacked SETUP.exe, means nothing is fetched and the result is True. Otherwise
    ''' SQL.RAR is downloaded, and on failure any partial file is deleted and FAILSQL is shown. An
    ''' exception returns the default False through the empty Catch.
    ''' </summary>
    Public Function SqlDownloading() As Boolean
        Try
            'Get OS Bit flag
            If is64Bit() Then
                ' OS_type is set here and read later by the download query string, the
                ' prerequisite installers and the OS patch step.
                OS_type = 64
            Else
                OS_type = 32
            End If

            If OS_type = 32 Then
                Try
                    ' Only the 32-bit branch creates the SQL folder, and errors while creating it
                    ' are ignored.
                    If Not Directory.Exists(Application.StartupPath & "\SQL") Then
                        Directory.CreateDirectory(Application.StartupPath & "\SQL")
                    End If
                Catch ex As Exception

                End Try

                If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                    WriteLogServer("SQL RAR file is already exist")
                    Return True
                Else
                    'download
                    If Not File.Exists(Application.StartupPath & "\SQL\SETUP.exe") Then
                        Me.Invoke(showDispaly, "DOWNLOAD", True, 0, 0, "")
                        ' A failed download may leave a partial archive. It is removed so the next
                        ' run does not take it as complete at the SQL.RAR check above.
                        If DownloadSQL() = False Then
                            'remove Rar file from sql folder
                            If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                                Try
                                    File.Delete(Application.StartupPath & "\SQL\SQL.RAR")
                                Catch ex As Exception

                                End Try
                            End If
                            Me.Invoke(showDispaly, "FAILSQL", False, 0, 0, "")
                            Return False
                        Else
                            Me.Invoke(showDispaly, "DOWNLOAD", False, 0, 0, "")

                        End If
                    End If
                End If
            Else
                ' Same decisions as the 32-bit branch, without creating the folder or logging the
                ' existing archive.
                If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                    Return True
                Else
                    'download
                    If Not File.Exists(Application.StartupPath & "\SQL\SETUP.exe") Then
                        Me.Invoke(showDispaly, "DOWNLOAD", True, 0, 0, "")
                        If DownloadSQL() = False Then
                            If File.Exists(Application.StartupPath & "\SQL\SQL.RAR") Then
                                Try
                                    File.Delete(Application.StartupPath & "\SQL\SQL.RAR")
                                Catch ex As Exception

                                End Try
                            End If
                            Me.Invoke(showDispaly, "FAILSQL", False, 0, 0, "")
                            Return False
                        Else
                            Me.Invoke(showDispaly, "DOWNLOAD", False, 0, 0, "")

                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Two-stage download. It asks the update service for the real file address, read from a
    ''' response header whose name starts with LINK, then passes that address to the overload below
    ''' to save SQL.RAR. It returns False if the request fails or no such header is present.
    ''' </summary>
    Public Function DownloadSQL() As Boolean
        Dim link = String.Empty
        Dim responesHaed() As String
        Dim req As HttpWebRequest
        Dim response As HttpWebResponse
        Try
            Try
                req = WebRequest.Create("http://updates.example/redir/shared/SQL2008ADV.php?OS_type=" & OS_type)
                response = req.GetResponse()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                Return False
            End Try
            ' Headers are split into lines. In a line such as "Link: <address>", the first four
            ' characters match LINK case-insensitively, and Substring(6) skips the name, colon and
            ' space before the value is trimmed.
            responesHaed = Split(response.Headers.ToString, vbCrLf)
            Dim i As Integer
            For i = 0 To responesHaed.Length - 1
                If responesHaed(i) <> "" AndAlso StrComp(responesHaed(i).Substring(0, 4).ToUpper(Cl), "LINK", CompareMethod.Text) = 0 Then
                    link = responesHaed(i).Substring(6)
                    link = link.Trim
                    Exit For
                End If
            Next
            response.Close()
            req.Abort()
            req = Nothing
            ' OS_type reaches the service only through the query string; both widths save to the
            ' same path.
            If link IsNot String.Empty Then
                If OS_type = 32 Then
                    Return DownloadSQL(link, Application.StartupPath & "\SQL\SQL.RAR")
                ElseIf OS_type = 64 Then
                    Return DownloadSQL(link, Application.StartupPath & "\SQL\SQL.RAR")
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Streams the response into whereToSave 4 KB at a time and reports the percentage through
    ''' showPercentage after each read. A zero-byte read reports 100 and ends the loop.
    ''' </summary>
    Public Function DownloadSQL(ByVal fleName As String, ByVal whereToSave As String)
        Dim total As Long = 0
        Dim req As HttpWebRequest
        Dim response As HttpWebResponse
        Try
            Try
                req = WebRequest.Create(fleName)
                response = req.GetResponse()
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                Return False
            End Try

            showPercentage = New DisplayPer(AddressOf changePercentage)

            ' The server's declared length is the divisor for every percentage below.
            Dim contentLength As Long = response.ContentLength
            Dim fs As New System.IO.FileStream(whereToSave, System.IO.FileMode.Create)

            Do While True
                Dim by(4095) As Byte
                Dim sub_total As Long = response.GetResponseStream().Read(by, 0, 4096)
                total = total + sub_total

                ' The percentage uses the running total: 2,048 of 8,192 bytes gives 25. It is
                ' reported before the zero-length check, so each chunk's figure is shown before
                ' the final 100.
                Dim pers As Long = (total * 100 / contentLength)
                Me.Invoke(showPercentage, pers)
                If sub_total = 0 Then
                    Me.Invoke(showPercentage, 100)
                    Exit Do
                End If
                ' Only the bytes actually read are written, because Read can return fewer than
                ' 4,096.
                fs.Write(by, 0, sub_total)
            Loop
            response.GetResponseStream().Close()
            fs.Close()
            req.Abort()
            req = Nothing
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

#Region "Un RAR File"
    ''' <summary>
    ''' Unpacks SQL.rar into the application folder unless SETUP.exe already exists, deletes the
    ''' archive, and records UpdateStep 2. On failure it asks the user through the UNRARFAILED case.
    ''' A retry deletes the archive, clears UpdateStep and returns False so the caller downloads
    ''' again; any other answer reaches the End statement, which terminates the whole application.
    ''' </summary>
    Public Function UnRARFile() As Boolean
        Try
            If Not File.Exists(Application.StartupPath & "\SQL\SETUP.exe") Then
                Dim deco As New RARNET.Decompressor(Application.StartupPath & "\SQL\SQL.rar")
                Threading.Thread.Sleep(30)
                deco.UnPackAll(Application.StartupPath)
                If File.Exists(Application.StartupPath & "\SQL\SQL.rar") Then
                    File.Delete(Application.StartupPath & "\SQL\SQL.rar")
                End If
            End If
            WriteLogServer("UNRAR Success")
            ' Step 2 is written even when unpacking was skipped because SETUP.exe was already
            ' there.
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 2)
            Return True
        Catch ex As Exception
            WriteLogServer("UNRAR failed")
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            ' Invoke returns changeLables' Boolean as Object; True means the user chose OK in
            ' frmMessageUnrar.
            If Me.Invoke(showDispaly, "UNRARFAILED", False, 0, 0, "") = True Then
                Try
                    If File.Exists(Application.StartupPath & "\SQL\SQL.rar") Then
                        File.Delete(Application.StartupPath & "\SQL\SQL.rar")
                    End If
                Catch ex1 As Exception
                    WriteLogServer("Fail to romove SQL.rar file because: " & ex1.ToString)
                End Try
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", "")
                Return False
            Else
                End
            End If
        End Try
    End Function
#End Region

#Region "Install/Install SQL"
    ''' <summary>
    ''' Silently installs the CLR types package and then the management objects package for the bit
    ''' width in OS_type, waiting for each msi to exit before starting the next. When OS_type is
    ''' neither 32 nor 64, neither branch runs. Errors are only logged.
    ''' </summary>
    Public Sub CLR_SMO_installation()
        Try
            If OS_type = 32 Then
                Dim CLR As Process = Process.Start(Application.StartupPath & "\SQLSysClrTypes_X86.msi", "/q")
                CLR.WaitForExit()
                Dim smo As Process = Process.Start(Application.StartupPath & "\SharedManagementObjects_X86.msi", "/q")
                smo.WaitForExit()
            ElseIf OS_type = 64 Then
                Dim CLR As Process = Process.Start(Application.StartupPath & "\SQLSysClrTypes_X64.msi", "/q")
                CLR.WaitForExit()
                Dim smo As Process = Process.Start(Application.StartupPath & "\SharedManagementObjects_X64.msi", "/q")
                smo.WaitForExit()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
        End Try
    End Sub

#Region "Uninstall SQL"

    ''' <summary>
    ''' Removes the server instance this tool owns before reinstalling it. If its service is already
    ''' absent, the step is just marked done. Otherwise the method finds the database path, stops
    ''' all app services and makes a safe point of that path. Only when chkValidation fails does it
    ''' run 64bitHelper.exe with argument U, and it succeeds only if the service is gone afterwards.
    ''' For a server the tool did not install, it only marks the step done.
    ''' </summary>
    Public Function UnInstall() As Boolean
        Dim blnValidationOutput As Boolean = False
        Dim unrarApp As Process
        Try
            If blnInstallDBbyUs = True Then
                If checkSQLServiceExists() = False Then

                    WriteLogServer("Uninstall could not find MELRANEX service")
                    Me.Invoke(showDispaly, "UNINSTALL", False, 0, 0, "")
                    ' set registry to next step 3
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 3)
                    WriteLogServer("SQL un-installed successfully")

                    Return True
                End If
                ' A server that already passes chkValidation skips the helper below, so only a
                ' failing one is removed.
                If chkValidation() = False Then
                    blnValidationOutput = True
                End If

                ' The database path is looked up before the services stop, so the safe point below
                ' knows which files to cover.
                dbPath = getDBPath(InstanceName, saPwd, DBName, "DB", "sa", False)

                'create safe point before uninstall
                WriteLogServer("SQL DB Path for Createsafepoint is : " & dbPath)

                ' Services are stopped first, and the safe point is made before the helper can
                ' remove anything.
                Stop_Service(Service.All)
                CreateSafePoint(dbPath)

                If blnValidationOutput = True Then
                    WriteLogServer("Call 64bit exe for uninstall")
                    Dim rar As New ProcessStartInfo
                    rar.FileName = Application.StartupPath & "\64bitHelper.exe"
                    rar.Arguments = "U"
                    unrarApp = Process.Start(rar)
                    unrarApp.WaitForExit()

                    ' The helper's exit code is not read; success is judged only by whether the
                    ' service still exists.
                    If checkSQLServiceExists() = True Then
                        WriteLogServer("SQL un-installation failed from check services")
                        Return False
                    End If
                End If
            End If
            Me.Invoke(showDispaly, "UNINSTALL", False, 0, 0, "")
            ' set registry to next step 3
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 3)
            WriteLogServer("SQL un-installed successfully")
            Return True

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            WriteLogServer("SQL un-installation failed")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the server reports a version above 9, chkFileStreamStatus returns
    ''' neither 1 nor 3, and full-text is enabled. Status 2, meaning the database already has its
    ''' filestream, passes. Any error returns False.
    ''' </summary>
    Public Function chkValidation() As Boolean
        Dim FulltextStatus As Boolean
        Dim FileStreamStatus As Integer
        Try

            If getDBVersion() > 9 Then

                FileStreamStatus = chkFileStreamStatus(InstanceName, saPwd, DBName)
                If FileStreamStatus = 1 Then
                    WriteLogServer("Filestream is not enabled check while uninstall sql")
                    Return False
                ElseIf FileStreamStatus = 2 Then
                    WriteLogServer("Selected database already contains Melranex filestream. check while uninstall sql")
                ElseIf FileStreamStatus = 3 Then
                    WriteLogServer("error while check file stream exist or not call from uninstall sql")
                    Return False
                End If

                FulltextStatus = chkFullTextStatus(InstanceName, saPwd)
                If FulltextStatus = False Then
                    WriteLogServer("Fulltext is not enabled while check from uninstall proccess")
                    Return False
                End If
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLogServer("Error while check validation during unistall process")
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Checks an existing server the tool did not install: version above 9, filestream usable, and
    ''' full-text enabled. Each failure the user can act on shows a message. For a tool-installed
    ''' server it only toggles the VALIDATION UI. The done state appears only on success; on failure
    ''' the caller shows FAILVALIDATION.
    ''' </summary>
    Public Function validateCurrentSql() As Boolean
        Dim fs As Integer
        Dim ft As Boolean
        Try
            ' call change label to validation start
            Me.Invoke(showDispaly, "VALIDATION", True, 0, 0, "")
            ' validate current sql is valid or not
            If blnInstallDBbyUs = False Then
                If getDBVersion() > 9 Then 'Sql server 2008 datatype varchar mex changes
                    ' For a named instance such as "HOST\NAMED", only "NAMED" is passed to
                    ' enableFileStream; a name without a backslash skips this call.
                    If InstanceName.ToString.Contains("\") Then
                        Dim arr() As String = InstanceName.ToString.Split("\")
                        enableFileStream(arr(1).ToString)
                    End If
                    fs = chkFileStreamStatus(InstanceName, saPwd, DBName)
                    If fs = 1 Then
                        XtraMessageBox.Show(String.Format(My.Resources.M1, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        WriteLogServer("Filestream is not enabled")
                        Return False
                    ElseIf fs = 2 Then
                        WriteLogServer("Selected database already contains Melranex filestream. Melranex will automatically attached the existing filestream")
                    ElseIf fs = 3 Then
                        WriteLogServer("Error while configuring filestream. Please retry")
                        Return False
                    End If

                    ft = chkFullTextStatus(InstanceName, saPwd)
                    If ft = False Then
                        XtraMessageBox.Show(String.Format(My.Resources.M2, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        WriteLogServer("Fulltext is not enabled")
                        Return False
                    End If
                Else
                    XtraMessageBox.Show(My.Resources.M3, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    WriteLogServer("Not a valid database version")
                    Return False
                End If
            End If
            Me.Invoke(showDispaly, "VALIDATION", False, 0, 0, "")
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

#Region "SQL Installation"
    ''' <summary>
    ''' Installs the new database server when this tool owns it. It stops the app's file, misc and
    ''' OCR services, installs prerequisites and builds the unattended setup command line. It then
    ''' runs SETUP.exe if the instance service is absent, starts the service, records step 4 and
    ''' attaches the database. Step 5 and the done UI follow on success; for an existing server only
    ''' step 5 is recorded.
    ''' </summary>
    Public Function SQLinstallation() As Boolean
        Try
            Me.Invoke(showDispaly, "INSTALL", True, 0, 0, "")
            If blnInstallDBbyUs = True Then
                Stop_Service(Service.FileServer)
                Stop_Service(Service.Misc_Service)
                Stop_Service(Service.OCRService)

                CLR_SMO_installation()

                ' check win server 2003 executed flag
                If My.Computer.Info.OSFullName.ToString.Contains("Windows Server 2003") Then
                    powershell_installation_WIN2003("SERVER")
                ElseIf My.Computer.Info.OSFullName.ToString.Contains("Windows XP") Then
                    powershell_installation_WIN2003("XP")
                End If
                Dim userName, ftpwd, sqlInstallationOption As String

                'check win2003 domain or not
                If chkWin2003Domain() = True Then
                    Dim frmU As New frmUserInformation
                    If frmU.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        userName = frmU.txtUserName.Text.Trim
                        ftpwd = frmU.txtPassword.Text.Trim
                        ' The tr-TR culture adds a Turkish collation; other cultures leave the
                        ' collation to setup. All other options are the same.
                        Select Case blnCulture
                            Case "tr-TR"
                                sqlInstallationOption = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""" & userName & """  /FTSVCPASSWORD=" & ftpwd & " /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /SQLCOLLATION=Turkish_CI_AS /hideconsole"
                            Case Else
                                sqlInstallationOption = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""" & userName & """  /FTSVCPASSWORD=" & ftpwd & " /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /hideconsole"
                        End Select
                    Else
                        End
                    End If
                Else
                    Select Case blnCulture
                        Case "tr-TR"
                            sqlInstallationOption = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""NT AUTHORITY\System"" /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /SQLCOLLATION=Turkish_CI_AS /hideconsole"
                        Case Else
                            sqlInstallationOption = " /q /AddCurrentUserAsSQLAdmin /ACTION=Install /FEATURES=SQLEngine,FullText /INSTANCENAME=melranex /NPENABLED=1 /TCPENABLED=1 /SECURITYMODE=SQL /SAPWD=" & saPwd & " /SQLSVCACCOUNT=""NT AUTHORITY\System"" /SQLSVCSTARTUPTYPE=Automatic /FTSVCACCOUNT=""NT AUTHORITY\System"" /BROWSERSVCSTARTUPTYPE=Automatic /FTSVCSTARTUPTYPE=Automatic /IACCEPTSQLSERVERLICENSETERMS=TRUE /FILESTREAMLEVEL=1 /hideconsole"
                    End Select
                End If

                ' Setup is skipped when the instance service already exists, so a rerun after a
                ' partial install does not run it again.
                If checkSQLServiceExists() = False Then
                    Dim SQLSetup As Process = Process.Start(Application.StartupPath & "\SQL\SETUP.exe", sqlInstallationOption)
                    SQLSetup.WaitForExit()
                End If
                ' The second starter runs only if the first fails. The step fails only when both
                ' fail and the service does not exist.
                If startsqlservices() = False AndAlso start_sqlservices() = False Then
                    If checkSQLServiceExists() = False Then
                        WriteLogServer("Failure in starting SQL Service")
                        Return False
                    End If
                End If
                ' update registry status 4 for installation success
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 4)
                ' Step 4 is written before dbAttach, so a failed attach resumes at case "4" and
                ' retries only the attach.
                If dbAttach() = False Then
                    XtraMessageBox.Show(String.Format(My.Resources.M6, vbNewLine), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
            'update regutry for update step 5
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 5)
            Me.Invoke(showDispaly, "INSTALL", False, 0, 0, "")
            WriteLogServer("SQL installed successfully")
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            WriteLogServer("SQL installation failed")
            Return False
        End Try
    End Function
#End Region

#Region "FileStram Update Script"
    ''' <summary>
    ''' Upgrades the schema in the order the later scripts need. It upper-cases table names and
    ''' drops old procedures and functions from CreateScript, enables instance filestream and works
    ''' out the filestream folder. It then runs the embedded main, function, procedure and login
    ''' scripts with DVSB replaced by DBName. All batches go through an SMO ServerConnection over a
    ''' freshly opened conn. It ends by updating the user XML and recording step 6.
    ''' </summary>
    Public Function UpdateScript() As Boolean
        Dim sqlCmd As SqlCommand
        Dim sql As String
        Dim reader As StreamReader
        Dim smoServer As Server
        Dim FileStramLocation As String
        Dim dbVersion As String
        Try
            dbVersion = "5.0.0930"
            Me.Invoke(showDispaly, "UPDATESCRIPT", True, 0, 0, "")
            'close the vb connection, if open 
            Try
                ' An open shared connection is closed and disposed before OpenConn, so the SMO
                ' wrapper below gets the connection OpenConn sets up.
                If conn IsNot Nothing Then
                    WriteLogServer(CStr(conn.State))
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                        conn.Dispose()
                        conn = Nothing
                    End If
                End If
            Catch ex As Exception
                WriteLogServer("Error in Dispose connection")
            End Try
            'OpenConn sql conncetion
            If OpenConn() = False Then
                WriteLogServer("UpdateScript: Failed to open connection")
                Return False
            End If
            ' SMO's ExecuteNonQuery splits scripts on GO separators, which plain SqlCommand would
            ' not.
            smoServer = New Server(New ServerConnection(CType(conn, SqlConnection)))

            Try
                ' Convert all the table to Uppercase and remove the lock 
                sql = CreateScript(ObjType.RenameTable)
                ' An empty string from CreateScript counts as failure for each of the three
                ' generated scripts.
                If sql = "" Then
                    WriteLogServer("DBUppercase failed")
                    WriteLogServer("Update script failed")
                    Return False
                Else
                    WriteLogServer("Start executing Database script for Uppercase")
                    smoServer.ConnectionContext.ExecuteNonQuery(sql)
                    WriteLogServer("Database script executed successfully for Uppercase")
                End If

                ' Drop Procedure
                sql = CreateScript(ObjType.DropProcedure)
                If sql = "" Then
                    WriteLogServer("Drop Procedures failed")
                    WriteLogServer("Update script failed")
                    Return False
                Else
                    smoServer.ConnectionContext.ExecuteNonQuery(sql)
                    WriteLogServer("Procedures dropped successfully")
                End If

                ' Drop function
                sql = CreateScript(ObjType.DropFunction)
                If sql = "" Then
                    WriteLogServer("Drop Functions failed")
                    WriteLogServer("Update script failed")
                    Return False
                Else
                    smoServer.ConnectionContext.ExecuteNonQuery(sql)
                    WriteLogServer("Functions dropped successfully")
                End If
            Catch ex As Exception
                WriteLogServer("Error in executing Database script for Uppercase" & vbCr & ex.ToString)
                WriteLogServer("Update script failed")
                Return False
            End Try

            Try
                ' Enable filestream at instance level
                cmd = New SqlClient.SqlCommand
                ' Errors here are only logged, and the upgrade goes on.
                cmd.CommandText = "EXEC sp_configure filestream_access_level, 1 RECONFIGURE"
                cmd.Connection = conn
                cmd.ExecuteNonQuery()
                cmd.Dispose()
            Catch ex As Exception
                WriteLogServer("Error while configuring filestream at instance level")
            End Try

            Try
                ' Get the existing database filestream place physical to rename properly 
                sqlCmd = New SqlClient.SqlCommand
                ' sysdatabases.FILENAME is the primary data file path, and the filestream folder
                ' is derived from it.
                sqlCmd.CommandText = "SELECT FILENAME FROM MASTER..SYSDATABASES WHERE NAME=@NAME"
                sqlCmd.Parameters.AddWithValue("@NAME", DBName)
                sqlCmd.Connection = conn
                FileStramLocation = sqlCmd.ExecuteScalar
                'Update reg for filestram location (the server may answer with "/" as separator, as on Linux)
                If blnInstallDBbyUs = False Then
                    ' For an existing server the folder sits beside the data file:
                    ' "D:\Data\DB.mdf" gives "D:\Data\DVFStream". Either separator is accepted.
                    FileStramLocation = FileStramLocation.Substring(0, FileStramLocation.LastIndexOfAny("\/".ToCharArray)) & "\DVFStream"
                Else
                    ' For a tool-installed server it goes one level higher: "C:\Inst\DATA\DB.mdf"
                    ' gives "C:\Inst\DVFStream".
                    FileStramLocation = FileStramLocation.Substring(0, FileStramLocation.LastIndexOfAny("\/".ToCharArray))  'to remove database filename
                    FileStramLocation = FileStramLocation.Substring(0, FileStramLocation.LastIndexOfAny("\/".ToCharArray)) & "\DVFStream"
                End If
                ' The derived folder is saved in the registry value UpdaterDBLocation as well as
                ' used in the script below.
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdaterDBLocation", FileStramLocation)
            Catch ex As Exception
                WriteLogServer("Error while configuring filestream at instance level")
                Return False
            End Try

            WriteLogServer("Start reading Database script v" & dbVersion)

            Try
                ' Loads the script embedded beside mainMod, using the system default encoding
                ' unless a byte-order mark says otherwise. Then only whole-word DVSB is replaced
                ' with DBName, and the fixed placeholder folder path becomes FileStramLocation.
                reader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "SQL" & dbVersion & ".sql"), System.Text.Encoding.Default, True)
                sql = reader.ReadToEnd()

                reader.Close()

                'Rest of the line is replacement in current DV database name
                sql = System.Text.RegularExpressions.Regex.Replace(sql, "\bDVSB\b", DBName)
                ' Correct the FILENAME string with Fixed value DVFSTREAM foldername
                sql = sql.Replace("C:\XXX Data\DVFStream", FileStramLocation)
            Catch ex As Exception
                WriteLogServer("Error in reading Database script v" & dbVersion & vbNewLine & ex.ToString)
                WriteLogServer("Update script failed")
                Return False
            End Try

            WriteLogServer("Database script read successfully")

            Try
                WriteLogServer("Start executing Database script v" & dbVersion)
                ' The main script runs as one call; any failure returns False, leaving UpdateStep
                ' unchanged for a rerun.
                smoServer.ConnectionContext.ExecuteNonQuery(sql)
                WriteLogServer("Database script executed successfully")
            Catch ex As Exception
                WriteLogServer("Error in executing Database script v" & dbVersion & vbNewLine & ex.ToString)
                WriteLogServer("Update script failed")
                Return False
            End Try

            Try
                WriteLogServer("Functions creation started")
                ' Functions, then procedures, then the login script, each with whole-word DVSB
                ' replaced by DBName. The login script also has its password placeholder replaced
                ' with saPwd. A failure in any of the three returns False.
                reader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "DVSBFUN" & dbVersion & ".sql"))
                sql = reader.ReadToEnd()

                reader.Close()
                reader.Dispose()

                'Rest of the line is replacement in current DV database name
                sql = System.Text.RegularExpressions.Regex.Replace(sql, "\bDVSB\b", DBName)

                smoServer.ConnectionContext.ExecuteNonQuery(sql)
                WriteLogServer("Functions created successfully")
                WriteLogServer("Procedures creation started")
                reader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "DVSBPROC" & dbVersion & ".sql"))
                sql = reader.ReadToEnd()

                reader.Close()
                reader.Dispose()

                'Rest of the line is replacement in current DV database name
                sql = System.Text.RegularExpressions.Regex.Replace(sql, "\bDVSB\b", DBName)

                smoServer.ConnectionContext.ExecuteNonQuery(sql)
                WriteLogServer("Procedures created successfully")
                WriteLogServer("Melranex login creation started")
                reader = New StreamReader(Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(mainMod), "CREATEMELRANEXLOGIN.sql"))
                sql = reader.ReadToEnd()

                reader.Close()
                reader.Dispose()

                'Rest of the line is replacement in current DV database name
                sql = System.Text.RegularExpressions.Regex.Replace(sql, "\bDVSB\b", DBName)
                sql = sql.Replace("<DEFAULT_LOGIN_PASSWORD_PLACEHOLDER>", saPwd)
                smoServer.ConnectionContext.ExecuteNonQuery(sql)
                WriteLogServer("Melranex login created successfully")
            Catch ex As Exception
                WriteLogServer("Error in dropping Procedures/Functions" & vbCr & ex.ToString)
                Return False
            End Try

            ' Update XML path
            If UpdateUserXML(dbVersion) = False Then
                WriteLogServer("User XML Update failed")
                ShowUpdateLog()
            End If

            'update regutry for update step 6
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("UpdateStep", 6)

            Me.Invoke(showDispaly, "UPDATESCRIPT", False, 0, 0, "")

            WriteLogServer("Update script ran successfully")
            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            WriteLogServer("Update script failed")
            Return False
        End Try
    End Function

#End Region

#Region "Start/Stop SQL Service"

    ''' <summary>
    ''' Stops the instance service if it is running and uses WMI Win32_Service.Change to set its
    ''' logon to LocalSystem, then allow desktop interaction, then starts it again. Any error
    ''' returns False, so SQLinstallation can fall back to start_sqlservices.
    ''' </summary>
    Private Function startsqlservices() As Boolean
        Try
            Dim sSmo As ManagementObject
            docsSQL = New ServiceController("MSSQL$MELRANEX")

            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Running Then
                docsSQL.Stop()
                docsSQL.WaitForStatus(ServiceControllerStatus.Stopped)
            End If

            Dim objPath As String = String.Format("Win32_Service.Name='{0}'", "MSSQL$MELRANEX")
            sSmo = New ManagementObject(New ManagementPath(objPath))
            ' Change takes positional arguments, and Nothing leaves a setting unchanged. The
            ' seventh and eighth set the account and its empty password.
            sSmo.InvokeMethod("Change", New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "LocalSystem", "", Nothing, Nothing, Nothing, Nothing})

            ' The second call uses the named parameter object, so only DesktopInteract changes.
            Dim inPar As ManagementBaseObject = sSmo.GetMethodParameters("Change")
            inPar("DesktopInteract") = True

            sSmo.InvokeMethod("Change", inPar, Nothing)

            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                docsSQL.Start()
                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
            End If
            docsSQL.Dispose()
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
    ''' Plain start: starts the service only when it is stopped and waits for Running, without
    ''' changing its account.
    ''' </summary>
    Public Function start_sqlservices() As Boolean

        Try
            docsSQL = New ServiceController("MSSQL$MELRANEX")
            docsSQL.Refresh()
            If docsSQL.Status = ServiceControllerStatus.Stopped Then
                docsSQL.Start()
                docsSQL.WaitForStatus(ServiceControllerStatus.Running)
            End If
            docsSQL.Dispose()
            Return True
        Catch ex As Exception
            WriteLogServer("Error while strating sql Service")
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Walks the folders under dirName to line them up with FOLDERSTRUCTURE. Empty folders are
    ''' deleted where possible, and any remaining folder without a row is added through NewFolder
    ''' under its parent, then walked recursively. Meeting the WF subfolder returns True at once and
    ''' ends the walk at that level. Otherwise the result is False, which the transfer only logs.
    ''' </summary>
    Public Function CalFolder(ByVal dirName As String) As Boolean
        Dim dr As DataSet
        Dim subdirs() As String
        Dim UpperDir, lowerDir As String
        Try
            ' A trailing separator is ensured so the WF comparison and the parent-name logic below
            ' see one form: "D:\Docs" becomes "D:\Docs\".
            If dirName.EndsWith(Path.DirectorySeparatorChar) = False Then
                dirName = dirName & Path.DirectorySeparatorChar
            End If

            subdirs = Directory.GetDirectories(dirName)

            For Each folder As String In subdirs
                If folder = dirName & "WF" Then
                    Return True
                ElseIf Directory.Exists(folder) Then
                    Dim folderInfo As DirectoryInfo = New DirectoryInfo(folder)
                    Dim size As Long = DirSize(folderInfo)
                    ' Size 0 counts every nested file. Because DirSize returns 0 after an error,
                    ' an unreadable folder also takes this branch.
                    If size = 0 Then
                        folderInfo.Attributes = FileAttributes.Normal
                        ' A folder that could not be removed is registered and walked like a
                        ' non-empty one.
                        If DeleteFolder(folder) = False Then
                            UpperDir = Path.GetFileName(folder)
                            ' A cmdExecuteScalar result of "-1" is taken to mean there is no row
                            ' for this folder ID.
                            If cmdExecuteScalar("SELECT FOLDERID FROM FOLDERSTRUCTURE WHERE FOLDERID='" & UpperDir.Replace("'", "''") & "'", False) = "-1" Then
                                If dirName.EndsWith(Path.DirectorySeparatorChar) = True Then
                                    ' dirName always ends with the separator here, so it is cut
                                    ' before taking the last segment: "D:\Docs\A\" gives the
                                    ' parent name "A".
                                    lowerDir = Path.GetFileName(dirName.Substring(0, dirName.Length - 1))
                                Else
                                    lowerDir = Path.GetFileName(dirName)
                                End If
                                ' This branch finds the parent row by FOLDERHEADER, while the
                                ' non-empty branch below uses FOLDERID.
                                dr = cmdDataset("SELECT * FROM FOLDERSTRUCTURE WHERE FOLDERHEADER='" & lowerDir.Replace("'", "''") & "'")
                                NewFolder(dr, UpperDir)
                            End If
                            CalFolder(folder)
                        End If
                        folderInfo = Nothing
                    Else
                        UpperDir = Path.GetFileName(folder)
                        If cmdExecuteScalar("SELECT FOLDERID FROM FOLDERSTRUCTURE WHERE FOLDERID='" & UpperDir.Replace("'", "''") & "'", False) = "-1" Then
                            If dirName.EndsWith(Path.DirectorySeparatorChar) = True Then
                                lowerDir = Path.GetFileName(dirName.Substring(0, dirName.Length - 1))
                            Else
                                lowerDir = Path.GetFileName(dirName)
                            End If
                            ' Folders directly under the Docs root get no row here, because their
                            ' parent is the root itself rather than a FOLDERSTRUCTURE entry.
                            If lowerDir.ToString.ToUpper(cl) <> "DOCS" Then
                                dr = cmdDataset(String.Format("SELECT * FROM FOLDERSTRUCTURE WHERE FOLDERID='{0}'", lowerDir.Replace("'", "''")))
                                NewFolder(dr, UpperDir)
                            End If
                        End If
                        CalFolder(folder)
                    End If
                End If
            Next
        Catch ex As Exception
            WriteLogServer("Error in CalFolder " & vbCr & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Inserts one FOLDERSTRUCTURE row for folder ID fid. With a parent dataset, the row copies the
    ''' parent's dates, owner, security, profile, audit and PROFID, uses the parent's FOLDERID as
    ''' FOLDERHEADER, and the parent is flagged HASCHILD=1. With Nothing, a top-level row is built
    ''' from fixed default IDs and the current time. Errors, including a parent dataset with no
    ''' rows, are only logged.
    ''' </summary>
    Public Function NewFolder(ByVal ds As DataSet, ByVal fid As String)
        Try
            If ds IsNot Nothing Then
                cmdExecuteNonQuery("INSERT INTO FOLDERSTRUCTURE (FOLDERID,FOLDERHEADER,FOLDERNAME,FOLDERCREATEDATE,FOLDERMODIFIEDDATE,FOLDERACCESSEDDATE,FOLDERDESC,OWNERID,FOLDERDELETEFLAG,SELFDELETEFLAG,SECURITYID,PROFILEID,AUDITID,ICONID,AUDITINHERIT,PROFID,HASCHILD)" & _
                         "VALUES('" & fid.Replace("'", "''") & "','" & ds.Tables(0).Rows(0)("FOLDERID") & "','" & fid.Replace("'", "''") & "','" & ds.Tables(0).Rows(0)("FOLDERCREATEDATE") & "','" & ds.Tables(0).Rows(0)("FOLDERMODIFIEDDATE") & "','" & ds.Tables(0).Rows(0)("FOLDERACCESSEDDATE") & "','','" & ds.Tables(0).Rows(0)("OWNERID") & "','N','N','" & ds.Tables(0).Rows(0)("SECURITYID") & "','" & ds.Tables(0).Rows(0)("PROFILEID") & "','" & ds.Tables(0).Rows(0)("AUDITID") & "'," & 1 & "," & IIf(CBool(ds.Tables(0).Rows(0)("AUDITINHERIT")) = True, 1, 0) & ",'" & ds.Tables(0).Rows(0)("PROFID") & "',1)", Nothing, Nothing, Nothing, Nothing)
                cmdExecuteNonQuery("UPDATE FOLDERSTRUCTURE SET HASCHILD=1 WHERE FOLDERID='" & ds.Tables(0).Rows(0)("FOLDERID") & "'", Nothing, Nothing, Nothing, Nothing)
            Else
                cmdExecuteNonQuery("INSERT INTO FOLDERSTRUCTURE (FOLDERID,FOLDERHEADER,FOLDERNAME,FOLDERCREATEDATE,FOLDERMODIFIEDDATE,FOLDERACCESSEDDATE,FOLDERDESC,OWNERID,FOLDERDELETEFLAG,SELFDELETEFLAG,SECURITYID,PROFILEID,AUDITID,ICONID,AUDITINHERIT,PROFID)" & _
                         "VALUES('" & fid.Replace("'", "''") & "','','" & fid.Replace("'", "''") & "','" & Now & "','" & Now & "','" & Now & "','','UR0001','N','N','SE00000001','PF00000001','AT00000001'," & 1 & "," & 1 & ",'PF0001')", Nothing, Nothing, Nothing, Nothing)
            End If
        Catch ex As Exception
            WriteLogServer("Error in NewFolder " & vbCr & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Sums file lengths under d recursively. If any call fails, it logs the error and returns the
    ''' default Long 0, so that whole subtree counts as 0 in its parent's total.
    ''' </summary>
    Public Shared Function DirSize(ByVal d As DirectoryInfo) As Long
        Try
            Dim Size As Long = 0
            ' Add file sizes.
            Dim fis() As FileInfo = d.GetFiles()
            For Each fi As FileInfo In fis
                Size += fi.Length
            Next
            ' Add subdirectory sizes.
            Dim dis() As DirectoryInfo = d.GetDirectories()
            For Each di As DirectoryInfo In dis
                Size += DirSize(di)
            Next
            Return Size
        Catch ex As Exception
            WriteLogServer("Error in DirSize " & vbCr & ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Deletes dirName depth-first: child folders first, then dirName itself with the non-recursive
    ''' Directory.Delete, which throws, and so returns False, if anything is left inside. The
    ''' children's results are not checked; a child that stays behind makes the parent delete fail.
    ''' </summary>
    Public Function DeleteFolder(ByVal dirName As String) As Boolean
        Try
            If dirName.EndsWith(Path.DirectorySeparatorChar) = False Then
                dirName = dirName & Path.DirectorySeparatorChar
            End If
            Dim subdirs() As String
            subdirs = Directory.GetDirectories(dirName)
            For Each subdir As String In subdirs
                If Directory.Exists(subdir) Then
                    DeleteFolder(subdir)
                End If
            Next
            Dim folderInfo As DirectoryInfo = New DirectoryInfo(dirName)
            ' Clears attributes such as ReadOnly before the delete.
            folderInfo.Attributes = FileAttributes.Normal
            Directory.Delete(dirName)
            folderInfo = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Before a fully successful transfer, the dialog closes with Cancel. After success it first
    ''' lists any files recorded in DS.Tables(0) through frmFileNotTransferred, then closes with OK.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If blnUpdaterStatus = False Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Try
            End If
            If DS.Tables.Count > 0 AndAlso DS.Tables(0).Rows.Count > 0 Then
                '***Show Error grid if file transfer to FS is fail
                Dim frmF As New frmFileNotTransferred(DS.Tables(0))
                If frmF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    'No action perform just close window.
                End If
                frmF.Dispose()
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the WMI operating system name contains "Windows Server 2003", so the
    ''' result depends on that name alone. Any error, including no OS object being returned, gives
    ''' the default False.
    ''' </summary>
    Public Function chkWin2003Domain() As Boolean
        Dim OSname As String
        Try
            Dim ObjOS As New ManagementObjectSearcher("SELECT * FROM Win32_OperatingSystem")
            Dim DomainCheck As New ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem")
            Dim ObjItem As ManagementObject
            Dim DomainCheckValue As String
            For Each ObjItem In ObjOS.Get
                OSname = ObjItem("name").ToString
            Next

            For Each ObjItem In DomainCheck.Get
                DomainCheckValue = ObjItem("DomainRole").ToString
            Next

            If OSname.Contains("Windows Server 2003") Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs the bundled OS update for Server 2003 or XP hidden, with no restart, and waits for it
    ''' to exit. It does this only when OS_type is 32, so other values skip it.
    ''' </summary>
    Public Sub powershell_installation_WIN2003(ByVal os As String)
        Dim cmd As String
        Try
            If OS_type = 32 Then
                If os = "SERVER" Then
                    cmd = """" & Application.StartupPath & "\WindowsServer2003-KB926139-v2-x86-ENU.exe"" /q /norestart"
                    Shell(cmd, AppWinStyle.Hide, True)
                ElseIf os = "XP" Then
                    cmd = """" & Application.StartupPath & "\WindowsXP-KB926139-v2-x86-ENU.exe"" /q /norestart"
                    Shell(cmd, AppWinStyle.Hide, True)

                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


End Class
