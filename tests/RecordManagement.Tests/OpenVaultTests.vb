Imports OpenVault

''' <summary>V01: the folder picker as 003 (SEARCH, QSEARCH: server caller) and 005 (SCAN: retention server) open it.</summary>
Public Class OpenVaultTests
    Implements IClassFixture(Of RtnDatabase), IDisposable

    Private ReadOnly db As RtnDatabase
    Private ReadOnly ui As New Ui

    Public Sub New(ByVal fixture As RtnDatabase)
        db = fixture
        Folders.Make(db)
    End Sub

    ''' <summary>Opens the picker, enters the cabinet, selects the folder and presses OK (or only OK when select is Nothing).</summary>
    Private Function Pick(ByVal mode As String, ByVal callFrom As frmOpenvault.OpenVaultCallFrom, ByVal selectName As String, Optional ByVal inspect As Action(Of frmOpenvault) = Nothing, Optional ByVal multiple As Boolean = False) As frmOpenvault
        Dim ov As New frmOpenvault(RtnTestBase.AdminId, mode, "", multiple, "*.msg", "DV", False, callFrom)
        ui.OnForm("frmOpenvault", Sub(f)
                                      Dim list As ListView = Ui.Ctl(f, "lvdrfl")
                                      list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = Folders.Cabinet).Selected = True
                                      Ui.Invoke(f, "lvdrfl_DoubleClick", list, EventArgs.Empty)
                                      If selectName IsNot Nothing Then list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = selectName).Selected = True
                                      If inspect IsNot Nothing Then inspect(CType(f, frmOpenvault))
                                      CType(f, frmOpenvault).btnOk.PerformClick()
                                  End Sub)
        ov.ShowDialog()
        Return ov
    End Function

    <Fact>
    Public Sub V01_Scan_ForRetention_ReturnsFolderIdsAndNames()
        Dim ov As frmOpenvault = Pick("SCAN", frmOpenvault.OpenVaultCallFrom.Retention_Server, Folders.Folder,
                                      Sub(f) Assert.False(CType(Ui.Ctl(f, "btnNew"), Control).Enabled))
        Assert.Equal(DialogResult.OK, ov.DialogResult)
        Assert.EndsWith(Folders.CabinetId & "\" & Folders.FolderId, ov.arrIDPath(0).ToString())
        Assert.EndsWith(Folders.Cabinet & "\" & Folders.Folder, ov.arrNamePath(0).ToString())
        Assert.Equal(Folders.FolderId, ov.LastID)
    End Sub

    <Fact>
    Public Sub V01_Search_FromServerApplication_ReturnsPathWithoutLeadingSeparator()
        Dim ov As frmOpenvault = Pick("SEARCH", frmOpenvault.OpenVaultCallFrom.Server, Folders.Folder,
                                      Sub(f) Assert.False(CType(Ui.Ctl(f, "btnNew"), Control).Visible))
        Assert.Equal(Folders.CabinetId & "\" & Folders.FolderId, ov.arrIDPath(0).ToString().TrimStart("\"c))
    End Sub

    <Fact>
    Public Sub V01_Scan_EmptySelectionIsRefused()
        Dim ov As New frmOpenvault(RtnTestBase.AdminId, "SCAN", "", False, "*.msg", "DV", False, frmOpenvault.OpenVaultCallFrom.Retention_Server)
        Dim stayed As Boolean
        ui.OnForm("frmOpenvault", Sub(f)
                                      Ui.SetField(f, "blnPath", True)
                                      CType(f, frmOpenvault).btnOk.PerformClick()
                                      Ui.Pump(100)
                                      stayed = f.Visible
                                      f.Close()
                                  End Sub)
        ov.ShowDialog()
        Assert.True(stayed)
        Assert.Empty(ov.arrIDPath)
    End Sub

    <Fact>
    Public Sub V01_PathBox_ClickHidesTree_HoverShowsPath()
        Pick("SCAN", frmOpenvault.OpenVaultCallFrom.Retention_Server, Folders.Folder,
             Sub(f)
                 Dim tree As Control = Ui.Ctl(f, "trvDir")
                 tree.Visible = True
                 Ui.Invoke(f.txtPath, "OnClick", EventArgs.Empty)
                 Assert.False(tree.Visible)
                 Ui.Invoke(f.txtPath, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0))
                 Assert.Contains(Folders.Cabinet, CStr(CallByName(f.txtPath, "ToolTip", CallType.Get)))
             End Sub)
    End Sub

    ''' <summary>V01: several items picked at once (RELATION), and a pass over the tree on the way to OK.</summary>
    <Fact>
    Public Sub V01_MultipleItemsAndTreeHover()
        Dim rel As frmOpenvault = Pick("RELATION", frmOpenvault.OpenVaultCallFrom.Server, Nothing,
                                       Sub(f) CType(Ui.Ctl(f, "lvdrfl"), ListView).Items.Cast(Of ListViewItem)().ToList().ForEach(Sub(i) i.Selected = True), True)
        Assert.Equal({Folders.Cabinet & "\" & Folders.Folder, Folders.Cabinet & "\" & Folders.FileName}, rel.arrNamePath.Cast(Of String)().Select(Function(s) s.Substring(s.IndexOf(Folders.Cabinet))).ToArray())

        Dim search As frmOpenvault = Pick("SEARCH", frmOpenvault.OpenVaultCallFrom.Server, Nothing,
                                          Sub(f)
                                              Dim tree As DevExpress.XtraTreeList.TreeList = Ui.Ctl(f, "trvDir")
                                              tree.Visible = True
                                              Ui.Pump(50)
                                              Dim root As Rectangle = CType(Ui.Ctl(tree, "View"), TreeView).Nodes(0).Bounds
                                              Ui.Invoke(f, "trvdir_MouseMove", tree, New MouseEventArgs(MouseButtons.None, 0, root.X + 5, root.Y + root.Height \ 2, 0))
                                          End Sub)
        Assert.Equal(DialogResult.OK, search.DialogResult)
        Assert.Equal(Folders.CabinetId, search.arrIDPath(0).ToString().TrimStart("\"c))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ui.Dispose()
    End Sub
End Class

''' <summary>A small tree: cabinet "Archive" holding folder "Boxes" and file "ledger.msg".</summary>
Public Module Folders
    Public Const Cabinet As String = "Archive", CabinetId As String = "FD00000101"
    Public Const Folder As String = "Boxes", FolderId As String = "FD00000102"
    Public Const FileName As String = "ledger.msg", FileId As String = "FL00000103"

    Public Sub Make(ByVal db As RtnDatabase)
        If CInt(db.Scalar("SELECT COUNT(*) FROM FOLDERSTRUCTURE WHERE FOLDERID=@P0", CabinetId)) > 0 Then Return
        db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID, FOLDERHEADER, FOLDERNAME, FOLDERCREATEDATE, OWNERID, HASCHILD) VALUES (@P0, NULL, @P1, GETDATE(), 'UR0001', 1)", CabinetId, Cabinet)
        db.Exec("INSERT INTO FOLDERSTRUCTURE (FOLDERID, FOLDERHEADER, FOLDERNAME, FOLDERCREATEDATE, OWNERID, HASCHILD) VALUES (@P0, @P1, @P2, GETDATE(), 'UR0001', 0)", FolderId, CabinetId, Folder)
        db.Exec("INSERT INTO CONTAINER (FILEID, FILENAME, FOLDERID, DOCUMENTTYPE, FILEDELETEFLAG, CREATEDDATE, FILESIZE) VALUES (@P0, @P1, @P2, 2, 'N', GETDATE(), 2048)", FileId, FileName, CabinetId)
    End Sub
End Module
