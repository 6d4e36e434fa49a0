' Handles the server form's user-list disconnect action, exports per-folder document profile data
' to XML, downloads stored file content from the database, and drives the tray icon's menu and
' double-click. Disconnecting a user first kills that machine's SQL sessions on the current
' database and then clears the user's LOGIN flag. The export builds one DataSet per distinct
' FHEADERID, fills it from one GETALL call per document, and writes it as Profile.xml, moving any
' existing Profile.xml aside through RenameExistingFile. DownloadFile opens a new target file and
' passes it to ReadFromFileStream, which reads the content in one call or in chunks and always
' disposes the stream. The tray handlers use the notify icon's text to decide which menu items are
' shown.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports System.DirectoryServices.AccountManagement
Imports System.ServiceProcess
Imports System.Management
Imports DVCommon

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

#Region "User Menu Icon"

    ''' <summary>
    ''' The user ID comes from grid column index 5 and the machine name from index 1 of the focused
    ''' row, so changing the grid's column order changes what is read here.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim strUserName As String
        Dim strMachine As String
        Dim strServerMachine As String
        Try
            strUserName = gvUserList.GetRowCellValue(gvUserList.FocusedRowHandle, gvUserList.Columns(5))
            strMachine = gvUserList.GetRowCellValue(gvUserList.FocusedRowHandle, gvUserList.Columns(1))
            strServerMachine = My.Computer.Name.ToString
            ' The scalar is compared as the string "1"; when USERMASTER marks the user as logged
            ' in, answering No to the prompt leaves the sessions and the flag untouched.
            If objDB.cmdExecuteScalar("SELECT LOGIN FROM USERMASTER WHERE USERID='" & Replace(strUserName, "'", "''") & "'", False) = "1" Then
                If XtraMessageBox.Show(Message("UL6"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return
            End If

            ' The comparison ignores case, so the server's own machine is never disconnected and
            ' only an information message is shown.
            If String.Compare(strServerMachine, strMachine, True) = 0 Then
                XtraMessageBox.Show(Message("GU31"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Builds one batch of "KILL n; " statements, one for each SPID in sys.sysprocesses
                ' on database DBName whose HOSTNAME equals the user's machine, then runs it. Every
                ' session from that host on this database is ended, not only this user's.
                ' Apostrophes in the names are doubled so they stay inside the SQL literals.
                objDB.cmdExecuteNonQuery("DECLARE @SQL VARCHAR(8000) SELECT @SQL=COALESCE(@SQL,'')+'KILL '+CAST(SPID AS VARCHAR(10))+ '; ' FROM SYS.SYSPROCESSES WHERE DBID=DB_ID('" & Replace(DBName, "'", "''") & "') AND HOSTNAME='" & Replace(strMachine, "'", "''") & "' EXEC(@SQL)  ", Nothing, Nothing, Nothing, Nothing)

                ' The LOGIN flag is cleared only after the sessions are killed, so the user row
                ' never shows logged out while its connections still exist.
                objDB.cmdExecuteNonQuery("UPDATE USERMASTER SET LOGIN='0' WHERE USERID='" & Replace(strUserName, "'", "''") & "'", Nothing, Nothing, Nothing, Nothing)

                ' Removes the row from the grid view only; the list is not queried again, and the
                ' Delete button is enabled only while rows remain.
                gvUserList.DeleteRow(gvUserList.FocusedRowHandle)
                If gvUserList.RowCount > 0 Then
                    btnDelete.Enabled = True
                Else
                    btnDelete.Enabled = False
                End If

            End If
        Catch ex As Exception
            ' Failures are written to the server log, and the full exception is shown only when
            ' Show_Error is set.
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub gvUserList_FocusedRowChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvUserList.FocusedRowChanged
        Try

            ' Delete is disabled when the focused row's LOGINFROM equals the resource string
            ' frmServer_gvUserList_Caption1, and enabled for every other value.
            If gvUserList.GetRowCellValue(e.FocusedRowHandle, "LOGINFROM") = My.Resources.frmServer_gvUserList_Caption1 Then
                btnDelete.Enabled = False
            Else
                btnDelete.Enabled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 2 function Using for export data table schema and rename existing file
    ''' </summary>
    Private Function CreateExportTable(ByVal tbtype As tbType) As DataTable
        ' Returns an empty table that has only a schema. Key columns are set to
        ' MappingType.Hidden, so WriteXml leaves them out of Profile.xml while they still link
        ' rows through the DataSet relations. A tbType value outside the three cases falls
        ' through, and the function returns Nothing.
        Select Case tbtype
            Case tbType.File
                Dim FileTbl As DataTable
                FileTbl = New DataTable("FILE")
                FileTbl.Columns.Add("FFID")
                FileTbl.Columns.Add("FNAME")
                FileTbl.Columns.Add("FDESC")
                FileTbl.Columns.Add("FNOTES")
                Dim i As Int16
                ' Only FFID is hidden in FILE; PROFILE and PROPERTY also hide PROFILEID, so the
                ' written XML keeps only the name, description, notes and property columns.
                For i = 0 To FileTbl.Columns.Count - 1
                    If FileTbl.Columns(i).ColumnName = "FFID" Then
                        FileTbl.Columns(i).ColumnMapping = MappingType.Hidden
                    End If
                Next
                Return FileTbl
            Case tbType.Profile
                Dim ProfileTbl As DataTable
                ProfileTbl = New DataTable("PROFILE")
                ProfileTbl.Columns.Add("PROFILEID")
                ProfileTbl.Columns.Add("PROFILENAME")
                ProfileTbl.Columns.Add("FFID")
                Dim i As Int16
                For i = 0 To ProfileTbl.Columns.Count - 1
                    If ProfileTbl.Columns(i).ColumnName = "PROFILEID" Or ProfileTbl.Columns(i).ColumnName = "FFID" Then
                        ProfileTbl.Columns(i).ColumnMapping = MappingType.Hidden
                    End If
                Next
                Return ProfileTbl
            Case tbType.ProfileProperty
                Dim PropertyTbl As DataTable
                PropertyTbl = New DataTable("PROPERTY")
                PropertyTbl.Columns.Add("PROPERTYNAME")
                PropertyTbl.Columns.Add("PROPERTYVALUE")
                PropertyTbl.Columns.Add("PROFILEID")
                PropertyTbl.Columns.Add("FFID")
                Dim i As Int16
                For i = 0 To PropertyTbl.Columns.Count - 1
                    If PropertyTbl.Columns(i).ColumnName = "PROFILEID" Or PropertyTbl.Columns(i).ColumnName = "FFID" Then
                        PropertyTbl.Columns(i).ColumnMapping = MappingType.Hidden
                    End If
                Next
                Return PropertyTbl
        End Select
    End Function

    ''' <summary>
    ''' Example with a.xml, Old_a.xml and Old_Old_a.xml all present: the deepest call moves
    ''' Old_Old_a.xml to Old_Old_Old_a.xml, then Old_a.xml becomes Old_Old_a.xml, and finally a.xml
    ''' becomes Old_a.xml. Errors are only logged, so the caller cannot tell whether the move
    ''' happened.
    ''' </summary>
    Private Sub RenameExistingFile(ByVal strPath As String)
        Try
            Dim filePath As String
            ' When an Old_ file already exists, the call recurses on that file so it gains another
            ' Old_ prefix. strPath itself is then moved to the freed Old_ name.
            filePath = Path.GetDirectoryName(strPath) & "\" & "Old_" & Path.GetFileName(strPath)
            If File.Exists(filePath) Then
                RenameExistingFile(filePath)
            End If
            File.Move(strPath, Path.GetDirectoryName(strPath) & "\" & "Old_" & Path.GetFileName(strPath))
            ' Pumps pending UI messages between file moves so the form keeps repainting during
            ' long export runs.
            Application.DoEvents()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If ModMain.show_error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Export Document
    ''' </summary>
    Private Sub ExportDocumentInfo(ByVal dtDoc As DataTable)
        ' The outer Try/Finally makes sure optimizeMemory runs even when the inner handler has
        ' already logged a failure.
        Try
            Dim dtResult As DataTable
            Dim dtrow As DataRow
            Dim dbInfo As DataSet
            Dim dsList As ArrayList
            Dim i As Int32
            Dim PfIDList As ArrayList
            Dim PATHList As ArrayList
            Try
                Dim Dtitems As New ArrayList
                Dim Dtvalues As New ArrayList
                ' dsList, PfIDList and PATHList share one index: entry k holds a header's DataSet,
                ' its FHEADERID, and the PATH of the first row seen for that header.
                dsList = New ArrayList
                PfIDList = New ArrayList
                PATHList = New ArrayList
                Dim iddr As Integer
                ' The view is walked in ascending FLAG order, which decides which row of each
                ' header is seen first and so which PATH decides where that header's Profile.xml
                ' is written.
                dtDoc.DefaultView.Sort = "FLAG ASC" ' Add 2015-01-08 
                For i = 0 To dtDoc.Rows.Count - 1
                    ' Rows with an empty FHEADERID are skipped, as are .LNK files; the check
                    ' ignores case by upper-casing with the cl_En culture.
                    If dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString = "" Then Continue For
                    If dtDoc.DefaultView.Item(i).Row("FNAME").ToString.ToUpper(cl_En).EndsWith(".LNK") Then Continue For
                    ' This branch and the new-header branch further down build the same DataSet;
                    ' the Count check only covers the first header, when the lookup list is still
                    ' empty.
                    If dsList.Count = 0 Then
                        dbInfo = New DataSet(dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString)
                        dbInfo.Tables.Add(CreateExportTable(tbType.File))
                        dbInfo.Tables.Add(CreateExportTable(tbType.Profile))
                        dbInfo.Tables.Add(CreateExportTable(tbType.ProfileProperty))
                        Dim parentColumns(1) As DataColumn
                        Dim childColumns(1) As DataColumn
                        parentColumns(0) = dbInfo.Tables("PROFILE").Columns("FFID")
                        parentColumns(1) = dbInfo.Tables("PROFILE").Columns("PROFILEID")
                        childColumns(0) = dbInfo.Tables("PROPERTY").Columns("FFID")
                        childColumns(1) = dbInfo.Tables("PROPERTY").Columns("PROFILEID")
                        ' With createConstraints True, FILE.FFID gets a unique constraint and
                        ' PROFILE.FFID a foreign key. A duplicate FFID within one header throws on
                        ' Rows.Add, which ends the whole export before any XML is written.
                        Dim relFileprofile As New DataRelation("test1", dbInfo.Tables("FILE").Columns("FFID"), dbInfo.Tables("PROFILE").Columns("FFID"), True)
                        ' This overload also creates constraints, so each FFID/PROFILEID pair in
                        ' PROFILE must be unique, and each PROPERTY row must match an existing
                        ' pair.
                        Dim relProfileFeild As New DataRelation("test2", parentColumns, childColumns)
                        ' Nested relations make WriteXml place each PROPERTY element inside its
                        ' PROFILE and each PROFILE inside its FILE.
                        relFileprofile.Nested = True
                        relProfileFeild.Nested = True
                        dbInfo.Relations.Add(relFileprofile)
                        dbInfo.Relations.Add(relProfileFeild)
                        dsList.Add(dbInfo)
                        PfIDList.Add(dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString)
                        PATHList.Add(dtDoc.DefaultView.Item(i).Row("PATH").ToString)

                    Else
                        If PfIDList.Contains(dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString) Then
                            ' Reuses the DataSet already created for this header, so every
                            ' document sharing an FHEADERID ends up in the same Profile.xml.
                            dbInfo = dsList(PfIDList.IndexOf(dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString))
                        Else
                            dbInfo = New DataSet(dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString)

                            dbInfo.Tables.Add(CreateExportTable(tbType.File))
                            dbInfo.Tables.Add(CreateExportTable(tbType.Profile))
                            dbInfo.Tables.Add(CreateExportTable(tbType.ProfileProperty))

                            Dim parentColumns(1) As DataColumn
                            Dim childColumns(1) As DataColumn
                            parentColumns(0) = dbInfo.Tables("PROFILE").Columns("FFID")
                            parentColumns(1) = dbInfo.Tables("PROFILE").Columns("PROFILEID")
                            childColumns(0) = dbInfo.Tables("PROPERTY").Columns("FFID")
                            childColumns(1) = dbInfo.Tables("PROPERTY").Columns("PROFILEID")
                            Dim relFileprofile As New DataRelation("test1", dbInfo.Tables("FILE").Columns("FFID"), dbInfo.Tables("PROFILE").Columns("FFID"), True)
                            Dim relProfileFeild As New DataRelation("test2", parentColumns, childColumns)
                            relFileprofile.Nested = True
                            relProfileFeild.Nested = True
                            dbInfo.Relations.Add(relFileprofile)
                            dbInfo.Relations.Add(relProfileFeild)

                            dsList.Add(dbInfo)
                            PfIDList.Add(dtDoc.DefaultView.Item(i).Row("FHEADERID").ToString)
                            PATHList.Add(dtDoc.DefaultView.Item(i).Row("PATH").ToString)
                        End If
                    End If

                    ' The argument lists are reused for each row: GETALL gets INTID, the
                    ' document's FFID as FID, and the current strUserId as UID.
                    Dtitems.Clear()
                    Dtvalues.Clear()
                    Dtitems.Add("INTID")
                    Dtvalues.Add(3)
                    Dtitems.Add("FID")
                    Dtvalues.Add(dtDoc.DefaultView.Item(i).Row("FFID").ToString)
                    Dtitems.Add("UID")
                    Dtvalues.Add(strUserId)
                    dtResult = objDB.storeProcedureDataTable("GETALL", Dtitems, Dtvalues, Nothing)

                    ' The FILE row must be added before the PROFILE row with the same FFID, or the
                    ' foreign key from relFileprofile rejects it.
                    dtrow = dbInfo.Tables("FILE").NewRow
                    dtrow("FFID") = dtDoc.DefaultView.Item(i).Row("FFID").ToString
                    dtrow("FNAME") = dtDoc.DefaultView.Item(i).Row("FNAME").ToString
                    dtrow("FDESC") = dtDoc.DefaultView.Item(i).Row("FDESC").ToString
                    dtrow("FNOTES") = dtDoc.DefaultView.Item(i).Row("FNOTES").ToString
                    dbInfo.Tables("FILE").Rows.Add(dtrow)

                    dtrow = dbInfo.Tables("PROFILE").NewRow
                    dtrow("FFID") = dtDoc.DefaultView.Item(i).Row("FFID").ToString
                    ' PROFILEID and PROFILENAME are read from the first result row only, so GETALL
                    ' must return at least one row for each exported document.
                    dtrow("PROFILEID") = dtResult.Rows(0)("PROFILEID")
                    dtrow("PROFILENAME") = dtResult.Rows(0)("PROFILENAME")
                    dbInfo.Tables("PROFILE").Rows.Add(dtrow)

                    ' Each result row becomes one PROPERTY row. Its PROFILEID must equal the one
                    ' stored in PROFILE for this FFID to satisfy the composite relation.
                    For iddr = 0 To dtResult.Rows.Count - 1
                        dtrow = dbInfo.Tables("PROPERTY").NewRow
                        dtrow("PROPERTYNAME") = dtResult.Rows(iddr)("PROPERTYNAME")
                        dtrow("PROPERTYVALUE") = dtResult.Rows(iddr)("PROPERTYVALUE").ToString
                        dtrow("PROFILEID") = dtResult.Rows(iddr)("PROFILEID")
                        dtrow("FFID") = dtDoc.DefaultView.Item(i).Row("FFID").ToString
                        dbInfo.Tables("PROPERTY").Rows.Add(dtrow)
                    Next

                Next

                ' Example: if header H1 is first seen with PATH C:\Docs\A\x.pdf, every H1 document
                ' is written to C:\Docs\A\Profile.xml, even those whose own PATH is in another
                ' folder.
                For i = 0 To dsList.Count - 1
                    If File.Exists(Path.GetDirectoryName(PATHList(i)) & "\" & "Profile.xml") Then
                        ' An existing Profile.xml is moved to an Old_ name first, so earlier
                        ' exports are kept rather than overwritten.
                        RenameExistingFile(Path.GetDirectoryName(PATHList(i)) & "\" & "Profile.xml")
                    End If
                    CType(dsList.Item(i), DataSet).WriteXml(Path.GetDirectoryName(PATHList(i)) & "\" & "Profile.xml")
                    Application.DoEvents()
                Next
            Catch ex As Exception
                WriteLogServer(ex.ToString)
                If ModMain.show_error Then MsgBox(ex.ToString)
            End Try

        Finally

            optimizeMemory()
        End Try
    End Sub
#End Region

#Region "Download File from DB"
    ''' <summary>
    ''' Download File from DB
    ''' </summary>
    ''' <param name="strFileNamePath">Location where you want to download file with (filename + extension)</param>
    ''' <param name="strFileID">File id of the file</param>
    ''' <returns>return true for success</returns>
    Public Function DownloadFile(ByVal strFileNamePath As String, ByVal strFileID As String) As Boolean
        ' blnRes starts as False, so an unrecognised file ID makes the function return False.
        Dim blnRes As Boolean
        Dim filestream As FileStream
        Try
            ' Creates the target folder when it is missing; an existing file name is replaced by
            ' the path chkFileExists returns.
            If Not Directory.Exists(Path.GetDirectoryName(strFileNamePath.ToString)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(strFileNamePath.ToString))
                Application.DoEvents()
            End If
            If File.Exists(strFileNamePath.ToString) Then
                strFileNamePath = chkFileExists(strFileNamePath)
            End If
            ' FileMode.CreateNew throws if the file exists; the handler below logs that and
            ' returns False.
            filestream = New System.IO.FileStream(strFileNamePath.ToString, FileMode.CreateNew, FileAccess.Write)

            ' The file ID prefix chooses the INIT code: "FL" with exactly 15 characters gives "1",
            ' any other "FL" ID gives "0", and "WF" gives "2". Any other prefix closes the new,
            ' empty file and returns False.
            If strFileID.StartsWith("FL") AndAlso strFileID.Length = 15 Then
                ' ReadFromFileStream disposes the stream in its Finally, so DownloadFile does not
                ' close it on these paths.
                blnRes = ReadFromFileStream(filestream, strFileID, "1")
            ElseIf strFileID.StartsWith("FL") Then
                blnRes = ReadFromFileStream(filestream, strFileID, "0")
            ElseIf strFileID.StartsWith("WF") Then
                blnRes = ReadFromFileStream(filestream, strFileID, "2")
            Else
                filestream.Close()
            End If
            Return blnRes
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If ModMain.show_error Then MsgBox(ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Read Binary data from FileStream
    ''' </summary>
    Public Function ReadFromFileStream(ByRef FileDownload As FileStream, ByVal strFileID As String, ByVal INIT As String) As Boolean
        ' Chunk size for reads of files over 100 MB: 1048576 bytes per stored-procedure call.
        Dim lng10MB As Long = 1048576 '1MB
        Dim lngTotalSize As Long
        Dim ds As New DataSet
        Dim Dtitems As New ArrayList
        Dim Dtvalues As New ArrayList
        Dim Dttype As New ArrayList
        Dim Dtleng As New ArrayList
        Dim Dtsqltype As New ArrayList
        Dim Dtsqlleng As New ArrayList
        Dim binData() As Byte

        Try

            ' A size of zero returns True without writing anything; the Finally still disposes the
            ' stream, leaving an empty file.
            lngTotalSize = objDB.cmdExecuteScalar("SELECT DBO.GET_FILESIZE('" & Replace(INIT, "'", "''") & "','" & Replace(strFileID, "'", "''") & "')", False)
            If lngTotalSize = 0 Then Return True
            ' Files up to 104857600 bytes are read in one call starting at offset 0 with the whole
            ' length.
            If lngTotalSize <= 104857600 Then '100MB
                Dtitems.Add("INIT")
                ' The single-read path adds 6 to INIT, for example "1" becomes "7"; the chunked
                ' path below passes INIT unchanged.
                Dtvalues.Add((CDbl(INIT) + 6).ToString) ' Add 2015-11-23
                Dttype.Add(1)
                Dtsqltype.Add(SqlDbType.Char)
                Dtsqlleng.Add(1)
                Dtitems.Add("FID")
                Dtvalues.Add(strFileID)
                Dttype.Add(1)
                Dtsqltype.Add(SqlDbType.VarChar)
                Dtsqlleng.Add(strFileID.Length)
                Dtitems.Add("FILEOFFSET")
                Dtvalues.Add(0)
                Dttype.Add(1)
                Dtsqltype.Add(SqlDbType.BigInt)
                Dtsqlleng.Add(1)
                Dtitems.Add("LENGTHOFDATA")
                Dtvalues.Add(lngTotalSize)
                Dttype.Add(1)
                Dtsqltype.Add(SqlDbType.Int)
                Dtsqlleng.Add(lngTotalSize)

                ' The five parallel lists describe one parameter per index (name, value, type
                ' flag, SQL type, size), so they must be appended in the same order. Dtleng is
                ' never filled and is only cleared.
                ds = objDB.storeProcedureDataset("READFROMFILESTREAM", Dtitems, Dtvalues, Nothing, Dttype, Dtsqltype, Dtsqlleng)
                ' The file bytes are taken from the first column of the first row of the first
                ' result table.
                binData = DirectCast(ds.Tables(0).Rows(0).Item(0), Byte())
                FileDownload.Write(binData, 0, binData.Length)
                FileDownload.Close()
                Dtitems.Clear()
                Dtvalues.Clear()
                Dttype.Clear()
                Dtleng.Clear()
                Dtsqltype.Clear()
                Dtsqlleng.Clear()

                ds.Clear()
            Else
                Dim fileOffset As Long
                ' Offsets start at 1. Example: for 150,000,000 bytes, offsets run 1, 1048577, … up
                ' to 149,946,369, which is 144 passes. Passes 1 to 143 read full 1048576-byte
                ' chunks, and the last pass reads the remainder.
                For fileOffset = 1 To lngTotalSize Step lng10MB
                    ' A chunk is full only when it ends at or before lngTotalSize. Otherwise the
                    ' else branch reads the remainder and closes the stream. The last pass always
                    ' takes the else branch, and Finally's Dispose also closes the stream.
                    If fileOffset + lng10MB <= lngTotalSize Then
                        Dtitems.Add("INIT")
                        Dtvalues.Add(INIT.ToString)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.Char)
                        Dtsqlleng.Add(1)
                        Dtitems.Add("FID")
                        Dtvalues.Add(strFileID)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.VarChar)
                        Dtsqlleng.Add(10)
                        Dtitems.Add("FILEOFFSET")
                        Dtvalues.Add(fileOffset)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.BigInt)
                        Dtsqlleng.Add(fileOffset)
                        Dtitems.Add("LENGTHOFDATA")
                        Dtvalues.Add(lng10MB)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.Int)
                        Dtsqlleng.Add(lng10MB)
                        ' Each full chunk is appended at the stream's current position, so chunks
                        ' must be requested in ascending offset order.
                        ds = objDB.storeProcedureDataset("READFROMFILESTREAM", Dtitems, Dtvalues, Nothing, Dttype, Dtsqltype, Dtsqlleng)
                        binData = DirectCast(ds.Tables(0).Rows(0).Item(0), Byte())
                        FileDownload.Write(binData, 0, binData.Length)
                        Dtitems.Clear()
                        Dtvalues.Clear()
                        Dttype.Clear()
                        Dtleng.Clear()
                        Dtsqltype.Clear()
                        Dtsqlleng.Clear()
                        ds.Clear()

                    Else
                        Dtitems.Add("INIT")
                        Dtvalues.Add(INIT.ToString)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.Char)
                        Dtsqlleng.Add(1)
                        Dtitems.Add("FID")
                        Dtvalues.Add(strFileID)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.VarChar)
                        Dtsqlleng.Add(10)
                        Dtitems.Add("FILEOFFSET")
                        Dtvalues.Add(fileOffset)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.BigInt)
                        Dtsqlleng.Add(0)
                        Dtitems.Add("LENGTHOFDATA")
                        ' Remainder length is total minus offset plus 1. In the 150,000,000-byte
                        ' example this is 150,000,000 − 149,946,369 + 1 = 53,632 bytes, and 143 ×
                        ' 1048576 + 53,632 adds back to the total.
                        Dtvalues.Add(lngTotalSize - fileOffset + 1)
                        Dttype.Add(1)
                        Dtsqltype.Add(SqlDbType.Int)
                        Dtsqlleng.Add(0)
                        ds = objDB.storeProcedureDataset("READFROMFILESTREAM", Dtitems, Dtvalues, Nothing, Dttype, Dtsqltype, Dtsqlleng)
                        binData = DirectCast(ds.Tables(0).Rows(0).Item(0), Byte())
                        FileDownload.Write(binData, 0, binData.Length)
                        ' The stream is closed inside the loop, but the following offset already
                        ' exceeds the total, so no further pass writes to it.
                        FileDownload.Close()
                        Dtitems.Clear()
                        Dtvalues.Clear()
                        Dttype.Clear()
                        Dtleng.Clear()
                        Dtsqltype.Clear()
                        Dtsqlleng.Clear()
                        ds.Clear()

                    End If
                Next fileOffset
            End If

            Return True
        Catch ex As UnauthorizedAccessException
            XtraMessageBox.Show(Message("A357"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            WriteLogServer(ex.ToString())
            If ModMain.show_error Then MsgBox(ex.ToString)
            Return False
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If ModMain.show_error Then MsgBox(ex.ToString)
            Return False
        Finally
            ' Runs on every exit path, including the zero-size return, so the caller's stream is
            ' always released.
            ds.Dispose()
            binData = Nothing
            FileDownload.Dispose()

        End Try
    End Function
#End Region

#Region "Notify Icon Menu"

    ''' <summary>
    ''' Which menu items appear depends on whether the icon text equals DVSB_ServerManager (Exit
    ''' enabled, Open shown) or DVSB_LogOff (Exit disabled, Open hidden, Start forced on). Both
    ''' refresh the service items before the popup opens.
    ''' </summary>
    Sub NotifyIconMenu()
        Try
            If dvpNotifyIcon.Text = My.Resources.DVSB_ServerManager Then
                btnExit.Enabled = True
                popOpen.Visibility = BarItemVisibility.Always
                popStartSer.Visibility = BarItemVisibility.Always
                popStopSer.Visibility = BarItemVisibility.Always
                popRestartSer.Visibility = BarItemVisibility.Always

                Call Refresh_Service()
            ElseIf dvpNotifyIcon.Text = My.Resources.DVSB_LogOff Then
                btnExit.Enabled = False
                popOpen.Visibility = BarItemVisibility.Never
                popStartSer.Visibility = BarItemVisibility.Always
                popStartSer.Enabled = True
                popStopSer.Visibility = BarItemVisibility.Always
                popRestartSer.Visibility = BarItemVisibility.Always

                Call Refresh_Service()
            End If
            ' The popup opens at the cursor even when the text matched neither resource, and then
            ' keeps whatever item states it had before.
            popGuardMenu.ShowPopup(Control.MousePosition)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try


    End Sub

    Private Sub dvpNotifyIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvpNotifyIcon.DoubleClick
        Try
            ' Connect mode 3 with the form hidden goes through login: a login form that still
            ' exists is brought forward; otherwise ServerLogin runs and strConnectMode is checked
            ' again to pick the tab layout and icon text.
            If strConnectMode = 3 And Not Me.Visible Then
                If Not objLogin.IsDisposed Then
                    objLogin.Visible = True
                    objLogin.Activate()
                Else
                    ServerLogin(True)
                    If strConnectMode = 3 Then
                        dvpNotifyIcon.Visible = True
                        RefreshIcon()
                        dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                        showtab_change(False, 3)
                        Me.Visible = True
                    Else
                        showtab_change(True, 1)
                        Me.Visible = True
                        showNotifyIcon()
                        RefreshIcon()
                        service_status()
                    End If

                End If
            Else
                ' In any other mode the form is restored. A hidden or minimised form also gets
                ' blnExit reset to False before it is shown, and optimizeMemory runs afterwards.
                If Not Me.Visible Or Me.WindowState = FormWindowState.Minimized Then
                    blnExit = False
                    Me.Visible = True
                    Me.WindowState = FormWindowState.Normal
                Else
                    Me.WindowState = FormWindowState.Normal
                    Me.Activate()
                End If
                Call optimizeMemory()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub dvpNotifyIcon_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dvpNotifyIcon.MouseUp
        Try
            ' Only a right-button release builds and shows the menu; the icon is refreshed after
            ' the menu call returns.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                NotifyIconMenu()
                RefreshIcon()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

#End Region


End Class
