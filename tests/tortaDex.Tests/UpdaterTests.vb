Imports System.IO
Imports System.Text

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>tortaDex.exe U against the SQL Server stand-in (U01).</summary>
Public Class UpdaterTests

    <Fact>
    Public Sub UpToDateDatabaseIsLeftAsItIs()
        Using db As New UpdaterDatabase
            Dim before As List(Of String) = db.Schema()
            db.RunUpdater("U")
            Dim log As String = UpdaterDatabase.ReadLog()
            Assert.Contains("Database version and Melranex version are same", log)
            Assert.DoesNotContain("Database Script Update started", log)
            Assert.Equal("5.7.1025", db.Scalar("SELECT DBVERSION FROM SETTING"))
            Assert.Equal(before, db.Schema())
        End Using
    End Sub

    <Theory>
    <InlineData("Old5.1.1416.sql")>
    <InlineData("Old5.1.1416.sql", "Old5.0.0930.sql")>
    Public Sub OlderDatabaseIsBroughtToTheCurrentSchema(ByVal ParamArray oldScripts() As String)
        Using db As New UpdaterDatabase
            Dim current As List(Of String) = db.Schema()
            For Each script As String In oldScripts
                db.RunTestScript(script)
            Next
            Assert.NotEqual(current, db.Schema())

            db.RunUpdater("U")
            Dim log As String = UpdaterDatabase.ReadLog()
            Assert.True(log.Contains("Update executed successfully"), log)
            Assert.Equal("5.7.1025", db.Scalar("SELECT DBVERSION FROM SETTING"))
            Assert.Equal(current, db.Schema())

            ' 5.5.0726: flags moved from FLAGASSIGN, one search-options row per user, web settings.
            Assert.Equal(2, CInt(db.Scalar("SELECT FLAGID FROM FOLDERSTRUCTURE WHERE FOLDERID = 'FL00000002'")))
            Assert.Equal(5, CInt(db.Scalar("SELECT FLAGID FROM CONTAINER WHERE FILEID = 'FL00000003'")))
            Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM sys.tables WHERE name = 'FLAGASSIGN'")))
            Assert.Equal(2, CInt(db.Scalar("SELECT COUNT(*) FROM SAVESEARCH WHERE SSNAME = 'SearchOptions'")))
            Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM SAVESEARCH WHERE SSNAME = 'Old options'")))
            ' The web settings, in SETTING and for each user, are MelranexWeb.xml's bytes and load as XML.
            Dim webXml() As Byte = File.ReadAllBytes(UpdaterDatabase.FindUp(Path.Combine("004_tortaDex", "src"), "MelranexWeb.xml"))
            Dim stored As DataTable = db.Table("SELECT WEBUSERSETTING FROM SETTING UNION ALL SELECT WEBUSERSETTING FROM USERMASTER")
            Assert.Equal(3, stored.Rows.Count)
            Dim doc As New Xml.XmlDocument
            For Each r As DataRow In stored.Rows
                Assert.Equal(webXml, CType(r(0), Byte()))
                doc.Load(New MemoryStream(CType(r(0), Byte())))
            Next
            ' 5.7.0927: the cabinet takes its template's default profile; 5.7.1025: records tables.
            Assert.Equal("PF0001", db.Scalar("SELECT PROFID FROM FOLDERSTRUCTURE WHERE FOLDERID = 'FL00000001'"))
            Assert.Equal(4, CInt(db.Scalar("SELECT COUNT(*) FROM RTNYEARTYPE")))
            ' The user settings get the tags of 5.5.0726 and keep the user's own values.
            Dim userXml As String = Encoding.UTF8.GetString(CType(db.Scalar("SELECT USERSETTING FROM USERMASTER WHERE USERID = 'UR0002'"), Byte()))
            Assert.Contains("<scan_thumbnailsize>80</scan_thumbnailsize>", userXml)
            ' A tag the user already has is not added a second time.
            Assert.Equal(1, Text.RegularExpressions.Regex.Matches(userXml, "<scan_thumbnailsize>").Count)
            Assert.Contains("<pdfviewzoom>1</pdfviewzoom>", userXml)
            Assert.Contains("<import_size>924,554,341,156</import_size>", Encoding.UTF8.GetString(CType(db.Scalar("SELECT USERSETTING FROM USERMASTER WHERE USERID = 'UR0001'"), Byte())))
        End Using
    End Sub

End Class
