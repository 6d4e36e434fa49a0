''' <summary>The Settings group of the navigation bar: fiscal years, custom fields, circulation, security, e-mail template.</summary>
Public Class SettingsTests
    Inherits RtnTestBase
    Public Sub New(ByVal fixture As RtnDatabase)
        MyBase.New(fixture)
    End Sub

    ''' <summary>R10: a fiscal year ends one day before a year after it starts; it is refused as a duplicate and deleted.</summary>
    <Fact>
    Public Sub R10_FiscalYear_AddAndDelete()
        Run("nbiFicalYear_LinkClicked")
        ui.OnForm("frmRTNYearDefinition", Sub(f)
                                              SetText(f, "txtYearLable", "FY July")
                                              SetValue(f, "dtStartdate", New Date(2020, 7, 1))
                                              Ui.Click(f, "cmdSaveYearDef")
                                          End Sub)
        Run("cmdAddYear_Click")
        NoErrors()
        Dim row As DataTable = db.Table("SELECT YEARTYPEID, STARTDATE, ENDDATE FROM RTNYEARTYPE WHERE YEARLABEL='FY July'")
        Assert.Equal(1, row.Rows.Count)
        Assert.Equal(New Date(2020, 7, 1), CDate(row.Rows(0)("STARTDATE")).Date)
        Assert.Equal(New Date(2021, 6, 30), CDate(row.Rows(0)("ENDDATE")).Date)
        Assert.Contains("FY July", Grid(main, "gdYearDefinition").AsEnumerable().Select(Function(r) r("YEARLABEL").ToString()))

        ui.OnForm("frmRTNYearDefinition", Sub(f)
                                              SetText(f, "txtYearLable", "FY July")
                                              SetValue(f, "dtStartdate", New Date(2020, 1, 1))
                                              Ui.Click(f, "cmdSaveYearDef")
                                              f.Close()
                                          End Sub)
        Run("cmdAddYear_Click")
        Assert.Contains("A fiscal year with this label already exists.", ui.Messages)

        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, "gvYearDefinition")
        gv.FocusedRowHandle = Grid(main, "gdYearDefinition").AsEnumerable().ToList().FindIndex(Function(r) r("YEARLABEL").ToString() = "FY July")
        Run("cmdDeleteFY_Click")
        NoErrors()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNYEARTYPE WHERE YEARLABEL='FY July'")))
    End Sub

    ''' <summary>R11: a static custom field with its value list, then a required text field; both listed in order.
    ''' (The create dialog's Load logs an error of its own: its type radio handler clears a value table not made yet.)</summary>
    <Fact>
    Public Sub R11_CustomFieldDefinitions()
        Run("nbiCustomFields_LinkClicked")
        ui.OnForm("FrmRTNCustomFieldsValue", Sub(f)
                                                 SetText(f, "txtcustomfield", "Department")
                                                 CType(Ui.Ctl(f, "rdgCF"), DevExpress.XtraEditors.RadioGroup).SelectedIndex = 1
                                                 For Each v As String In {"Finance", "Legal"}
                                                     SetText(f, "txtValue", v)
                                                     Ui.Click(f, "cmdAdd")
                                                 Next
                                                 Ui.Click(f, "cmdSave")
                                             End Sub)
        Run("cmdNewCF_Click")
        Dim id As Object = db.Scalar("SELECT CUSTFIELDID FROM RTNCUSTOMFIELDS WHERE CFNAME='Department'")
        Assert.NotNull(id)
        Assert.Equal({"Finance", "Legal"}, db.Table("SELECT CUSTFIELDVALUE FROM RTNCUSTFIELDVALUES WHERE CUSTFIELDID=@P0 ORDER BY CUSTFIELDVALUE", id).AsEnumerable().Select(Function(r) r(0).ToString()).ToArray())

        ui.OnForm("FrmRTNCustomFieldsValue", Sub(f)
                                                 SetText(f, "txtcustomfield", "Box Label")
                                                 CType(Ui.Ctl(f, "cmbData"), DevExpress.XtraEditors.ComboBoxEdit).SelectedIndex = 0
                                                 CType(Ui.Ctl(f, "Chkrequired"), DevExpress.XtraEditors.CheckEdit).Checked = True
                                                 Ui.Click(f, "cmdSave")
                                             End Sub)
        Run("cmdNewCF_Click")
        Dim t As DataTable = db.Table("SELECT CFDATATYPE, CFREQUIRED FROM RTNCUSTOMFIELDS WHERE CFNAME='Box Label'")
        Assert.Equal("TEXT", t.Rows(0)("CFDATATYPE").ToString().ToUpper())
        Assert.True(CBool(t.Rows(0)("CFREQUIRED")))
        Assert.Equal({"Department", "Box Label"}, Grid(main, "gdCustomFields").AsEnumerable().Select(Function(r) r("CFNAME").ToString()).Where(Function(n) n = "Department" OrElse n = "Box Label").ToArray())
    End Sub

    ''' <summary>R11: Move up and Move down reorder the custom fields in the grid shown as in the database.</summary>
    <Fact>
    Public Sub R11_CustomFieldMoveUpDown()
        For Each f As String() In {({"CF0951", "Aisle"}), ({"CF0952", "Bay"}), ({"CF0953", "Shelf"})}
            db.Exec("INSERT INTO RTNCUSTOMFIELDS (CUSTFIELDID, CFNAME, CFDATATYPE, CFFLAG, CFREQUIRED, CFORDER) VALUES (@P0, @P1, 'TEXT', '1', 0, @P2)", f(0), f(1), 900 + CInt(f(0).Substring(4)))
        Next
        Run("nbiCustomFields_LinkClicked")
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, "gvCustomFields")
        gv.FocusedRowHandle = gv.RowCount - 1
        For Each button As String In {"cmdMoveUpCF", "cmdMoveUpCF", "cmdMoveDownCF"}
            Ui.Click(main, button)
        Next
        Ui.Pump(200)
        Dim shown As DataGridView = CType(Ui.Ctl(main, "gdCustomFields"), Control).Controls.OfType(Of DataGridView)().First()
        Dim names As String() = shown.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("colCFNAME").FormattedValue)).ToArray()
        Assert.Equal({"Aisle", "Shelf", "Bay"}, names.Skip(names.Length - 3).ToArray())
        Assert.Equal({"Aisle", "Shelf", "Bay"}, db.Table("SELECT CFNAME FROM RTNCUSTOMFIELDS WHERE CUSTFIELDID LIKE 'CF095%' ORDER BY CFORDER").AsEnumerable().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    ''' <summary>R07: a check-out user is added, refused twice, deleted; the due time is saved at once.</summary>
    <Fact>
    Public Sub R07_CirculationSettings()
        Run("nbiSettings_LinkClicked")
        ui.OnForm("frmRTNCOUser", Sub(f)
                                      SetText(f, "txtUser", "Pat Borrower")
                                      SetText(f, "txtEmail", "pat@example.test")
                                      SetText(f, "txtPhone", "555-0100")
                                      Ui.Click(f, "cmdSave")
                                  End Sub)
        Run("cmdCOAddUsers_Click")
        NoErrors()
        Assert.Equal("pat@example.test", db.Scalar("SELECT COUSEREMAIL FROM RTNCOUSERLIST WHERE COUSERNAME='Pat Borrower'"))
        ui.OnForm("frmRTNCOUser", Sub(f)
                                      SetText(f, "txtUser", "Pat Borrower")
                                      Ui.Click(f, "cmdSave")
                                      f.Close()
                                  End Sub)
        Run("cmdCOAddUsers_Click")
        Assert.Contains("A user with this name already exists.", ui.Messages)

        SetValue(main, "spnCODueTime", 14D)
        Ui.Pump(100)
        Assert.Equal("14", db.Scalar("SELECT TAGPARAM FROM SERVERSETTINGS WHERE TAGNAME='RTNCOUDUETIME'").ToString())

        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Ui.Ctl(main, "gvCOUsers")
        gv.FocusedRowHandle = Grid(main, "gdCOUsers").AsEnumerable().ToList().FindIndex(Function(r) r("COUSERNAME").ToString() = "Pat Borrower")
        Run("cmdCODeleteUsers_Click")
        NoErrors()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNCOUSERLIST WHERE COUSERNAME='Pat Borrower' AND DELETEFLAG=1")))
    End Sub

    ''' <summary>R08: the reminder template is saved with its placeholders.</summary>
    <Fact>
    Public Sub R08_EmailTemplate()
        Run("nbiSettings_LinkClicked")
        ui.OnForm("frmRTNEmailTemplate", Sub(f)
                                             SetText(f, "txtFromName", "Records Office")
                                             SetText(f, "txtFromEmail", "records@example.test")
                                             SetText(f, "txtSubject", "Records due")
                                             CType(Ui.Ctl(f, "txtBody"), DevExpress.XtraRichEdit.RichEditControl).Text = "Dear "
                                             Ui.Invoke(f, "txtBody_Enter", Nothing, EventArgs.Empty)
                                             Ui.Invoke(f, "btnName_Click", Nothing, EventArgs.Empty)
                                             Ui.Click(f, "btnSave")
                                         End Sub)
        Run("cmdEmailTemplate_Click")
        NoErrors()
        Dim t As DataTable = db.Table("SELECT FROMNAME, FROMEMAIL, EMAILSUBJECT, EMAILBODY FROM EMAILTEMPLATE WHERE TEMPLATETYPE=1")
        Assert.Equal("records@example.test", t.Rows(0)("FROMEMAIL"))
        Assert.Equal("Records due", t.Rows(0)("EMAILSUBJECT"))
        Assert.Contains("USER_NAME", t.Rows(0)("EMAILBODY").ToString())
    End Sub

    ''' <summary>R12: rights given to a user are stored as the six-flag string and read back by RTNAPPLICATIONRIGHT.</summary>
    <Fact>
    Public Sub R12_SecurityRights()
        db.Exec("IF NOT EXISTS (SELECT 1 FROM USERMASTER WHERE USERID='UR0009') INSERT INTO USERMASTER (USERID, USERNAME, FULLNAME, EMAIL, AUTHENTICATION, ACTIVE, DELFLAG, LOGIN) VALUES ('UR0009', 'clerk', 'Records Clerk', '', 0, 1, '1', '0')")
        Run("nbiRTNSecurity_LinkClicked")
        ui.OnForm("FrmRTNSecurity", Sub(f)
                                        Dim users As DevExpress.XtraEditors.ImageListBoxControl = Ui.Ctl(f, "ilbxUser")
                                        users.SelectedIndex = Enumerable.Range(0, users.ItemCount).First(Function(i) users.GetItemText(i).Contains("clerk") OrElse users.GetItemText(i).Contains("Records Clerk"))
                                        Ui.Invoke(f, "ilbxUser_Click", users, EventArgs.Empty)
                                        Dim rights As DevExpress.XtraEditors.CheckedListBoxControl = Ui.Ctl(f, "clbxRTNRight")
                                        rights.SetItemChecked(0, True)
                                        rights.SetItemChecked(2, True)
                                        Ui.Click(f, "cmdSave")
                                    End Sub)
        Run("cmdAddRTNSecurity_Click")
        NoErrors()
        Assert.Equal("101000", db.Scalar("SELECT RTNRIGHT FROM USERMASTER WHERE USERID='UR0009'").ToString())
        Assert.NotEqual(0, CInt(db.Scalar("EXEC RTNAPPLICATIONRIGHT @UID='UR0009', @RTNRIGHTFLAG=3")))
        Assert.Equal(0, CInt(db.Scalar("EXEC RTNAPPLICATIONRIGHT @UID='UR0009', @RTNRIGHTFLAG=4")))
    End Sub
End Class
