Imports RecordManagement

''' <summary>
''' Each test opens the retention module as 003 does (ClsRecordMgt with FORMTYPE.Server, then
''' CallRetentionModule) and works in its main window through the handlers its controls call.
''' </summary>
Public MustInherit Class RtnTestBase
    Implements IClassFixture(Of RtnDatabase), IDisposable

    Protected ReadOnly db As RtnDatabase
    Protected ReadOnly ui As New Ui
    Protected ReadOnly main As Form
    Protected Const Admin As String = "UR0001"
    Public Const AdminId As String = Admin

    Protected Sub New(ByVal fixture As RtnDatabase, Optional ByVal userId As String = Admin)
        db = fixture
        ' Each test reads only what it logged itself.
        IO.File.Delete(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melranex", "DVClient_Log.log"))
        Dim rm As New ClsRecordMgt(Server_Application.FORMTYPE.Server, userId)
        rm.CallRetentionModule(userId)
        Ui.Pump(300)
        main = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "frmRTNRecordManagement")
        Assert.True(main IsNot Nothing, "the retention window did not open: " & RtnDatabase.ClientLog())
    End Sub

    ''' <summary>Calls a handler of the main window (nav links and buttons pass no event data they read).</summary>
    Protected Sub Run(ByVal handler As String)
        Dim m As Reflection.MethodInfo = main.GetType().GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        Ui.Invoke(main, handler, Nothing, If(m.GetParameters()(1).ParameterType Is GetType(EventArgs), EventArgs.Empty, Nothing))
        Ui.Pump(100)
    End Sub

    Protected Function Grid(ByVal owner As Object, ByVal name As String) As DataTable
        Dim ds As Object = CType(Ui.Ctl(owner, name), DevExpress.XtraGrid.GridControl).DataSource
        If TypeOf ds Is DataView Then Return CType(ds, DataView).ToTable()
        If TypeOf ds Is DataSet Then Return CType(ds, DataSet).Tables(0)
        Return CType(ds, DataTable)
    End Function

    Public Shared Sub SetText(ByVal owner As Object, ByVal name As String, ByVal text As String)
        CType(Ui.Ctl(owner, name), Control).Text = text
    End Sub

    Public Shared Sub SetValue(ByVal owner As Object, ByVal name As String, ByVal value As Object)
        CallByName(Ui.Ctl(owner, name), "EditValue", CallType.Let, value)
    End Sub

    ''' <summary>Fails with what the module logged, when it logged an error.</summary>
    Protected Sub NoErrors()
        Dim log As String = RtnDatabase.ClientLog()
        Assert.False(log.Contains("Exception"), log)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        ui.Dispose()
        IO.File.Delete(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melranex", "DVClient_Log.log"))
    End Sub
End Class
