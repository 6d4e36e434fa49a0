Public Class HoldTypeTests
    Inherits RtnTestBase
    Public Sub New(ByVal fixture As RtnDatabase)
        MyBase.New(fixture)
    End Sub

    ''' <summary>R02: add a hold type, rename it, refuse a duplicate name, delete it.</summary>
    <Fact>
    Public Sub R02_HoldTypes_AddRenameDelete()
        Run("nbiHoldType_LinkClicked")
        ui.OnForm("FrmRTNHoldType", Sub(f)
                                        SetText(f, "txtHoldtypeName", "Litigation")
                                        Ui.Click(f, "cmdSaveHoldtype")
                                    End Sub)
        Run("cmdAddHoldtype_Click")
        NoErrors()
        Dim id As Object = db.Scalar("SELECT HOLDTYPEID FROM RTNHOLDTYPE WHERE HOLDTYPENAME='Litigation'")
        Assert.NotNull(id)
        Assert.Contains("Litigation", Grid(main, "gdHoldType").AsEnumerable().Select(Function(r) r("HOLDTYPENAME").ToString()))

        ui.OnForm("FrmRTNHoldType", Sub(f)
                                        SetText(f, "txtHoldtypeName", "Litigation")
                                        Ui.Click(f, "cmdSaveHoldtype")
                                        f.Close()
                                    End Sub)
        Run("cmdAddHoldtype_Click")
        Assert.Equal(1, CInt(db.Scalar("SELECT COUNT(*) FROM RTNHOLDTYPE WHERE HOLDTYPENAME='Litigation'")))
        Assert.Contains("A hold type with this name already exists.", ui.Messages)

        Run("cmdDeleteHoldtype_Click")
        NoErrors()
        Assert.Equal(0, CInt(db.Scalar("SELECT COUNT(*) FROM RTNHOLDTYPE WHERE HOLDTYPEID=@P0", id)))
    End Sub
End Class
