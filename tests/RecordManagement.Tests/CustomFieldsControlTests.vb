Imports CustomFieldsControl

''' <summary>
''' F01: the custom-fields control as 005's record form drives it (CF_Connection, createDSFl_CF,
''' GetLookupData for a record), edited by type, checked for required fields, saved and read back.
''' </summary>
Public Class CustomFieldsControlTests
    Implements IClassFixture(Of RtnDatabase), IDisposable
    Private ReadOnly db As RtnDatabase
    Private ReadOnly host As New Form
    Private ReadOnly cf As New CustomFieldsControl.CustomFieldsControl

    Public Sub New(ByVal fixture As RtnDatabase)
        db = fixture
        Folders.Make(db)
        If CInt(db.Scalar("SELECT COUNT(*) FROM RTNCUSTOMFIELDS WHERE CUSTFIELDID IN ('CF0801','CF0802','CF0803')")) = 0 Then
            db.Exec("INSERT INTO RTNCUSTOMFIELDS (CUSTFIELDID, CFNAME, CFDATATYPE, CFFLAG, CFREQUIRED, CFORDER) VALUES ('CF0801', 'Room', 'TEXT', '0', 1, 81)")
            db.Exec("INSERT INTO RTNCUSTOMFIELDS (CUSTFIELDID, CFNAME, CFDATATYPE, CFFLAG, CFREQUIRED, CFORDER) VALUES ('CF0802', 'Boxes', 'NUMERIC', '1', 0, 82)")
            db.Exec("INSERT INTO RTNCUSTOMFIELDS (CUSTFIELDID, CFNAME, CFDATATYPE, CFFLAG, CFREQUIRED, CFORDER) VALUES ('CF0803', 'Received', 'DATE', '1', 0, 83)")
            db.Exec("INSERT INTO RTNCUSTFIELDVALUES (CUSTFIELDID, CUSTFIELDVALUE) VALUES ('CF0801', N'Basement'), ('CF0801', N'Attic')")
            SearchTests.MakeRecord(db, "FL00000801", "Minutes 1975", New Date(2050, 1, 1))
            db.Exec("INSERT INTO RTNRECORDCFVALUES (FILEID, CUSTFIELDID, CUSTFIELDVALUE) VALUES ('FL00000801', 'CF0801', N'Attic')")
        End If
        host.Controls.Add(cf)
        cf.Dock = DockStyle.Fill
        host.Show()
        Dim cs As String = db.ConnectionString().Replace("User ID=sa;password=" & RtnDatabase.SaPassword, "User ID=DVSBSA;password=" & RtnDatabase.DvsbsaPassword)
        cf.CF_Connection(RtnTestBase.AdminId, cs)
        cf.createDSFl_CF()
    End Sub

    Private Function Value(ByVal id As String) As String
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = cf.gvCustomFields
        Dim row As Integer = Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "CUSTFIELDID").ToString() = id)
        Return gv.GetRowCellValue(row, "CUSTFIELDVALUE").ToString()
    End Function

    Private Sub SetCell(ByVal id As String, ByVal v As Object)
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = cf.gvCustomFields
        Dim row As Integer = Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "CUSTFIELDID").ToString() = id)
        gv.SetRowCellValue(row, "CUSTFIELDVALUE", v)
    End Sub

    <Fact>
    Public Sub F01_LoadsARecordsFields()
        cf.GetLookupData(Folders.FolderId & "\FL00000801")
        Assert.Equal("Attic", Value("CF0801"))
        Assert.Equal("", Value("CF0802"))
    End Sub

    <Fact>
    Public Sub F01_RequiredCheck_RefusesAnEmptyRequiredField()
        cf.GetLookupData("")
        Assert.False(cf.checkCFREQUIRED())
        SetCell("CF0801", "Basement")
        Assert.True(cf.checkCFREQUIRED())
    End Sub

    <Fact>
    Public Sub F01_EditByType_SaveAndReadBack()
        cf.GetLookupData(Folders.FolderId & "\FL00000801")
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = cf.gvCustomFields
        Dim textRow As Integer = Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "CUSTFIELDID").ToString() = "CF0801")
        Dim args As New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs(textRow, gv.Columns("CUSTFIELDVALUE"), Nothing)
        Ui.Invoke(cf, "gvCustomFields_CustomRowCellEditForEditing", gv, args)
        Dim lookup As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit = TryCast(args.RepositoryItem, DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit)
        Assert.NotNull(lookup)
        Dim offered As String() = CType(lookup.DataSource, DataTable).AsEnumerable().Select(Function(r) r(lookup.DisplayMember).ToString()).ToArray()
        Assert.Contains("Attic", offered)
        Assert.Contains("Basement", offered)

        SetCell("CF0801", "Basement")
        SetCell("CF0802", "12")
        SetCell("CF0803", New Date(2001, 2, 3))
        Assert.True(cf.Save_customfield())
        Dim saved As Dictionary(Of String, String) = db.Table("SELECT CUSTFIELDID, CUSTFIELDVALUE FROM RTNRECORDCFVALUES WHERE FILEID='FL00000801'").AsEnumerable().ToDictionary(Function(r) r(0).ToString(), Function(r) r(1).ToString())
        Assert.Equal("Basement", saved("CF0801"))
        Assert.Equal("12", saved("CF0802"))
        Assert.True(saved.ContainsKey("CF0803"))

        cf.ClearCFValues()
        cf.GetLookupData(Folders.FolderId & "\FL00000801")
        Assert.Equal("Basement", Value("CF0801"))
        Assert.Equal("12", Value("CF0802"))
        Assert.Equal(New Date(2001, 2, 3), CDate(Value("CF0803")).Date)
    End Sub

    <Fact>
    Public Sub F01_FailedLoadLeavesTheNewRecordsValuesAlone()
        SearchTests.MakeRecord(db, "FL00000804", "Minutes 1976", New Date(2050, 1, 1))
        db.Exec("INSERT INTO RTNRECORDCFVALUES (FILEID, CUSTFIELDID, CUSTFIELDVALUE) VALUES ('FL00000804', 'CF0801', N'Basement')")
        cf.GetLookupData(Folders.FolderId & "\FL00000801")
        Dim good As Object = Ui.Ctl(cf, "ObjDB")
        Ui.SetField(cf, "ObjDB", New DBOperation.clsSQLDBOperation(db.ConnectionString().Replace(RtnDatabase.SaPassword, "wrong")))
        cf.GetLookupData(Folders.FolderId & "\FL00000804")
        Ui.SetField(cf, "ObjDB", good)
        cf.Save_customfield()
        Assert.Equal("Basement", db.Scalar("SELECT CUSTFIELDVALUE FROM RTNRECORDCFVALUES WHERE FILEID='FL00000804'"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
    End Sub
End Class
