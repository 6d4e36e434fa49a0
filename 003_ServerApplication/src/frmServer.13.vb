' Lets an administrator maintain profiles and properties (indexes) in two grids, log out of or
' back in to the server, control the OCR Windows service, delete folder trees, rewrite paths
' inside an alias file and activate OCR. Add and edit buttons open a modal dialog. After an add,
' the grid is reloaded from the database and the new row is found by name. After an edit, only the
' focused row's cells are patched from the dialog's fields. Deletes first run COUNT queries
' against tables that reference the row, and these counts decide whether to refuse or how to
' prompt. Option Strict Off allows the implicit conversions used throughout, such as grid cell
' values into String and scalar results into Integer.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Text
Imports System.Threading
Imports DevExpress.XtraEditors

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Each add or edit creates a new dialog and disposes it when the handler is done, so the field
    ''' only holds the dialog while its handler runs.
    ''' </summary>
    Dim frmobjProfile As frmAddProfile 'Add profile form
    Dim frmobjProperties As frmAddProperties 'Add porperty form
    ''' <summary>
    ''' Reloaded from the PROPERTIES table whenever a dialog reports that properties changed, and
    ''' then rebound as the property grid's data source.
    ''' </summary>
    Dim dsProperty As DataSet
    ''' <summary>
    ''' Set by cmdDeleteProf_Click from the focused profile row's first column, and used in its
    ''' COUNT queries and in the delete procedure call.
    ''' </summary>
    Dim strProfID As String
    ''' <summary>
    ''' Set on MouseUp in either grid and read by the DoubleClick handlers to hit-test the last
    ''' click position.
    ''' </summary>
    Dim pt As Point

    'cmdAddProf_Click
    Private Sub cmdAddProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddProf.Click
        Dim CreatedProfileName As String = ""

        Try
            ' Mode 0 with a placeholder id opens the dialog for creating a profile;
            ' cmdEditProf_Click passes 1 and the real PROFILEID to edit one.
            frmobjProfile = New frmAddProfile(0, "PF0000")
            frmobjProfile.Text = DVCommon.ModMain.strDVTitleServer & " - " & My.Resources.Title_CreateProfile

            frmobjProfile.ShowDialog()

            If frmobjProfile.DialogResult = Windows.Forms.DialogResult.OK Then

                ' The whole grid is re-queried instead of adding a row locally, so the new row
                ' carries the PROFILEID that the database assigned.
                dsProfile = New DataSet
                dsProfile = objDB.cmdDataset("SELECT PROFILEID,PROFILENAME, PROFILEDESC FROM PROFILE")
                gdProfile.DataSource = dsProfile.Tables(0)

                gvProfile.RefreshData()
                gdProfile.Focus()
                gvProfile.MoveFirst()
                CreatedProfileName = frmobjProfile.STRPROFNM_final

            End If

            ' This is checked outside the OK branch, so properties the profile dialog added are
            ' shown even if that dialog was then cancelled.
            If frmobjProfile.PropAdded = True Then

                dsProperty = New DataSet

                dsProperty = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE FROM PROPERTIES")
                gdProperty.DataSource = dsProperty.Tables(0)
                gvProfile.RefreshData()
            End If


            frmobjProfile.Dispose()

            If gvProfile.SelectedRowsCount > 0 Then
                cmdEditProp.Enabled = True
                cmdDelProp.Enabled = True
            End If

            gvProperty.MoveFirst()
            ' Refocuses the row whose PROFILENAME matches the name the dialog reports as saved,
            ' because the reload and MoveFirst leave focus on the first row.
            gvProfile.FocusedRowHandle = gvProfile.LocateByValue("PROFILENAME", CreatedProfileName)

        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    'cmdEditProf_Click
    Private Sub cmdEditProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditProf.Click
        Dim ProfName, ProfDesc As String
        Dim rowIndex As Integer

        Try
            If gvProfile.SelectedRowsCount > 0 Then
                ' The focused handle is saved before the dialog opens and restored at the end, so
                ' focus returns to the edited row.
                rowIndex = gvProfile.FocusedRowHandle
                frmobjProfile = New frmAddProfile(1, gvProfile.GetRowCellValue(gvProfile.FocusedRowHandle, gvProfile.Columns("PROFILEID")))
                frmobjProfile.Text = DVCommon.ModMain.strDVTitleServer & " - " & My.Resources.Title_EditProfile

                If (frmobjProfile.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    ProfName = frmobjProfile.txtProfile.Text
                    ProfDesc = frmobjProfile.txtDescr.Text
                    ' Only the grid's copy of the row is updated from the dialog's text boxes; the
                    ' grid is not re-queried here.
                    gvProfile.SetRowCellValue(rowIndex, "PROFILENAME", ProfName)
                    gvProfile.SetRowCellValue(rowIndex, "PROFILEDESC", ProfDesc)
                End If

                If frmobjProfile.PropAdded = True Then

                    dsProperty = New DataSet

                    dsProperty = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE FROM PROPERTIES")
                    gdProperty.DataSource = dsProperty.Tables(0)
                    gvProfile.RefreshData()
                End If

                frmobjProfile.Dispose()
                gvProfile.FocusedRowHandle = rowIndex
            End If
        Catch ex As Exception

            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'cmdDeleteProf_Click
    Private Sub cmdDeleteProf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteProf.Click
        Dim strFolderCount As Integer
        Dim strContainerCount As Integer
        Dim strTemplateCount As Integer

        Try
            If _
                gvProfile.SelectedRowsCount > 0 Then
                strProfID = gvProfile.GetRowCellValue(gvProfile.FocusedRowHandle, gvProfile.Columns(0))
                ' The profile with this id is never deleted; the message names it using the second
                ' column of the focused row.
                If strProfID = "PF0001" Then
                    XtraMessageBox.Show(
                        String.Format(Message("PP7"),
                                      gvProfile.GetRowCellValue(gvProfile.FocusedRowHandle, gvProfile.Columns(1))),
                        DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' Each count is built by string concatenation, with single quotes in the id
                ' doubled so that the id stays inside one SQL string literal.
                strFolderCount =
                    objDB.cmdExecuteScalar("SELECT COUNT(PROFID) FROM FOLDERSTRUCTURE WHERE PROFID='" & Replace(strProfID, "'", "''") & "'",
                                           False)
                strContainerCount =
                    objDB.cmdExecuteScalar("SELECT COUNT(PROFID) FROM CONTAINER WHERE PROFID='" & Replace(strProfID, "'", "''") & "'", False)
                strTemplateCount =
                    objDB.cmdExecuteScalar(
                        "SELECT COUNT(PROFTEMPID) FROM PROFILETEMPLATE WHERE PROFILEID='" & Replace(strProfID, "'", "''") & "'", False)

                ' Both branches call the same DELPROFNEW procedure and differ only in the prompt.
                ' An unused profile gets a Yes/No question with No as the default. A profile that
                ' folders, containers or templates still refer to gets the PP1 OK/Cancel notice
                ' instead. Example: 2 containers, 0 folders and 1 template take the second branch
                ' and pass 2, 0 and the id.
                If strFolderCount = 0 And strContainerCount = 0 And strTemplateCount = 0 Then
                    If _
                        XtraMessageBox.Show(Message("PP11"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.YesNo,
                                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) =
                        Windows.Forms.DialogResult.Yes Then
                        ' Parameter names and values are matched by position: FLCNT gets the
                        ' container count, FDRCNT the folder count and PRFID the id. The template
                        ' count only chooses the prompt and is not passed on.
                        arrParam = New ArrayList
                        arrParam.Add("FLCNT")
                        arrParam.Add("FDRCNT")
                        arrParam.Add("PRFID")

                        arrValue = New ArrayList
                        arrValue.Add(strContainerCount)
                        arrValue.Add(strFolderCount)
                        arrValue.Add(strProfID)
                        objDB.storeProcedureNonQuery("DELPROFNEW", arrParam, arrValue)
                        ' The row is removed from the grid directly, and selection moves to the
                        ' first remaining row if there is one.
                        gvProfile.DeleteRow(gvProfile.FocusedRowHandle)
                        If gvProfile.RowCount > 0 Then
                            gvProfile.SelectRow(0)
                        End If
                    End If
                Else
                    If _
                        XtraMessageBox.Show(Message("PP1"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OKCancel,
                                            MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                        arrParam = New ArrayList
                        arrParam.Add("FLCNT")
                        arrParam.Add("FDRCNT")
                        arrParam.Add("PRFID")

                        arrValue = New ArrayList
                        arrValue.Add(strContainerCount)
                        arrValue.Add(strFolderCount)
                        arrValue.Add(strProfID)
                        objDB.storeProcedureNonQuery("DELPROFNEW", arrParam, arrValue)
                        gvProfile.DeleteRow(gvProfile.FocusedRowHandle)
                        If gvProfile.RowCount > 0 Then
                            gvProfile.SelectRow(0)
                        End If
                    End If
                End If
            End If

            ' Edit and delete stay enabled only while at least one profile row is left, whether or
            ' not anything was deleted.
            If gvProfile.RowCount > 0 Then
                cmdEditProf.Enabled = True
                cmdDeleteProf.Enabled = True
            Else
                cmdEditProf.Enabled = False
                cmdDeleteProf.Enabled = False
            End If

        Catch ex As Exception

            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'popLogOutIn_ItemClick
    Private Sub popLogOutIn_ItemClick(ByVal sender As System.Object,
                                      ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles popLogOutIn.ItemClick
        Try
            ' The item's caption decides the action: the log-out caption logs out, and any other
            ' caption runs the login.
            If e.Item.Caption = My.Resources.frmServer_popLogOutIn_Caption Then
                Me.Visible = False

                ' OpenSubKey returns Nothing when the key is missing, and the resulting exception
                ' ends up in the Catch below and is logged.
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("RemPass",
                                                                                                  "False")
                RefreshIcon()
                dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                strConnectMode = LoginMode.CONNECTED
            Else
                Me.Visible = False
                ' ServerLogin is expected to set strConnectMode, which is read right after the
                ' call to choose between the connected layout and the logged-out layout.
                ServerLogin(False)
                If strConnectMode = LoginMode.CONNECTED Then
                    dvpNotifyIcon.Visible = True
                    RefreshIcon()
                    dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
                    showtab_change(False, LoginMode.CONNECTED)
                    Me.Visible = True
                Else
                    showNotifyIcon()
                    strConnectMode = LoginMode.DISCONNECTED
                    RefreshIcon()
                    showtab_change(True, LoginMode.LOGOUT)
                    Me.Visible = True
                End If
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'cmdAddProp_Click
    Private Sub cmdAddProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddProp.Click
        Dim CreatedPropertynm As String = ""
        Try
            ' The constructor with no arguments opens the dialog in create mode; cmdEditProp_Click
            ' passes 1 and the PROPERTYID to edit.
            frmobjProperties = New frmAddProperties
            frmobjProperties.Text = DVCommon.ModMain.strDVTitleServer & " - " & My.Resources.Title_CreateIndex
            frmobjProperties.ShowDialog()
            If frmobjProperties.DialogResult = Windows.Forms.DialogResult.OK Then

                dsProperty = New DataSet
                dsProperty = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE FROM PROPERTIES")
                gdProperty.DataSource = dsProperty.Tables(0)
                gvProfile.RefreshData()
                gdProperty.Focus()
                CreatedPropertynm = frmobjProperties.strPropFinal

            End If


            frmobjProperties.Dispose()

            If gvProperty.SelectedRowsCount > 0 Then
                cmdEditProp.Enabled = True
                cmdDelProp.Enabled = True
            End If

            ' Focus goes to the row whose PROPERTYNAME matches the name the dialog reports as
            ' saved.
            gvProperty.FocusedRowHandle = gvProperty.LocateByValue("PROPERTYNAME", CreatedPropertynm)
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'cmdDelProp_Click
    Private Sub cmdDelProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelProp.Click
        Dim strPropertyUse As Integer
        Dim strPropertyID As String

        Try

            If gvProperty.SelectedRowsCount > 0 Then
                strPropertyID = gvProperty.GetRowCellValue(gvProperty.FocusedRowHandle, gvProperty.Columns(0))

                ' A property still linked to any profile in PROFILEPROPERTIES is refused with a
                ' warning, and nothing is deleted.
                strPropertyUse =
                    CInt(
                        objDB.cmdExecuteScalar(
                            "SELECT COUNT(PROPERTYID) FROM  PROFILEPROPERTIES WHERE PROPERTYID= '" & Replace(strPropertyID, "'", "''") &
                            "'", False))
                If strPropertyUse <> 0 Then
                    XtraMessageBox.Show(Message("PP3"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    If _
                        XtraMessageBox.Show(Message("PP12"), DVCommon.ModMain.strDVTitleServer, MessageBoxButtons.YesNo,
                                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) =
                        Windows.Forms.DialogResult.Yes Then

                        ' The three deletes run as separate statements in this order, removing the
                        ' property's values, then the property, then its folder settings. If one
                        ' of them throws, the later ones are skipped and the grid row stays.
                        objDB.cmdExecuteNonQuery("DELETE FROM PROPERTYVALUE WHERE PROPERTYID='" & Replace(strPropertyID, "'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                        objDB.cmdExecuteNonQuery("DELETE FROM PROPERTIES WHERE PROPERTYID='" & Replace(strPropertyID, "'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                        objDB.cmdExecuteNonQuery("DELETE FROM FOLDERSETTING WHERE PROPERTYID='" & Replace(strPropertyID, "'", "''") & "'", Nothing, Nothing, Nothing, Nothing)

                        ' The grid row is removed locally, so dsProperty is not re-queried after a
                        ' delete.
                        gvProperty.DeleteRow(gvProperty.FocusedRowHandle)
                        gdProperty.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'cmdEditProp_Click
    Private Sub cmdEditProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditProp.Click
        Dim rowIndex As Integer

        Try

            If gvProperty.SelectedRowsCount > 0 Then

                rowIndex = gvProperty.FocusedRowHandle
                frmobjProperties = New frmAddProperties(1, gvProperty.GetRowCellValue(gvProperty.FocusedRowHandle,
                                                                                      gvProperty.Columns(0)))
                frmobjProperties.Text = DVCommon.ModMain.strDVTitleServer & " - " & My.Resources.Title_EditIndex
                frmobjProperties.ShowDialog()

                If frmobjProperties.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' Name and description are trimmed before they go into the grid, so the grid
                    ' shows them without surrounding spaces.
                    gvProperty.SetRowCellValue(rowIndex, "PROPERTYNAME", frmobjProperties.txtProperty.Text.Trim)
                    gvProperty.SetRowCellValue(rowIndex, "PROPERTYDESC", frmobjProperties.txtDesc.Text.Trim)
                    ' A dropdown-type property shows the combo box text as its DATATYPE; every
                    ' other choice of the radio group shows "Static".
                    If frmobjProperties.rdgprop.SelectedIndex = RadioType.DROPDOWN Then
                        gvProperty.SetRowCellValue(rowIndex, "DATATYPE", frmobjProperties.cmbData.Text.Trim)
                    Else
                        gvProperty.SetRowCellValue(rowIndex, "DATATYPE", "Static")
                    End If
                End If

                frmobjProperties.Dispose()
                gvProperty.FocusedRowHandle = rowIndex
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    'This sub is use to start service OCR.
    Sub StartIndexService()
        Try
            docsOCR.Refresh()
            ' The service is started only if it is Stopped; running, paused and pending states are
            ' left as they are.
            If docsOCR.Status = ServiceControllerStatus.Stopped Then
                'If service is stop then start it
                docsOCR.Start()
                docsOCR.Refresh()
                ' ServiceController caches Status, so Refresh is needed for the loop to see the
                ' change. The loop polls every 100 ms and returns once the service reports
                ' Running or falls back to Stopped, which blocks the form until then.
                While docsOCR.Status <> ServiceControllerStatus.Running AndAlso docsOCR.Status <> ServiceControllerStatus.Stopped
                    Thread.Sleep(100)
                    docsOCR.Refresh()
                End While
            End If
        Catch objException As Exception
            DVCommon.ModMain.WriteLogServer(objException.ToString)
            If Show_Error Then
                MessageBox.Show(objException.ToString)
            End If
        End Try
    End Sub

    'This sub is use to stop services OCR.
    Sub StopIndexService()
        Try
            docsOCR.Refresh()
            ' Only a Running service is stopped, and the loop waits until it reports Stopped, for
            ' 30 seconds at most. Paused or pending states are left as they are.
            If docsOCR.Status = ServiceControllerStatus.Running Then
                'If service is start then stop it
                docsOCR.Stop()
                ' The time of the stop request bounds the wait below. The first check still sees
                ' the cached Running status, so the loop sleeps at least once before a Refresh. If
                ' 30 seconds pass, the sub returns without reporting anything, whatever the status
                ' is then.
                Dim stopAsked As DateTime = DateTime.Now
                While docsOCR.Status <> ServiceControllerStatus.Stopped AndAlso DateTime.Now - stopAsked < TimeSpan.FromSeconds(30)
                    Thread.Sleep(100)
                    docsOCR.Refresh()
                End While
            End If

        Catch objException As Exception
            DVCommon.ModMain.WriteLogServer(objException.ToString)
            If Show_Error Then
                MessageBox.Show(objException.ToString)
            End If
        End Try
    End Sub    'End of StopIndexService Sub

    'hlnkLogOut_OpenLink
    Private Sub hlnkLogOut_OpenLink(ByVal sender As System.Object,
                                    ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles _
        hlnkLogOut.OpenLink
        Try
            ' Does the same as the log-out branch of popLogOutIn_ItemClick, except that
            ' strConnectMode is left unchanged.
            Me.Visible = False
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("RemPass", "False")
            RefreshIcon()
            dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'This sub is for deleting the folder and subsequent folders recursivelly
    Private Sub DeleteFolderRep(ByVal dirName As String)
        Try

            Dim dir As DirectoryInfo
            dir = New DirectoryInfo(dirName)
            ' Nothing ever sets this flag to True, so the folder itself is always removed after
            ' its contents.
            Dim isGoingToDelete As Boolean = False
            Dim objFiles() As FileInfo
            Dim objSubFolders() As DirectoryInfo
            'Get the list of folders

            objSubFolders = dir.GetDirectories()
            'Starts the delete SubFolder  Recursivesly
            Dim i As Int16
            ' The tree is emptied depth-first: each subfolder is cleared and removed by a
            ' recursive call before this folder's own files are deleted. A failure inside a
            ' recursive call is caught and logged there, so the parent continues with its other
            ' entries.
            For i = 0 To objSubFolders.Length - 1
                DeleteFolderRep(objSubFolders(i).FullName)
            Next

            'Get the list of Files
            objFiles = dir.GetFiles()
            'Delete all the files in the folder

            For i = 0 To objFiles.Length - 1
                Try
                    ' Attributes are set to Normal first because File.Delete throws on a read-only
                    ' file. Any remaining failure for one file is ignored, so the other files are
                    ' still deleted.
                    objFiles(i).Attributes = FileAttributes.Normal
                    File.Delete(objFiles(i).FullName)
                Catch innerex As Exception
                End Try
            Next

            'Delete the folder only if it is decided to delete
            If Not isGoingToDelete Then
                dir.Attributes = FileAttributes.Normal
                ' Directory.Delete without the recursive flag throws if anything is still inside,
                ' for example a file whose delete failed above. That error is caught and logged.
                Directory.Delete(dirName)
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'Edit the firebird alias file to make an entry as created db
    Sub EditAliasFile(ByVal firebirdPath As String, ByVal oldDBPath As String, ByVal newDBPath As String)
        Dim aliasFileStream As FileStream
        Dim sr As StreamReader
        Dim sw As StreamWriter
        Try

            ' If the alias file does not exist, nothing is created and the sub returns quietly.
            If File.Exists(firebirdPath) Then
                aliasFileStream = New FileStream(firebirdPath, FileMode.OpenOrCreate)
                sr = New StreamReader(aliasFileStream)
                Dim sbuilder As New StringBuilder(sr.ReadToEnd.ToString())
                ' StringBuilder.Replace changes every exact, case-sensitive occurrence. Example:
                ' the line "db = C:\old\a.fdb" with old "C:\old\a.fdb" and new "D:\new\a.fdb"
                ' becomes "db = D:\new\a.fdb".
                sbuilder.Replace(oldDBPath, newDBPath)
                sr.Close()
                aliasFileStream.Close()
                Try
                    ' A failed delete is ignored because FileMode.Create below truncates an
                    ' existing file anyway.
                    File.Delete(firebirdPath)
                Catch ex As Exception

                End Try

                aliasFileStream = New FileStream(firebirdPath, FileMode.Create)
                sw = New StreamWriter(aliasFileStream)
                ' WriteLine appends a line break after the whole text, so the rewritten file ends
                ' with one more newline than the text it read.
                sw.WriteLine(sbuilder.ToString())
                sw.Close()
                aliasFileStream.Close()
                sbuilder = Nothing
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' The Finally closes again anything still open after an exception. Calling Close on an
            ' already closed reader, writer or stream has no effect.
            If sr IsNot Nothing Then sr.Close()
            If sw IsNot Nothing Then sw.Close()
            If aliasFileStream IsNot Nothing Then aliasFileStream.Close()
        End Try
    End Sub



    'gdProfile_DoubleClick
    Private Sub gdProfile_DoubleClick(sender As Object, e As EventArgs) Handles gdProfile.DoubleClick
        Dim info As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        info = gvProfile.CalcHitInfo(pt)
        ' Only a double-click on a data cell opens the editor; clicks on headers, indicators or
        ' empty grid space are ignored.
        If info.HitTest.ToString = "RowCell" Then
            cmdEditProf_Click(sender, e)
        End If
        info = Nothing
    End Sub

    'gdProperty_DoubleClick
    Private Sub gdProperty_DoubleClick(sender As Object, e As EventArgs) Handles gdProperty.DoubleClick
        Dim info As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        info = gvProperty.CalcHitInfo(pt)
        ' The same hit test as for profiles, using the position saved by the property grid's
        ' MouseUp.
        If info.HitTest.ToString = "RowCell" Then
            cmdEditProp_Click(sender, e)
        End If
        info = Nothing
    End Sub

    ' The mouse position of the last click on a grid, in the grid's coordinates, for the double-click hit tests above.
    Private Sub gdProfile_MouseUp(sender As Object, e As MouseEventArgs) Handles gdProfile.MouseUp
        pt = e.Location
    End Sub

    Private Sub gdProperty_MouseUp(sender As Object, e As MouseEventArgs) Handles gdProperty.MouseUp
        pt = e.Location
    End Sub

    Private Sub cmdOCRActivate_Click(sender As System.Object, e As System.EventArgs) Handles cmdOCRActivate.Click
        Try
            ' The generic activation dialog is reused for OCR with its registration group hidden;
            ' the form shrinks and the key group grows to fill the freed space.
            Dim frm As New frmActivation("OCR")
            frm.grpKey.Text = My.Resources.frmServer_frmAct_grpKey_Text1
            frm.grpRegistration.Visible = False
            frm.grpKey.Height = frm.grpKey.Height + 45
            frm.Height = frm.Height - frm.grpRegistration.Height + 40
            ' The activate button is placed 14 pixels below the key group's new height, which is
            ' measured from the top of the dialog's client area.
            frm.CmdActivate.Top = frm.grpKey.Height + 14

            frm.lblFirst.Visible = True
            frm.lblLast.Visible = True
            frm.txtFirst.Visible = True
            frm.txtLast.Visible = True

            frm.txtFirst.Top = frm.txtkey.Top + 2
            frm.lblFirst.Top = frm.txtLast.Top
            frm.txtLast.Top = frm.txtkey.Top + 2
            frm.txtkey.Top = frm.lblFirst.Top
            ' The tab order is set so the first name, last name and key are entered in that order.
            frm.txtFirst.TabIndex = 1
            frm.txtLast.TabIndex = 2
            frm.txtkey.TabIndex = 3
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' After a successful activation the button is hidden, so activation cannot be
                ' started again from this form.
                cmdOCRActivate.Visible = False
            End If
        Catch ex As Exception
            DVCommon.ModMain.WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
