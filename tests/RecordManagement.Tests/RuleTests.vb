''' <summary>The rules the jobs rest on: disposal dates by duration type, and retention rights.</summary>
Public Class DisposalDateTests
    Implements IClassFixture(Of RtnDatabase), IDisposable
    Private ReadOnly db As RtnDatabase
    Private ReadOnly ui As New Ui

    Public Sub New(ByVal fixture As RtnDatabase)
        db = fixture
        Folders.Make(db)
    End Sub

    Private Function Series(ByVal title As String, ByVal durationType As String, ByVal duration As Integer) As String
        If db.Scalar("SELECT SERIESID FROM RTNRECORDSERIES WHERE SERIESTITLE=@P0", title) Is Nothing Then
            db.Exec("EXEC RTNSETRECORDSERIES @ACTION=1, @SERIESTITLE=@P0, @SERIESDESC=@P0, @DURATIONTYPE=@P1, @DURATION=@P2, @BASEDATELABEL=N'Base'", title, durationType, duration.ToString())
        End If
        Return CStr(db.Scalar("SELECT SERIESID FROM RTNRECORDSERIES WHERE SERIESTITLE=@P0", title))
    End Function

    ''' <summary>The disposal date the new-record form shows for a series and a base date (opened as ClsRecordMgt.CallPhysicalRecodsForm opens it).</summary>
    Private Function Disposal(ByVal seriesId As String, ByVal baseDate As Date) As Date
        Dim shown As String = Nothing
        ui.OnForm("frmRTNNewRecord", Sub(f)
                                         RtnTestBase.SetValue(f, "lkpRecordSeries", seriesId)
                                         RtnTestBase.SetValue(f, "dtEditBasedate", baseDate)
                                         shown = CType(Ui.Ctl(f, "txtDispdate"), Control).Text
                                         f.Close()
                                     End Sub)
        Dim rm As New RecordManagement.ClsRecordMgt(Server_Application.FORMTYPE.Server, RtnTestBase.AdminId)
        rm.CallPhysicalRecodsForm(Folders.FolderId, Folders.Cabinet & "\" & Folders.Folder)
        Assert.False(String.IsNullOrEmpty(shown), RtnDatabase.ClientLog())
        Return CDate(shown).Date
    End Function

    <Theory>
    <InlineData("1", 10, "2020-03-15", "2020-03-25")>
    <InlineData("2", 6, "2020-03-15", "2020-09-15")>
    <InlineData("3", 2, "2020-03-15", "2022-12-31")>
    <InlineData("4", 5, "2020-03-15", "2025-03-15")>
    Public Sub DisposalDate_ByDurationType(ByVal durationType As String, ByVal duration As Integer, ByVal baseDate As String, ByVal expected As String)
        Dim id As String = Series("Rule " & durationType & "/" & duration, durationType, duration)
        Assert.Equal(Date.Parse(expected), Disposal(id, Date.Parse(baseDate)))
    End Sub

    ''' <summary>A fiscal year starting 1 July: a base date before June ends the period in the next July, a later one a year after.</summary>
    <Fact>
    Public Sub DisposalDate_FiscalYear()
        db.Exec("IF NOT EXISTS (SELECT 1 FROM RTNYEARTYPE WHERE YEARLABEL='FY Jul') EXEC RTNSETFISCALYEAR @INTSAVEMOD='1', @YEARTYPEID=NULL, @YEARLABLE=N'FY Jul', @STARTDATE='2020-07-01', @ENDDATE='2021-06-30', @BLNYES=0")
        Dim yt As String = db.Scalar("SELECT YEARTYPEID FROM RTNYEARTYPE WHERE YEARLABEL='FY Jul'").ToString()
        Dim id As String = Series("Rule fiscal", yt, 1)
        Assert.Equal(New Date(2021, 7, 1), Disposal(id, New Date(2020, 3, 15)))
        Assert.Equal(New Date(2022, 7, 1), Disposal(id, New Date(2020, 8, 10)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ui.Dispose()
    End Sub
End Class

''' <summary>Rights: a user outside GR0001 is refused what RTNAPPLICATIONRIGHT does not grant, and allowed once a group grants it.</summary>
Public Class RightsTests
    Inherits RtnTestBase
    Public Sub New(ByVal fixture As RtnDatabase)
        MyBase.New(Prepare(fixture), "UR0020")
    End Sub

    Private Shared Function Prepare(ByVal db As RtnDatabase) As RtnDatabase
        db.Exec("IF NOT EXISTS (SELECT 1 FROM USERMASTER WHERE USERID='UR0020') INSERT INTO USERMASTER (USERID, USERNAME, FULLNAME, EMAIL, AUTHENTICATION, ACTIVE, DELFLAG, LOGIN) VALUES ('UR0020', 'viewer', 'Viewer', '', 0, 1, '1', '0')")
        db.Exec("IF NOT EXISTS (SELECT 1 FROM GROUPMASTER WHERE GROUPID='GR0020') INSERT INTO GROUPMASTER (GROUPID, GROUPNAME, GROUPDESC, GROUPRTNRIGHT) VALUES ('GR0020', 'Records staff', '', NULL)")
        db.Exec("UPDATE USERMASTER SET RTNRIGHT=NULL WHERE USERID='UR0020'")
        db.Exec("UPDATE GROUPMASTER SET GROUPRTNRIGHT=NULL WHERE GROUPID='GR0020'")
        db.Exec("DELETE FROM USERGROUP WHERE USERID='UR0020'")
        Return db
    End Function

    <Fact>
    Public Sub Rights_DeniedWithoutRight_GrantedThroughGroup()
        Run("nbiHoldType_LinkClicked")
        Run("cmdAddHoldtype_Click")
        Assert.Contains("You do not have the right to perform this operation.", ui.Messages)
        Run("nbiRTNSecurity_LinkClicked")
        Run("cmdAddRTNSecurity_Click")
        Assert.Empty(ui.LeftOpen)

        db.Exec("INSERT INTO USERGROUP (USERID, GROUPID) VALUES ('UR0020', 'GR0020')")
        db.Exec("EXEC RTNSETSECURITY @ID='GR0020', @RIGHT='010000'")
        ui.Messages.Clear()
        ui.OnForm("FrmRTNHoldType", Sub(f)
                                        SetText(f, "txtHoldtypeName", "Rights hold")
                                        Ui.Click(f, "cmdSaveHoldtype")
                                    End Sub)
        Run("cmdAddHoldtype_Click")
        Assert.Empty(ui.Messages)
        Assert.Equal(1, CInt(db.Scalar("SELECT COUNT(*) FROM RTNHOLDTYPE WHERE HOLDTYPENAME='Rights hold'")))
    End Sub

    ''' <summary>Batch state: a user who may create batches but not approve them is refused, and the batch stays open.</summary>
    <Fact>
    Public Sub BatchApproval_NeedsTheApproveRight()
        db.Exec("EXEC RTNSETSECURITY @ID='UR0020', @RIGHT='100100'")
        SearchTests.MakeRecord(db, "FL00002001", "Rights ledger", New Date(2002, 2, 2))
        db.Exec("EXEC RTNCREATEBATCH @INTMODE=1, @BATCHNO='2002-01', @BATCHNAME=N'Rights batch', @UID='UR0001', @STARTDATE='2002-01-01', @ENDDATE='2002-12-31', @RECORDIDCOLLECTION='FL00002001', @BATCHTYPE=0")
        Dim batch As String = CStr(db.Scalar("SELECT BATCHID FROM RTNBATCHMASTER WHERE BATCHNAME='Rights batch'"))
        Run("nbiOpenBatch_LinkClicked")
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, "gvOpenBatch")
        gv.FocusedRowHandle = Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "BATCHID").ToString() = batch)
        ui.OnForm("frmRTNViewBatch", Sub(f)
                                         Ui.Click(f, "cmdBatchStatus")
                                         f.Close()
                                     End Sub)
        Run("cmdViewOpenBatch_Click")
        Assert.Contains("You do not have the right to perform this operation.", ui.Messages)
        Assert.Equal(1, CInt(db.Scalar("SELECT STATUS FROM RTNBATCHMASTER WHERE BATCHID=@P0", batch)))
    End Sub
End Class
