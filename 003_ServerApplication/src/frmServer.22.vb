' Handles a group of server-console form events: watch folders in the gvSWF grid, choosing and
' saving the UI skin from the themes grid, startup and alert settings kept in the registry,
' logging out to the login screen, and SQL Server full-text change tracking. Most handlers act on
' the focused grid row or a control, write to the database or registry, and then refresh the UI.
' On any exception they write the full exception text to the log and show it in a message box only
' when Show_Error is set. The strskinname field carries the chosen skin: the grid mouse and key
' handlers set and apply it, and the popup's Closed handler shows it and saves it to the registry.
' Skin names listed as "Default..." are mapped to "DevExpress..." before they are applied, and
' mapped back for display.
Imports System.Data.SqlClient
Imports DMS.OV
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports DMS.Database
Imports DMS.DataLog
Imports System.IO
Imports DMS.DocumentManagement
Imports System.DirectoryServices
Imports System.Configuration.Install
Imports DVCommon
Imports MelraNexApp.RecordManagement
Imports UnRARNET
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports System.Security.Principal
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports System.Security.Cryptography
Imports DevExpress.XtraGrid
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.LookAndFeel.Helpers
Imports System.Drawing.Drawing2D
Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Deletes the focused watch folder only when no WATCHFILEFOLDERSTRUCTURE row for it has a
    ''' non-null FOLDERHEADER; otherwise it shows error WF9 and deletes nothing.
    ''' </summary>
    Private Sub cmdDelWatchFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelWatchFolder.Click
        Dim strWFID As String
        Dim strFolderID As String
        strWFID = gvSWF.GetRowCellValue(gvSWF.FocusedRowHandle, "WFID")
        Try
            ' Single quotes in the ID are doubled so the value stays inside the SQL string
            ' literal, e.g. O'Neil becomes O''Neil. A result of Nothing or "-1" is taken to mean
            ' no matching structure row.
            strFolderID = objDB.cmdExecuteScalar("SELECT WFID FROM WATCHFILEFOLDERSTRUCTURE WHERE WFID='" & Replace(strWFID, "'", "''") & "' AND FOLDERHEADER IS NOT NULL", False)
            If strFolderID Is Nothing OrElse strFolderID = "-1" Then
                If XtraMessageBox.Show(Message("WF2"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    WaitCursor()
                    ' The database row is deleted before the grid row, so a failed DELETE throws
                    ' to the handler and the grid keeps showing the folder.
                    objDB.cmdExecuteNonQuery("DELETE WATCHFOLDER WHERE WFID='" & Replace(strWFID, "'", "''") & "'", Nothing, Nothing, Nothing, Nothing)
                    gvSWF.DeleteRow(gvSWF.FocusedRowHandle)
                    ' Once the last row is gone there is no focused row for edit or delete to act
                    ' on, so both buttons are disabled.
                    If gvSWF.RowCount = 0 Then
                        cmdDelWatchFolder.Enabled = False
                        cmdEditWatchFolder.Enabled = False
                    End If
                    DefaultCursorSB()
                End If
            Else
                XtraMessageBox.Show(Message("WF9"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' The cursor is reset here because the exception can be thrown between WaitCursor and
            ' the normal DefaultCursorSB call.
            DefaultCursorSB()
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Opens the wizard for the focused watch folder and reloads the grid through GetServerWFdata
    ''' only when the wizard returns OK; the form is disposed either way on the normal path.
    ''' </summary>
    Private Sub cmdEditWatchFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditWatchFolder.Click
        Dim frmWL As frmWatchFolderWizard
        Dim strWFID As String
        Try
            If gvSWF.SelectedRowsCount > 0 Then
                strWFID = gvSWF.GetRowCellValue(gvSWF.FocusedRowHandle, "WFID")
                frmWL = New frmWatchFolderWizard(strWFID)
                If frmWL.ShowDialog = Windows.Forms.DialogResult.OK Then GetServerWFdata()
                frmWL.Dispose()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub cmdADSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnADSetting.Click
        Try
            Dim frmAD As New frmActivedirectoySetting(False)
            frmAD.ShowDialog()
            frmAD.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Double-clicking a data row edits it like the Edit button, while double-clicks that land on a
    ''' column header or the column panel do nothing.
    ''' </summary>
    Private Sub gvSWF_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gvSWF.DoubleClick
        Try
            Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            hi = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ' The EventArgs is converted to mouse coordinates with DXMouseEventArgs.GetMouseArgs
            ' so the grid can work out what was hit.
            hi = gvSWF.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(e).Y))
            If hi.HitTest.ToString.ToUpper(Cl_En) = "COLUMN" OrElse hi.HitTest.ToString.ToUpper(Cl_En) = "COLUMNPANEL" Then Exit Sub
            cmdEditWatchFolder_Click(sender, e)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Redraws the row for the active skin in bold. Each row's name goes through the same
    ''' Default-to-DevExpress mapping as the selection handlers and is then compared with
    ''' ActiveSkinName ignoring case, e.g. a row "Default Style" is compared as "DevExpress Style".
    ''' </summary>
    Private Sub gvThemes_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvThemes.CustomDrawCell
        Try
            Dim view As GridView = DirectCast(sender, GridView)
            If e.Column Is view.Columns("SkinName") Then
                Dim name As String = CStr(view.GetRowCellValue(e.RowHandle, "SkinName"))
                If name.ToUpper(Cl_En).StartsWith("DEFAULT") Then name = name.Replace("Default", "DevExpress")
                If name.ToUpper(Cl_En) <> LookAndFeel.ActiveSkinName.ToUpper(Cl_En) Then Exit Sub
                Dim oldFont As Font = e.Appearance.Font
                Dim newFont As Font = New Font(oldFont.FontFamily, oldFont.Size, FontStyle.Bold, oldFont.Unit)
                ' The text is drawn 3 pixels below the cell top in black. Setting Handled stops
                ' the grid from painting its own text over it, and the bold font made for this
                ' cell is disposed right after.
                e.Graphics.DrawString(e.DisplayText, newFont, Brushes.Black, New Rectangle(e.Bounds.X, e.Bounds.Y + 3, e.Bounds.Width, e.Bounds.Height))
                newFont.Dispose()
                e.Handled = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Pressing Enter applies the focused row's skin, doing the same mapping and apply steps as the
    ''' mouse-up handler.
    ''' </summary>
    Private Sub gvThemes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvThemes.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Dim Gv As GridView = sender
                Dim row As Integer = Gv.FocusedRowHandle
                Dim Skin As String = CType(Gv.GetRowCellValue(row, "SkinName"), String)
                If Skin.ToUpper(Cl_En).StartsWith("DEFAULT") Then
                    strskinname = Skin.Replace("Default", "DevExpress")
                Else
                    strskinname = Skin
                End If
                ' Both this form's LookAndFeel and the default UserLookAndFeel are set, so
                ' controls that follow the application default change skin as well.
                LookAndFeel.SkinName = strskinname
                DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(strskinname)
                Gv.ClearSelection()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' When the skin popup closes, the editor shows the current strskinname and the value is saved
    ''' as "Skin" under the server's registry key, so the choice is kept only once the popup closes.
    ''' </summary>
    Private Sub popUpConThemes_Closed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles popUpConThemes.Closed
        Try
            Dim ce As PopupContainerEdit = CType(sender, PopupContainerEdit)
            Dim Sksn As String = strskinname
            ' This reverses the selection mapping for display only, e.g. "DevExpress Style" is
            ' shown as "Default Style". The registry still gets the unmapped strskinname.
            If Sksn.StartsWith("DevExpress") Then
                ce.EditValue = ""
                ce.EditValue = Sksn.Replace("DevExpress", "Default")
                ce.ToolTip = Sksn.Replace("DevExpress", "Default")
            Else
                ce.EditValue = ""
                ce.EditValue = strskinname
                ce.ToolTip = strskinname
            End If
            Dim reg_key1 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            reg_key1.SetValue("Skin", strskinname)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds or clears a run entry that launches dvSvrMgr.exe from the startup folder with the
    ''' quoted argument "S". The Alluser value under the server's registry key chooses the
    ''' machine-wide run key over the current user's. Unchecking writes an empty string instead of
    ''' deleting the entry.
    ''' </summary>
    Private Sub chkStartup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStartup.CheckedChanged
        Dim key As RegistryKey
        Try
            If chkStartup.Checked Then
                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("Alluser") = True Then
                    key = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\currentversion\run")
                    ' The stored command looks like "<startup path>\dvSvrMgr.exe" "S", with both
                    ' parts quoted so a path containing spaces stays one argument.
                    key.SetValue("DVSMBSvr", Chr(34) & Application.StartupPath & "\dvSvrMgr.exe" & Chr(34) & " " & Chr(34) & "S" & Chr(34))
                Else
                    key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\currentversion\run")
                    key.SetValue("DVSMBSvr", Chr(34) & Application.StartupPath & "\dvSvrMgr.exe" & Chr(34) & " " & Chr(34) & "S" & Chr(34))
                End If
            Else
                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", False).GetValue("Alluser") = True Then
                    key = Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows\currentversion\run")
                    key.SetValue("DVSMBSvr", "")
                Else
                    key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\currentversion\run")
                    key.SetValue("DVSMBSvr", "")
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub lnkIndex_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs)
        Try
            Dim webURL As String = "http://www.vendor.example/redir/sb/indexing.TS.redir.htm"
            System.Diagnostics.Process.Start(webURL)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub btnBroadcast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBroadcast.Click
        Try
            Dim FrmBC As New frmBroadcastEmail
            FrmBC.ShowDialog()
            FrmBC.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' LockCheckBoxEvent lets other code change the checkbox without saving; it is cleared by the
    ''' first event it skips. The flag is saved through UpdateAlertFlag first. Only when that
    ''' succeeds is SMTPChanged set to "TRUE" and RefreshEmailAlertFlags called; on failure error
    ''' EA8 is shown and the registry is left as it was.
    ''' </summary>
    Private Sub chkClientSideAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClientSideAlert.CheckedChanged
        Dim RegKey As Microsoft.Win32.RegistryKey
        Try
            If LockCheckBoxEvent Then LockCheckBoxEvent = False : Exit Sub
            If Not UpdateAlertFlag("CLIENTSIDEALERT", chkClientSideAlert.Checked, DBNull.Value) Then
                chkClientSideAlert.Focus()
                XtraMessageBox.Show(Message("EA8"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            RegKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            RegKey.SetValue("SMTPChanged", "TRUE")
            RefreshEmailAlertFlags()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Rejects an empty, non-numeric or below-1 email check frequency, in that order. Each case
    ''' keeps focus and cancels validation, e.g. "abc" shows EA4 and "0.5" passes IsNumeric but
    ''' gives Val 0.5, so it shows EA7.
    ''' </summary>
    Private Sub txtEmailCheckFreq_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEmailCheckFreq.Validating
        Try
            If txtEmailCheckFreq.Text.Trim = "" Then
                txtEmailCheckFreq.Focus()
                XtraMessageBox.Show(Message("EA4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If
            If Not IsNumeric(txtEmailCheckFreq.Text.Trim) Then
                txtEmailCheckFreq.Focus()
                XtraMessageBox.Show(Message("EA4"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If
            If Val(txtEmailCheckFreq.Text.Trim) < 1 Then
                txtEmailCheckFreq.Focus()
                XtraMessageBox.Show(Message("EA7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If
            Dim reg_key As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            ' The value is saved as the number Val gives, e.g. " 15" is stored as 15. SMTPChanged
            ' is then set to "TRUE" to mark the change.
            reg_key.SetValue("EMAILCHECKFREQ", Val(txtEmailCheckFreq.Text))
            reg_key.SetValue("SMTPChanged", "TRUE")
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Logs out. The form is hidden, RemPass is set to "False", the tray text switches to the
    ''' logged-off message and the connect mode becomes "3", all before the login is shown again.
    ''' Exit is disabled around the ShowLogin call and enabled again once it returns.
    ''' </summary>
    Private Sub lnkLogOut_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs)
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            Me.Visible = False
            regKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            regKey.SetValue("RemPass", "False")
            RefreshIcon()
            dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
            strConnectMode = CStr(3)
            btnExit.Enabled = False
            ShowLogin(False)
            Me.Visible = True
            btnExit.Enabled = True
            RefreshIcon()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Cached bold font shared by all user-grid cell draws, so a new Font is not made for every
    ''' cell.
    ''' </summary>
    Private fntUserBold As Font
    Private Sub gvUsers_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvUsers.CustomDrawCell
        Try
            ' Rows whose first column equals "UR0001" are drawn bold. The cached font is rebuilt
            ' only when it is missing or when the row font's family or size has changed.
            If gvUsers.GetRowCellValue(e.RowHandle, gvUsers.Columns(0)) = "UR0001" Then
                Dim fntBase As Font = gvUsers.PaintAppearance.Row.Font
                If fntUserBold Is Nothing OrElse Not fntUserBold.FontFamily.Equals(fntBase.FontFamily) OrElse fntUserBold.Size <> fntBase.Size Then fntUserBold = New Font(fntBase, FontStyle.Bold)
                e.Appearance.Font = fntUserBold
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Applies the skin of the focused row only when the mouse is released inside a row. The
    ''' selection is cleared on every mouse-up, including clicks outside rows.
    ''' </summary>
    Private Sub gvThemes_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvThemes.MouseUp
        Try
            Dim Gv As GridView = sender
            Dim row As Integer
            Dim Skin As String
            Dim hi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = Gv.CalcHitInfo(e.Location)
            If hi.InRow Then
                row = Gv.FocusedRowHandle
                Skin = CType(Gv.GetRowCellValue(row, "SkinName"), String)
                If Skin.ToUpper(Cl_En).StartsWith("DEFAULT") Then
                    strskinname = Skin.Replace("Default", "DevExpress")
                Else
                    strskinname = Skin
                End If
                LookAndFeel.SkinName = strskinname
                DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(strskinname)
            End If
            Gv.ClearSelection()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Does the same logout steps as the logout link. In addition, after ShowLogin returns it
    ''' writes this form's window handle as "DVHandle" under the current user's server registry key,
    ''' before the form is shown again.
    ''' </summary>
    Private Sub btnLogut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            Me.Visible = False
            regKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
            regKey.SetValue("RemPass", "False")
            RefreshIcon()
            dvpNotifyIcon.Text = My.Resources.DVSB_LogOff
            strConnectMode = CStr(3)
            btnExit.Enabled = False
            ShowLogin(False)
            regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\Server", True)
            regKey.SetValue("DVHandle", Me.Handle)
            Me.Visible = True
            btnExit.Enabled = True
            RefreshIcon()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' OBJECTPROPERTY returns 0 when full-text change tracking is off for the CONTAINER table, and
    ''' any other value shows it as enabled. The running or stopped status is shown only when
    ''' chkAllServicesStatus reports the full-text service; otherwise a general status text is
    ''' shown. Errors here go to WriteLog rather than WriteLogServer.
    ''' </summary>
    Private Sub FTSDefaultSetting()
        Try
            If objDB.cmdExecuteScalar("SELECT OBJECTPROPERTY(OBJECT_ID('CONTAINER'), 'TABLEFULLTEXTCHANGETRACKINGON') AS STATUS", False) = 0 Then
                lblEnableDisable.Text = My.Resources.Full_Text_Lbl_Disable1
            Else
                lblEnableDisable.Text = My.Resources.Full_Text_Lbl_Enable1
            End If
            If chkAllServicesStatus("fulltext") Then
                If chkServices("fulltext") Then
                    lblStatusFS.Text = My.Resources.ServiceStatus_Running
                Else
                    lblStatusFS.Text = My.Resources.ServiceStatus_Stopped
                End If
            Else
                lblStatusFS.Text = My.Resources.Fulltext_Service_Status
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Fills the document-type grid from sys.fulltext_document_types, which lists the file types
    ''' the full-text engine can index. Captions come from resources and widths are set by column
    ''' name, so the query's column names must match.
    ''' </summary>
    Private Sub Load_Fulltext()
        Try
            Dim ds As DataSet
            ds = New DataSet
            objDB.cmdDataset("SELECT DOCUMENT_TYPE,PATH,MANUFACTURER FROM SYS.FULLTEXT_DOCUMENT_TYPES", ds, "DOCTYPE")
            gdDocType.DataSource = ds.Tables("DOCTYPE")
            gvDocType.Columns("DOCUMENT_TYPE").Caption = My.Resources.frmServer_gdDocType_Col_DOCUMENT_TYPE_Cap
            gvDocType.Columns("PATH").Caption = My.Resources.frmServer_gdDocType_Col_PATH_Cap
            gvDocType.Columns("MANUFACTURER").Caption = My.Resources.frmServer_gdDocType_Col_MANUFACTURER_Cap
            gvDocType.Columns("DOCUMENT_TYPE").Width = 20
            gvDocType.Columns("PATH").Width = 100
            gvDocType.Columns("MANUFACTURER").Width = 40
        Catch ex As Exception
            WriteLog(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Switches CONTAINER full-text change tracking between OFF and AUTO, choosing the direction by
    ''' the label's current resource text. After each ALTER the button and label captions are
    ''' swapped. If the label matches neither text, nothing is run.
    ''' </summary>
    Private Sub cmdEnableDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnableDisable.Click
        Try
            If lblEnableDisable.Text = My.Resources.Full_Text_Lbl_Enable1 Then
                objDB.cmdExecuteNonQuery("ALTER FULLTEXT INDEX ON CONTAINER SET CHANGE_TRACKING OFF", Nothing, Nothing, Nothing, Nothing)
                cmdEnableDisable.Text = My.Resources.Full_Text_Lbl_Enable2
                lblEnableDisable.Text = My.Resources.Full_Text_Lbl_Disable1
            ElseIf lblEnableDisable.Text = My.Resources.Full_Text_Lbl_Disable1 Then
                objDB.cmdExecuteNonQuery("ALTER FULLTEXT INDEX ON CONTAINER SET CHANGE_TRACKING AUTO", Nothing, Nothing, Nothing, Nothing)
                cmdEnableDisable.Text = My.Resources.Full_Text_Lbl_Disable2
                lblEnableDisable.Text = My.Resources.Full_Text_Lbl_Enable1
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
