Imports System.IO
Imports System.Reflection
Imports System.ServiceProcess
Imports System.Text
Imports WF_Email_Service

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The watch-folder service class started as mono-service starts it (OnStart: registry, connection),
''' its minute timer then stopped, and its scan GetDet run pass by pass against the SQL Server
''' stand-in with a watch folder on disk.
''' </summary>
Public Class WatchFolderTests
    Implements IClassFixture(Of SuiteDatabase), IDisposable

    Private ReadOnly db As SuiteDatabase
    Private ReadOnly service As WF_Email
    Private ReadOnly watch As String

    Public Sub New(ByVal fixture As SuiteDatabase)
        db = fixture
        For Each table As String In {"WATCHFOLDER", "WATCHFOLDERPROPERTY", "WATCHFILEFOLDERSTRUCTURE", "CONTAINER", "FILESETTING"}
            db.Exec("DELETE FROM " & table)
        Next
        db.Exec("DELETE FROM FOLDERSTRUCTURE WHERE FOLDERID LIKE 'FT%' OR FOLDERHEADER LIKE 'FT%'")
        watch = Path.Combine(Path.GetTempPath(), "watch_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(watch)

        service = New WF_Email
        GetType(ServiceBase).GetMethod("OnStart", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(service, New Object() {New String() {}})
        Dim thread As Threading.Thread = Field("WFThread")
        Assert.True(thread IsNot Nothing, "OnStart did not start: " & SuiteDatabase.ServerLog())
        thread.Join()
        ' The minute timer's first pass found no watch folder; later passes are run by the tests.
        CType(Field("WatchTimer"), Threading.Timer).Dispose()
        Threading.Thread.Sleep(500)
        Dim until As DateTime = Now.AddSeconds(30)
        Do Until CBool(Field("blnWatchFolder")) OrElse Now > until
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    Private Function Field(ByVal name As String) As Object
        Return GetType(WF_Email).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(service)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(watch, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>A global watch folder as 003's wizard stores it; returns its WFID.</summary>
    Private Function AddWatchFolder(ByVal name As String, ByVal keep As Boolean, ByVal deleteFromSource As Boolean, ByVal location As Object) As Integer
        db.Exec("INSERT INTO WATCHFOLDER (FOLDERNAME, FOLDERPATH, LOCAL_GLOBALWATCHFOLDER, INCLUDESUBFOL, KEEPORIGINALDATE, DELETEFROMSOURCE, CHECKMINUTES, DESCRIPTION, KEEPORIGINALOBJ, WF_DELETED_MARKED, LOCATION, IMPORTOWNER) " &
                "VALUES (@P0, @P1, 1, 1, 1, @P2, 0, 'Scanned mail', @P3, 0, @P4, 'T00001')", name, watch, deleteFromSource, keep, If(location, DBNull.Value))
        Return CInt(db.Scalar("SELECT MAX(WFID) FROM WATCHFOLDER"))
    End Function

    Private Function Imported() As DataTable
        Return db.Table("SELECT FFNAME, FOLDERPATH, PHYSICALPATH, PAGECOUNT, THUMBNAIL, DOCUMENT FROM WATCHFILEFOLDERSTRUCTURE WHERE FFTYPE='F' ORDER BY FOLDERPATH")
    End Function

    Private Shared Sub AssertPngThumbnail(ByVal thumbnail As Object)
        Assert.True(TypeOf thumbnail Is Byte(), "no thumbnail")
        Dim bytes As Byte() = CType(thumbnail, Byte())
        Assert.True(bytes.Length > 8)
        Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47}, bytes.Take(4).ToArray())
        ' The stored PNG ends with its IEND chunk's CRC, no byte after it.
        Assert.Equal(New Byte() {&HAE, &H42, &H60, &H82}, bytes.Skip(bytes.Length - 4).ToArray())
    End Sub

    Private Function AddPng(ByVal relative As String) As String
        Dim file As String = Path.Combine(watch, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using bmp As New Bitmap(400, 300)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Navy, 50, 50, 300, 200)
            End Using
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>A one-page PDF with a line of text.</summary>
    Private Function AddPdf(ByVal relative As String) As String
        Dim file As String = Path.Combine(watch, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim content As String = "BT /F1 24 Tf 40 300 Td (Invoice 1234) Tj ET"
        Dim objects As String() = {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 420 595] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
            "<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objects.Length - 1
            offsets.Add(pdf.Length)
            pdf.Append((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref As Integer = pdf.Length
        pdf.Append("xref" & vbLf & "0 " & (objects.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each offset As Integer In offsets
            pdf.Append(offset.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        pdf.Append("trailer" & vbLf & "<< /Size " & (objects.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        IO.File.WriteAllText(file, pdf.ToString(), Encoding.ASCII)
        Return file
    End Function

    <Fact>
    Public Sub WithoutLocationFilesGoToTheWatchAreaAndMoveToDVImported()
        Dim wfid As Integer = AddWatchFolder("Inbox", False, False, Nothing)
        Dim png As String = AddPng("top.png")
        Dim pdf As String = AddPdf(Path.Combine("sub", "scan.pdf"))
        Dim pdfBytes As Byte() = File.ReadAllBytes(pdf)
        service.GetDet()

        Dim rows As DataTable = Imported()
        Assert.True(rows.Rows.Count = 2, "imported " & rows.Rows.Count & ": " & SuiteDatabase.ServerLog())
        Assert.Equal("Inbox\sub\scan.pdf", rows.Rows(0)("FOLDERPATH"))
        Assert.Equal("C:\WF\Inbox\sub\scan.pdf", rows.Rows(0)("PHYSICALPATH"))
        Assert.Equal(1, CInt(rows.Rows(0)("PAGECOUNT")))
        Assert.Equal(pdfBytes, CType(rows.Rows(0)("DOCUMENT"), Byte()))
        AssertPngThumbnail(rows.Rows(0)("THUMBNAIL"))
        Assert.Equal("Inbox\top.png", rows.Rows(1)("FOLDERPATH"))
        AssertPngThumbnail(rows.Rows(1)("THUMBNAIL"))
        ' Sources moved below DV_Imported, the emptied sub-folder removed, the scan time stamped.
        Assert.True(File.Exists(Path.Combine(watch, "DV_Imported", "top.png")))
        Assert.True(File.Exists(Path.Combine(watch, "DV_Imported", "sub", "scan.pdf")))
        Assert.False(File.Exists(png))
        Assert.False(Directory.Exists(Path.Combine(watch, "sub")))
        Assert.IsType(Of DateTime)(db.Scalar("SELECT LASTMODIFYDATETIME FROM WATCHFOLDER WHERE WFID=" & wfid))

        ' The next pass leaves DV_Imported alone.
        service.GetDet()
        Assert.Equal(2, Imported().Rows.Count)
    End Sub

    <Fact>
    Public Sub DeleteFromSourceRecyclesTheImportedFile()
        ' The recycle bin of this test (freedesktop.org trash below XDG_DATA_HOME).
        Dim data As String = watch & "_data"
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        AddWatchFolder("Drop", False, True, Nothing)
        Dim png As String = AddPng("drop.png")
        service.GetDet()
        Assert.Equal(1, Imported().Rows.Count)
        Assert.False(File.Exists(png), "the source was not removed: " & SuiteDatabase.ServerLog())
        Assert.True(File.Exists(Path.Combine(data, "Trash", "files", "drop.png")))
        Directory.Delete(data, True)
        service.GetDet()
        Assert.Equal(1, Imported().Rows.Count)
    End Sub

    <Fact>
    Public Sub KeepOriginalImportsOnlyFilesNewerThanTheLastScan()
        AddWatchFolder("Keep", True, False, Nothing)
        Dim first As String = AddPng("first.png")
        service.GetDet()
        Assert.True(File.Exists(first))
        Assert.Equal(1, Imported().Rows.Count)
        service.GetDet()
        Assert.Equal(1, Imported().Rows.Count)
        Threading.Thread.Sleep(1100)
        AddPng("second.png")
        service.GetDet()
        Dim rows As DataTable = Imported()
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal("Keep\second.png", rows.Rows(1)("FOLDERPATH"))
        Assert.False(Directory.Exists(Path.Combine(watch, "DV_Imported")))
    End Sub

    <Fact>
    Public Sub WithLocationFilesBecomeDocumentsWithTheFoldersProperties()
        db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID, FOLDERHEADER, FOLDERNAME, OWNERID, SECURITYID, PROFILEID, AUDITID, AUDITINHERIT) VALUES ('FT00000001', 'FD00000000', 'Invoices', 'T00001', 'SE00000001', 'PT00000009', 'AT00000009', 1)")
        db.Exec("DELETE FROM PROFILETEMPLATE WHERE PROFTEMPID='PT00000009'")
        db.Exec("INSERT INTO PROFILETEMPLATE (PROFTEMPID, PROFILEID, DEFAULTPROFILE) VALUES ('PT00000009', 'PF0009', 1)")
        db.Exec("DELETE FROM PROFILEPROPERTIES WHERE PROFILEID='PF0009'")
        db.Exec("INSERT INTO PROFILEPROPERTIES (PROFILEID, PROPERTYID) VALUES ('PF0009', 'PP0091')")
        Dim wfid As Integer = AddWatchFolder("Scans", False, False, "FT00000001")
        db.Exec("INSERT INTO WATCHFOLDERPROPERTY (WFID, PROPERTYID, PROPERTYVALUE) VALUES (@P0, 'PP0091', 'Supplier A')", wfid)
        AddPdf("bill.pdf")
        AddPng(Path.Combine("2024", "photo.png"))
        service.GetDet()

        Dim docs As DataTable = db.Table("SELECT C.FILEID, C.FILENAME, C.FOLDERID, C.OCR_FLAG, C.AUDITID, C.PROFID, C.THUMBNAIL, F.FOLDERNAME, F.FOLDERHEADER FROM CONTAINER C JOIN FOLDERSTRUCTURE F ON F.FOLDERID = C.FOLDERID ORDER BY C.FILENAME")
        Assert.True(docs.Rows.Count = 2, "documents " & docs.Rows.Count & ": " & SuiteDatabase.ServerLog())
        Assert.Equal("bill.pdf", docs.Rows(0)("FILENAME"))
        Assert.Equal("FT00000001", docs.Rows(0)("FOLDERID"))
        Assert.Equal(3, CInt(docs.Rows(0)("OCR_FLAG")))
        Assert.Equal("AT00000009", docs.Rows(0)("AUDITID"))
        Assert.Equal("PF0009", docs.Rows(0)("PROFID"))
        AssertPngThumbnail(docs.Rows(0)("THUMBNAIL"))
        Assert.Equal("photo.png", docs.Rows(1)("FILENAME"))
        Assert.Equal("2024", docs.Rows(1)("FOLDERNAME"))
        Assert.Equal("FT00000001", docs.Rows(1)("FOLDERHEADER"))
        Assert.Equal(9, CInt(docs.Rows(1)("OCR_FLAG")))
        Assert.Equal("Supplier A", db.Scalar("SELECT PROPERTYVALUE FROM FILESETTING WHERE PROPERTYID='PP0091' AND FILEID='" & docs.Rows(0)("FILEID").ToString() & "'"))
        Assert.True(File.Exists(Path.Combine(watch, "DV_Imported", "2024", "photo.png")))
        Assert.False(Directory.Exists(Path.Combine(watch, "2024")))
    End Sub

    <Fact>
    Public Sub AFileInUseIsLeftForTheNextPass()
        AddWatchFolder("Busy", False, False, Nothing)
        Dim png As String = AddPng("busy.png")
        Using held As New FileStream(png, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            service.GetDet()
            Assert.Equal(0, Imported().Rows.Count)
        End Using
        Assert.True(File.Exists(png))
        service.GetDet()
        Assert.Equal(1, Imported().Rows.Count)
        Assert.True(File.Exists(Path.Combine(watch, "DV_Imported", "busy.png")))
    End Sub

    <Fact>
    Public Sub AWatchFolderMarkedDeletedIsRemoved()
        Dim wfid As Integer = AddWatchFolder("Gone", False, False, Nothing)
        db.Exec("UPDATE WATCHFOLDER SET WF_DELETED_MARKED=1 WHERE WFID=" & wfid)
        AddPng("left.png")
        service.GetDet()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM WATCHFOLDER")))
        Assert.Equal(0, Imported().Rows.Count)
    End Sub
End Class
