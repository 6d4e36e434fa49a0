''' <summary>R05 search/edit/remove/audit and R06 check-out/in, on records made in the Archive\Boxes folder.</summary>
Public Class SearchTests
    Inherits RtnTestBase
    Public Sub New(ByVal fixture As RtnDatabase)
        MyBase.New(fixture)
        Folders.Make(db)
    End Sub

    ''' <summary>A physical record as NEWFILE leaves it (CONTAINER row of type 1 plus RTNRECORDS).</summary>
    Friend Shared Sub MakeRecord(ByVal db As RtnDatabase, ByVal id As String, ByVal name As String, ByVal disposal As Date, Optional ByVal series As String = Nothing)
        If series Is Nothing Then
            series = CStr(db.Scalar("SELECT SERIESID FROM RTNRECORDSERIES WHERE SERIESTITLE='Ledgers'"))
            If series Is Nothing Then
                db.Exec("EXEC RTNSETRECORDSERIES @ACTION=1, @SERIESTITLE=N'Ledgers', @SERIESDESC=N'Ledgers', @DURATIONTYPE='4', @DURATION='3', @BASEDATELABEL=N'Year end'")
                series = CStr(db.Scalar("SELECT SERIESID FROM RTNRECORDSERIES WHERE SERIESTITLE='Ledgers'"))
            End If
        End If
        db.Exec("INSERT INTO CONTAINER (FILEID, FILENAME, FILEDESC, FOLDERID, DOCUMENTTYPE, FILEDELETEFLAG, CREATEDDATE, OWNERID) VALUES (@P0, @P1, N'', @P2, '1', 'N', GETDATE(), 'UR0001')", id, name, Folders.FolderId)
        db.Exec("INSERT INTO RTNRECORDS (FILEID, SERIESID, BASEDATE, DISPOSITIONDATE) VALUES (@P0, @P1, @P2, @P3)", id, series, disposal.AddYears(-3), disposal)
    End Sub

    Private Sub Search(ByVal text As String)
        ui.OnForm("frmRTNSearchRecords", Sub(f)
                                             SetText(f, "txtNameId", text)
                                             CType(Ui.Ctl(f, "cmbsearchfor"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = 0
                                             Ui.Click(f, "cmdSearch")
                                         End Sub)
        Run("nbiSearchEdit_LinkClicked")
    End Sub

    Private Sub Focus(ByVal id As String)
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, "gvRecordsSearch")
        Dim i As Integer = Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "FILEID").ToString() = id)
        gv.ClearSelection()
        gv.FocusedRowHandle = i
        gv.SelectRow(i)
        Ui.Pump(50)
    End Sub

    ''' <summary>R05: found by name, its description edited (and logged), then removed from retention.</summary>
    <Fact>
    Public Sub R05_SearchEditAuditRemove()
        MakeRecord(db, "FL00000501", "Ledger 1999", New Date(2030, 1, 1))
        MakeRecord(db, "FL00000502", "Payroll 1999", New Date(2030, 1, 1))
        MakeRecord(db, "FL00000503", "Ledger 2000", New Date(2030, 1, 1))
        Search("Ledger*")
        NoErrors()
        Dim found As List(Of String) = Grid(main, "gdRecordsSearch").AsEnumerable().Select(Function(r) r("FILEID").ToString()).ToList()
        Assert.Contains("FL00000501", found)
        Assert.Contains("FL00000503", found)
        Assert.DoesNotContain("FL00000502", found)

        Focus("FL00000501")
        ui.OnForm("frmRTNNewRecord", Sub(f)
                                         Ui.Click(f, "cmdSave")
                                         SetText(f, "txtRecDesc", "Checked by audit")
                                         Ui.Click(f, "cmdSave")
                                         f.Close()
                                     End Sub)
        Run("cmdEditRecord_Click")
        NoErrors()
        Assert.Equal("Checked by audit", db.Scalar("SELECT FILEDESC FROM CONTAINER WHERE FILEID='FL00000501'"))

        Run("nbiAuditLogRecord_LinkClicked")
        Run("CmdShowRecordLog_Click")
        Assert.Contains("FL00000501", Grid(main, "gdRecordLog").AsEnumerable().Select(Function(r) r("FILEID").ToString()))

        Search("Ledger")
        Focus("FL00000501")
        ui.OnForm("frmRTNNewRecord", Sub(f)
                                         Ui.Click(f, "cmdRemove")
                                         f.Close()
                                     End Sub)
        Run("cmdEditRecord_Click")
        NoErrors()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNRECORDS WHERE FILEID='FL00000501'")))
    End Sub

    ''' <summary>R05: a custom-field condition with the value Any needs a value row of that field; with OR the deleted-file and batch filters still hold.</summary>
    <Fact>
    Public Sub R05_SearchByCustomField()
        db.Exec("INSERT INTO RTNCUSTOMFIELDS (CUSTFIELDID, CFNAME, CFDATATYPE, CFFLAG, CFREQUIRED, CFORDER) VALUES ('CF0511', 'Bay', 'TEXT', '1', 0, 51)")
        MakeRecord(db, "FL00000511", "Crate 1", New Date(2030, 1, 1))
        MakeRecord(db, "FL00000512", "Crate 2", New Date(2030, 1, 1))
        MakeRecord(db, "FL00000513", "Drum 1", New Date(2030, 1, 1))
        db.Exec("INSERT INTO RTNRECORDCFVALUES (FILEID, CUSTFIELDID, CUSTFIELDVALUE) VALUES ('FL00000511', 'CF0511', N'North'), ('FL00000513', 'CF0511', N'North')")
        db.Exec("UPDATE RTNRECORDS SET BATCHID='BT00000511' WHERE FILEID='FL00000513'")
        For Each c In {New With {.Mode = 0, .Value = "", .Found = {"FL00000511"}}, New With {.Mode = 1, .Value = "North", .Found = {"FL00000511", "FL00000512"}}}
            Dim mode As Integer = c.Mode, value As String = c.Value
            ui.OnForm("frmRTNSearchRecords", Sub(f)
                                                 SetText(f, "txtNameId", "Crate")
                                                 CType(Ui.Ctl(f, "cmbsearchfor"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = 0
                                                 CType(Ui.Ctl(f, "chkCFSearch"), DevExpress.XtraEditors.CheckEdit).Checked = True
                                                 CType(Ui.Ctl(f, "rdgCustomFields"), DevExpress.XtraEditors.RadioGroup).SelectedIndex = mode
                                                 Dim row As DataRow = CType(Ui.Ctl(f, "dtSearchCF"), DataTable).Rows(0)
                                                 row("CFNAME") = "CF0511" : row("CFDATATYPE") = "TEXT"
                                                 If value <> "" Then row("CUSTFIELDVALUE") = value
                                                 Ui.Click(f, "cmdSearch")
                                             End Sub)
            Run("nbiSearchEdit_LinkClicked")
            NoErrors()
            Assert.Equal(c.Found, Grid(main, "gdRecordsSearch").AsEnumerable().Select(Function(r) r("FILEID").ToString()).OrderBy(Function(s) s).ToArray())
        Next
    End Sub

    ''' <summary>R06: checked out to a user from the search grid, listed as checked out, checked in from that list, shown in the circulation audit.</summary>
    <Fact>
    Public Sub R06_CheckOutCheckIn()
        MakeRecord(db, "FL00000601", "Deeds 1980", New Date(2040, 1, 1))
        Search("Deeds")
        Focus("FL00000601")
        Dim btn As Control = Ui.Ctl(main, "cmdCOCIRecord")
        Assert.Equal("2", btn.Tag.ToString())
        ui.OnForm("frmRTNCheckoutRecord", Sub(f)
                                              Dim users As DevExpress.XtraEditors.LookUpEdit = Ui.Ctl(f, "LkpUserList")
                                              SetValue(f, "LkpUserList", CType(users.Properties.DataSource, DataTable).Rows(0)(0))
                                              SetValue(f, "dtDueDate", Date.Today.AddDays(7))
                                              SetText(f, "txtCONotes", "Audit")
                                              Ui.Click(f, "cmdOk")
                                          End Sub)
        Run("cmdCOCIRecord_Click")
        NoErrors()
        Assert.Equal(1, CInt(db.Scalar("SELECT COUNT(*) FROM RTNCHECKINOUTRECORD WHERE FILEID='FL00000601' AND CHECKINDATE IS NULL")))

        ' A record due yesterday is drawn red (overdue); the one due next week is not.
        MakeRecord(db, "FL00000602", "Deeds 1981", New Date(2040, 1, 1))
        db.Exec("INSERT INTO RTNCHECKINOUTRECORD (FILEID, CHECKOUTDATE, CHECKOUTBY, CHECKOUTTO, RECORDDUEDATE) VALUES ('FL00000602', @P0, 'UR0001', 'UR0001', @P1)", Date.Today.AddDays(-8), Date.Today.AddDays(-1))
        Run("nbiCo_LinkClicked")
        Ui.Pump(200)
        Assert.Contains("FL00000601", Grid(main, "gdCORecord").AsEnumerable().Select(Function(r) r("FILEID").ToString()))
        Dim shown As DataGridView = CType(Ui.Ctl(main, "gdCORecord"), Control).Controls.OfType(Of DataGridView)().First()
        Dim bmp As New Drawing.Bitmap(shown.Width, shown.Height)
        shown.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height))
        Dim red = Function(id As String) As Boolean
                      Dim b As Drawing.Rectangle = shown.GetRowDisplayRectangle(shown.Rows.Cast(Of DataGridViewRow)().First(Function(r) CType(r.DataBoundItem, DataRowView)("FILEID").ToString() = id).Index, True)
                      Return Enumerable.Range(b.Left, b.Width).Any(Function(x) Enumerable.Range(b.Top, b.Height).Any(Function(y) bmp.GetPixel(x, y).R > 180 AndAlso bmp.GetPixel(x, y).G < 80 AndAlso bmp.GetPixel(x, y).B < 80))
                  End Function
        Assert.True(red("FL00000602"))
        Assert.False(red("FL00000601"))

        ui.OnForm("frmRTNCheckInRecord", Sub(f)
                                             SetValue(f, "dtReturnDate", Date.Today)
                                             SetText(f, "txtCINotes", "Returned")
                                             Ui.Click(f, "cmdOk")
                                         End Sub)
        Run("cmdCheckin_Click")
        NoErrors()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNCHECKINOUTRECORD WHERE FILEID='FL00000601' AND CHECKINDATE IS NULL")))
        Assert.Equal("Returned", db.Scalar("SELECT CHECCKINNOTES FROM RTNCHECKINOUTRECORD WHERE FILEID='FL00000601'"))

        Run("nbiAuditlogCircu_LinkClicked")
        Run("cmdShowCheckoutLog_Click")
        Assert.Contains("FL00000601", Grid(main, "gdCOlog").AsEnumerable().Select(Function(r) r("FILEID").ToString()))
    End Sub

    ''' <summary>R06: a check-out of two selected records is refused when the second is already out.</summary>
    <Fact>
    Public Sub R06_CheckOutRefusedWhenALaterRecordIsOut()
        MakeRecord(db, "FL00000603", "Maps 1990", New Date(2040, 1, 1))
        MakeRecord(db, "FL00000604", "Maps 1991", New Date(2040, 1, 1))
        Search("Maps")
        db.Exec("INSERT INTO RTNCHECKINOUTRECORD (FILEID, CHECKOUTDATE, CHECKOUTBY, CHECKOUTTO, RECORDDUEDATE) VALUES ('FL00000604', @P0, 'UR0001', 'UR0001', @P1)", Date.Today, Date.Today.AddDays(7))
        Focus("FL00000603")
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, "gvRecordsSearch")
        gv.SelectRow(Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "FILEID").ToString() = "FL00000604"))
        ui.OnForm("frmRTNCheckoutRecord", Sub(f)
                                              SetValue(f, "LkpUserList", CType(CType(Ui.Ctl(f, "LkpUserList"), DevExpress.XtraEditors.LookUpEdit).Properties.DataSource, DataTable).Rows(0)(0))
                                              SetValue(f, "dtDueDate", Date.Today.AddDays(7))
                                              Ui.Click(f, "cmdOk")
                                              f.Close()
                                          End Sub)
        Run("cmdCOCIRecord_Click")
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNCHECKINOUTRECORD WHERE FILEID='FL00000603'")))
        Assert.Equal(1, CInt(db.Scalar("SELECT COUNT(*) FROM RTNCHECKINOUTRECORD WHERE FILEID='FL00000604' AND CHECKINDATE IS NULL")))
    End Sub

    ''' <summary>R03: a record is put on hold with a reason from its form, then released.</summary>
    <Fact>
    Public Sub R03_HoldAndReleaseRecord()
        MakeRecord(db, "FL00000301", "Claims 2001", New Date(2035, 1, 1))
        db.Exec("EXEC RTNSETHOLDTYPE @INTSAVEMOD='1', @HOLDTYPEID=NULL, @HOLDNAME=N'Audit hold'")
        Dim hold As String = CStr(db.Scalar("SELECT HOLDTYPEID FROM RTNHOLDTYPE WHERE HOLDTYPENAME='Audit hold'"))
        For Each value As Object In {CObj(hold), Nothing}
            Search("Claims")
            Focus("FL00000301")
            ui.OnForm("frmRTNNewRecord", Sub(f)
                                             Ui.Click(f, "cmdSave")
                                             SetValue(f, "LkpHoldtype", value)
                                             SetText(f, "txtHoldReason", If(value Is Nothing, "", "Tax audit"))
                                             Ui.Click(f, "cmdSave")
                                             f.Close()
                                         End Sub)
            Run("cmdEditRecord_Click")
            NoErrors()
            Assert.Equal(If(value Is Nothing, "", hold), db.Scalar("SELECT ISNULL(HOLDID,'') FROM RTNRECORDS WHERE FILEID='FL00000301'").ToString())
        Next
    End Sub

    ''' <summary>R13 (grid printing): the search result prints to a landscape preview.</summary>
    <Fact>
    Public Sub R13_PrintSearchResult()
        MakeRecord(db, "FL00001301", "Maps 1950", New Date(2045, 1, 1))
        Search("Maps")
        Run("cmdPrint_Click")
        NoErrors()
        Dim preview As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name.Contains("Preview"))
        Assert.NotNull(preview)
    End Sub
End Class
