''' <summary>Record series and records: R01, R04, R05, R03, and the disposal date rules.</summary>
Public Class RecordTests
    Inherits RtnTestBase
    Public Sub New(ByVal fixture As RtnDatabase)
        MyBase.New(fixture)
        Folders.Make(db)
    End Sub

    ''' <summary>A root series through the retention-schedule dialog (manual base date).</summary>
    Private Function NewSeries(ByVal title As String, ByVal durationType As Integer, ByVal duration As Integer) As String
        Run("nbiRecordSeriesViewEdit_LinkClicked")
        ui.OnForm("frmRTNRecordSeries", Sub(f)
                                            SetText(f, "txtTitle", title)
                                            SetText(f, "txtDesc", title & " records")
                                            SetValue(f, "LkpDurationType", durationType)
                                            SetText(f, "spnDuration", duration.ToString())
                                            CType(Ui.Ctl(f, "rdgRetDepOn"), DevExpress.XtraEditors.RadioGroup).SelectedIndex = 0
                                            SetText(f, "txtBasedate", "Closing date")
                                            Ui.Click(f, "cmdSave")
                                            f.Close()
                                        End Sub)
        Run("CmdNewRecordSeriesRoot_Click")
        Return CStr(db.Scalar("SELECT SERIESID FROM RTNRECORDSERIES WHERE SERIESTITLE=@P0", title))
    End Function

    ''' <summary>R01: a series is added and listed, a child added under it, the series renamed; a series with children or records can't be deleted, an unused one is.</summary>
    <Fact>
    Public Sub R01_RecordSeries_AddListDelete()
        Dim id As String = NewSeries("Invoices", 4, 7)
        NoErrors()
        Assert.NotNull(id)
        Dim row As DataRow = db.Table("SELECT * FROM RTNRECORDSERIES WHERE SERIESID=@P0", id).Rows(0)
        Assert.Equal("4", row("DURATIONTYPE").ToString())
        Assert.Equal("7", row("DURATION").ToString())
        Assert.Equal("Closing date", row("BASEDATELABEL").ToString())
        Dim tree As DevExpress.XtraTreeList.TreeList = Ui.Ctl(main, "trvRecordSeries")
        Dim node As DevExpress.XtraTreeList.Nodes.TreeListNode = tree.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().First(Function(n) n.GetValue("SERIESID").ToString() = id)

        ' A child series under it, then the parent renamed through the edit dialog.
        tree.FocusedNode = node
        ui.OnForm("frmRTNRecordSeries", Sub(f)
                                            SetText(f, "txtTitle", "Supplier invoices")
                                            SetValue(f, "LkpDurationType", 1)
                                            SetText(f, "spnDuration", "90")
                                            SetText(f, "txtBasedate", "Paid date")
                                            Ui.Click(f, "cmdSave")
                                            f.Close()
                                        End Sub)
        Run("CmdNewRecordSeries_Click")
        NoErrors()
        Assert.Equal(id, db.Scalar("SELECT SERIESPARENTID FROM RTNRECORDSERIES WHERE SERIESTITLE='Supplier invoices'").ToString())
        tree.FocusedNode = tree.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().First(Function(n) n.GetValue("SERIESID").ToString() = id)
        Run("cmdEditDeleteSeries_Click")
        Assert.Contains("This record series can't be deleted because it has child series.", ui.Messages)
        db.Exec("DELETE FROM RTNRECORDSERIES WHERE SERIESTITLE='Supplier invoices'")
        Run("nbiRecordSeriesViewEdit_LinkClicked")
        node = tree.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().First(Function(n) n.GetValue("SERIESID").ToString() = id)
        tree.FocusedNode = node
        ui.OnForm("frmRTNRecordSeries", Sub(f)
                                            Assert.Equal("Invoices", CType(Ui.Ctl(f, "txtTitle"), Control).Text)
                                            SetText(f, "txtTitle", "Customer invoices")
                                            Ui.Click(f, "cmdSave")
                                            f.Close()
                                        End Sub)
        Run("cmdEditRecordSeries_Click")
        NoErrors()
        Assert.Equal("Customer invoices", db.Scalar("SELECT SERIESTITLE FROM RTNRECORDSERIES WHERE SERIESID=@P0", id))
        node = tree.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().First(Function(n) n.GetValue("SERIESID").ToString() = id)

        db.Exec("INSERT INTO RTNRECORDS (FILEID, SERIESID) VALUES ('FL00000999', @P0)", id)
        tree.FocusedNode = node
        Run("cmdEditDeleteSeries_Click")
        Assert.Contains("This record series can't be deleted because records are assigned to it.", ui.Messages)
        db.Exec("DELETE FROM RTNRECORDS WHERE FILEID='FL00000999'")
        tree.FocusedNode = node
        Run("cmdEditDeleteSeries_Click")
        NoErrors()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNRECORDSERIES WHERE SERIESID=@P0", id)))
        Assert.Empty(ui.LeftOpen)
    End Sub

    ''' <summary>R04: New Record opens the picker, then the record form; the physical record is saved with its series, dates and custom field.</summary>
    <Fact>
    Public Sub R04_NewPhysicalRecord()
        Dim series As String = NewSeries("Contracts", 4, 5)
        db.Exec("INSERT INTO RTNCUSTOMFIELDS (CUSTFIELDID, CFNAME, CFDATATYPE, CFFLAG, CFREQUIRED, CFORDER) VALUES ('CF0901', 'Shelf', 'TEXT', '1', 0, 90)")
        Dim dispose As String = Nothing
        ui.OnForm("frmOpenvault", Sub(f)
                                      Dim list As ListView = Ui.Ctl(f, "lvdrfl")
                                      list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = Folders.Cabinet).Selected = True
                                      Ui.Invoke(f, "lvdrfl_DoubleClick", list, EventArgs.Empty)
                                      list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = Folders.Folder).Selected = True
                                      CType(f, OpenVault.frmOpenvault).btnOk.PerformClick()
                                  End Sub)
        ui.OnForm("frmRTNNewRecord", Sub(f)
                                         SetText(f, "txtName", "Box 17")
                                         SetText(f, "txtRecDesc", "Contracts 2019")
                                         SetValue(f, "lkpRecordSeries", series)
                                         SetValue(f, "dtEditBasedate", New Date(2019, 3, 31))
                                         dispose = CType(Ui.Ctl(f, "txtDispdate"), Control).Text
                                         Dim cf As CustomFieldsControl.CustomFieldsControl = Ui.Ctl(f, "CustomFieldsCtrl")
                                         Dim rowIndex As Integer = cf.dsFl_CF.Tables("CUSTOMFIELDS").AsEnumerable().ToList().FindIndex(Function(r) r("CUSTFIELDID").ToString() = "CF0901")
                                         cf.dsFl_CF.Tables("CUSTOMFIELDS").Rows(rowIndex)("CUSTFIELDVALUE") = "A-3"
                                         Ui.Click(f, "cmdSave")
                                         f.Close()
                                     End Sub)
        Run("nbiNewRecord_LinkClicked")
        NoErrors()
        Assert.Equal(New Date(2024, 3, 31), CDate(dispose))
        Dim rec As DataTable = db.Table("SELECT C.FILEID, C.DOCUMENTTYPE, C.FOLDERID, R.SERIESID, R.BASEDATE, R.DISPOSITIONDATE FROM CONTAINER C JOIN RTNRECORDS R ON R.FILEID=C.FILEID WHERE C.FILENAME='Box 17'")
        Assert.Equal(1, rec.Rows.Count)
        Assert.Equal("1", rec.Rows(0)("DOCUMENTTYPE").ToString())
        Assert.Equal(Folders.FolderId, rec.Rows(0)("FOLDERID").ToString())
        Assert.Equal(series, rec.Rows(0)("SERIESID").ToString())
        Assert.Equal(New Date(2024, 3, 31), CDate(rec.Rows(0)("DISPOSITIONDATE")).Date)
        Assert.Equal("A-3", db.Scalar("SELECT CUSTFIELDVALUE FROM RTNRECORDCFVALUES WHERE FILEID=@P0 AND CUSTFIELDID='CF0901'", rec.Rows(0)("FILEID")))
    End Sub
End Class
