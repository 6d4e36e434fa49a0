''' <summary>R09 batches (create from criteria, view, approve, dispose, reject, audit) and R13 the disposition report.</summary>
Public Class BatchTests
    Inherits RtnTestBase
    Public Sub New(ByVal fixture As RtnDatabase)
        MyBase.New(fixture)
        Folders.Make(db)
    End Sub

    ''' <summary>Create batch: criteria (disposal dates, physical records), result grid, batch name.</summary>
    Private Function CreateBatch(ByVal name As String, ByVal from As Date, ByVal through As Date) As String
        ui.OnForm("frmRTNBatchCriteria", Sub(f)
                                             SetValue(f, "dtDispoDateFrom", from)
                                             SetValue(f, "dtDispoDatethrough", through)
                                             CType(Ui.Ctl(f, "cmbsearchfor"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = 0
                                             Ui.Click(f, "cmdSearch")
                                         End Sub)
        Run("nbiCreateBatch_LinkClicked")
        ui.OnForm("frmRTNCreateBatch", Sub(f)
                                           SetText(f, "txtBatchName", name)
                                           SetText(f, "txtBatchDesc", name & " disposal")
                                           Ui.Click(f, "cmdSave")
                                       End Sub)
        Run("cmdCreateBatch_Click")
        Return CStr(db.Scalar("SELECT BATCHID FROM RTNBATCHMASTER WHERE BATCHNAME=@P0", name))
    End Function

    Private Sub View(ByVal grid As String, ByVal view As String, ByVal handler As String, ByVal batch As String, ByVal action As Action(Of Form))
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, view)
        gv.FocusedRowHandle = Enumerable.Range(0, gv.RowCount).First(Function(r) gv.GetRowCellValue(r, "BATCHID").ToString() = batch)
        ui.OnForm("frmRTNViewBatch", action)
        Run(handler)
    End Sub

    Private Function Status(ByVal batch As String) As Integer
        Return CInt(db.Scalar("SELECT STATUS FROM RTNBATCHMASTER WHERE BATCHID=@P0", batch))
    End Function

    <Fact>
    Public Sub R09_R13_Batch_CreateApproveReportDispose_AndReject()
        SearchTests.MakeRecord(db, "FL00000901", "Ledger 1990", New Date(2001, 5, 1))
        SearchTests.MakeRecord(db, "FL00000902", "Ledger 1991", New Date(2001, 8, 1))
        SearchTests.MakeRecord(db, "FL00000903", "Ledger 2020", New Date(2040, 1, 1))
        db.Exec("UPDATE RTNRECORDS SET VOLUME=2.5 WHERE FILEID IN ('FL00000901','FL00000902')")

        Dim batch As String = CreateBatch("Old ledgers", New Date(2001, 1, 1), New Date(2001, 12, 31))
        NoErrors()
        Assert.NotNull(batch)
        Assert.Equal(1, Status(batch))
        Assert.Equal({"FL00000901", "FL00000902"}, db.Table("SELECT FILEID FROM RTNRECORDS WHERE BATCHID=@P0 ORDER BY FILEID", batch).AsEnumerable().Select(Function(r) r(0).ToString()).ToArray())
        Assert.Contains(batch, Grid(main, "gdOpenBatch").AsEnumerable().Select(Function(r) r("BATCHID").ToString()))

        View("gdOpenBatch", "gvOpenBatch", "cmdViewOpenBatch_Click", batch, Sub(f)
                                                                                 Assert.Equal(2, Grid(f, "gdbatch").Rows.Count)
                                                                                 Ui.Click(f, "cmdBatchStatus")
                                                                             End Sub)
        NoErrors()
        Assert.Equal(2, Status(batch))
        Assert.Contains("Do you want to approve this batch?", ui.Messages)

        ' R13: the disposition report of the approved batch.
        Run("nbiApprovedBatch_LinkClicked")
        View("gdApprovedBatch", "gvApprovedBatch", "cmdViewApprovedBatch_Click", batch, Sub(f) Ui.Click(f, "cmdReport"))
        NoErrors()
        Dim preview As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name.Contains("Preview"))
        Assert.NotNull(preview)
        preview.Close()

        Run("nbiApprovedBatch_LinkClicked")
        ui.OnForm("FrmMessageDisposeBatch", Sub(f)
                                                SetText(f, "txtDispoNotes", "Shredded on site")
                                                CType(Ui.Ctl(f, "chkAgree"), DevExpress.XtraEditors.CheckEdit).Checked = True
                                                Ui.Click(f, "cmdYes")
                                            End Sub)
        View("gdApprovedBatch", "gvApprovedBatch", "cmdViewApprovedBatch_Click", batch, Sub(f) Ui.Click(f, "cmdBatchStatus"))
        NoErrors()
        Assert.Equal(3, Status(batch))
        Assert.Equal("Shredded on site", db.Scalar("SELECT DISPOSITIONNOTES FROM RTNBATCHMASTER WHERE BATCHID=@P0", batch))

        ' A second batch is rejected; its record is free for a later batch.
        Dim second As String = CreateBatch("New ledgers", New Date(2040, 1, 1), New Date(2040, 1, 1))
        Assert.Equal(1, Status(second))
        View("gdOpenBatch", "gvOpenBatch", "cmdViewOpenBatch_Click", second, Sub(f) Ui.Click(f, "cmdReject"))
        NoErrors()
        Assert.Equal(5, Status(second))

        Run("nbiAuditLogDispo_LinkClicked")
        Run("cmdShowBatchLog_Click")
        Dim log As DataTable = Grid(main, "gdBatchLog")
        Assert.Contains(batch, log.AsEnumerable().Select(Function(r) r("BATCHID").ToString()))
        Assert.Contains(second, log.AsEnumerable().Select(Function(r) r("BATCHID").ToString()))
    End Sub
End Class
