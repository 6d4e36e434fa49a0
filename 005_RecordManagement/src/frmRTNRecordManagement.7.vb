' Holds part of the record management form: the fiscal year edit path, the retention rights grid
' for users and groups, and the check-out user list with its due time and reminder settings. Each
' area follows the same pattern. A fill method builds or reloads a bound DataTable through a
' stored procedure, then enables the edit and delete buttons only when the grid has rows. Edit and
' remove actions first check rights, then open a dialog or run a stored procedure, then call the
' fill method again. Errors are logged and shown only when show_error is set.
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DVCommon


Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

#Region "FiscalYear"


    ''' <summary>
    ''' Opens the fiscal year dialog on the focused row of gvYearDefinition. The four cell values
    ''' are passed straight to the dialog, so a grid with no focused row passes whatever
    ''' GetFocusedRowCellValue returns for no row.
    ''' </summary>
    Private Sub EditFiscalYear()
        Try
            Try
                ' This needs the EDITDELETERECORD right, not admin status as the security actions
                ' below do.
                If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                    Dim fymn As New frmRTNYearDefinition(gvYearDefinition.GetFocusedRowCellValue("YEARTYPEID"), gvYearDefinition.GetFocusedRowCellValue("YEARLABEL"), gvYearDefinition.GetFocusedRowCellValue("STARTDATE"), gvYearDefinition.GetFocusedRowCellValue("ENDDATE"))
                    ' The year list is reloaded only when the dialog returns OK, so a cancelled
                    ' edit leaves the grid unchanged.
                    If fymn.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Fill_FiscalYear()
                    End If
                    fymn.Dispose()
                Else
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                WriteLog(ex.ToString)
                If show_error Then MessageBox.Show(ex.ToString)
            End Try
        Catch ex As Exception
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Leaves the fiscal year page through the shared SelectDefaultScreen routine, the same one the
    ''' security close button uses.
    ''' </summary>
    Private Sub cmdCloseFY_Click(sender As Object, e As System.EventArgs) Handles cmdCloseFY.Click
        Try
            SelectDefaultScreen()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

#Region "Security"

    ''' <summary>
    ''' Builds dtRTNSecurity from scratch with one text column per right, binds it and hides GUID.
    ''' FillRTNSecurity relies on this running first, because it only clears and refills the
    ''' existing table.
    ''' </summary>
    Private Sub Fill_RTNSecurity()
        dtRTNSecurity = New DataTable
        Try

            ' All right columns are strings holding "Y" or "N", not booleans, so the grid shows
            ' the letters as they are.
            dtRTNSecurity.Columns.Add("GUID", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Name", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Create Records", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Edit Records", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Check Out Records", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Create Batch", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Approve Batch", System.Type.GetType("System.String"))
            dtRTNSecurity.Columns.Add("Dispose Batch", System.Type.GetType("System.String"))
            gdRTNRight.DataSource = dtRTNSecurity
            gvRTNRight.Columns("GUID").Visible = False
            FillRTNSecurity()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the rights grid from RTNGETSECURITY, called with ASSIGNED = 1. The result must hold
    ''' two tables: table 0 with USERID, USERNAME and RTNRIGHT, and table 1 with GROUPID, GROUPNAME
    ''' and GROUPRTNRIGHT. Users are added first, then groups, so groups always follow users in load
    ''' order.
    ''' </summary>
    Private Sub FillRTNSecurity()
        Try
            dtRTNSecurity.Clear()
            Dim dR As System.Data.DataRow
            Dim dsTemp As New DataSet
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("ASSIGNED")
            arrValue.Add(1)
            objDB.storeProcedureDataset("RTNGETSECURITY", dsTemp, arrParam, arrValue, Nothing, Nothing)
            For I As Integer = 0 To dsTemp.Tables(0).Rows.Count - 1
                dR = dtRTNSecurity.NewRow
                dR("GUID") = dsTemp.Tables(0).Rows(I)("USERID")
                dR("Name") = dsTemp.Tables(0).Rows(I)("USERNAME")
                ' RTNRIGHT is read as a string of at least six flag characters, one per position,
                ' from position 0 (create records) to position 5 (dispose batch). For example
                ' "101100" gives Y, N, Y, Y, N, N. The one-character substring is compared to the
                ' number 1, so only "1" yields Y. A shorter string makes Substring throw, and the
                ' catch below then stops the whole fill.
                dR("Create Records") = IIf(dsTemp.Tables(0).Rows(I)("RTNRIGHT").ToString.Substring(0, 1) = 1, "Y", "N")
                dR("Edit Records") = IIf(dsTemp.Tables(0).Rows(I)("RTNRIGHT").ToString.Substring(1, 1) = 1, "Y", "N")
                dR("Check Out Records") = IIf(dsTemp.Tables(0).Rows(I)("RTNRIGHT").ToString.Substring(2, 1) = 1, "Y", "N")
                dR("Create Batch") = IIf(dsTemp.Tables(0).Rows(I)("RTNRIGHT").ToString.Substring(3, 1) = 1, "Y", "N")
                dR("Approve Batch") = IIf(dsTemp.Tables(0).Rows(I)("RTNRIGHT").ToString.Substring(4, 1) = 1, "Y", "N")
                dR("Dispose Batch") = IIf(dsTemp.Tables(0).Rows(I)("RTNRIGHT").ToString.Substring(5, 1) = 1, "Y", "N")
                dtRTNSecurity.Rows.Add(dR)
            Next
            For I As Integer = 0 To dsTemp.Tables(1).Rows.Count - 1
                dR = dtRTNSecurity.NewRow
                ' Group rows share the GUID column with user rows, so the drawing and edit code
                ' tell them apart only by the ID text.
                dR("GUID") = dsTemp.Tables(1).Rows(I)("GROUPID")
                dR("Name") = dsTemp.Tables(1).Rows(I)("GROUPNAME")
                ' GROUPRTNRIGHT is decoded with the same six-position layout as the user rights
                ' above.
                dR("Create Records") = IIf(dsTemp.Tables(1).Rows(I)("GROUPRTNRIGHT").ToString.Substring(0, 1) = 1, "Y", "N")
                dR("Edit Records") = IIf(dsTemp.Tables(1).Rows(I)("GROUPRTNRIGHT").ToString.Substring(1, 1) = 1, "Y", "N")
                dR("Check Out Records") = IIf(dsTemp.Tables(1).Rows(I)("GROUPRTNRIGHT").ToString.Substring(2, 1) = 1, "Y", "N")
                dR("Create Batch") = IIf(dsTemp.Tables(1).Rows(I)("GROUPRTNRIGHT").ToString.Substring(3, 1) = 1, "Y", "N")
                dR("Approve Batch") = IIf(dsTemp.Tables(1).Rows(I)("GROUPRTNRIGHT").ToString.Substring(4, 1) = 1, "Y", "N")
                dR("Dispose Batch") = IIf(dsTemp.Tables(1).Rows(I)("GROUPRTNRIGHT").ToString.Substring(5, 1) = 1, "Y", "N")
                dtRTNSecurity.Rows.Add(dR)
            Next

            gdRTNRight.DataSource = dtRTNSecurity
            ' Captions are set after each reload from resource strings, while the columns
            ' themselves keep their fixed English names used as keys everywhere else.
            gvRTNRight.Columns("Name").Caption = My.Resources.gvRTNRight_User_Group_Cap

            gvRTNRight.Columns("Create Records").Caption = My.Resources.gvRTNRight_Create_Records_Cap
            gvRTNRight.Columns("Edit Records").Caption = My.Resources.gvRTNRight_Edit_Records_Cap
            gvRTNRight.Columns("Check Out Records").Caption = My.Resources.gvRTNRight_Check_Out_Records_Cap
            gvRTNRight.Columns("Create Batch").Caption = My.Resources.gvRTNRight_Create_Batch_Cap
            gvRTNRight.Columns("Approve Batch").Caption = My.Resources.gvRTNRight_Approve_Batch_Cap
            gvRTNRight.Columns("Dispose Batch").Caption = My.Resources.gvRTNRight_Dispose_Batch_Cap
            ' Edit and remove need a focused row, so they are disabled when the reload leaves the
            ' grid empty.
            If gvRTNRight.RowCount > 0 Then
                cmdEditRTNSecurity.Enabled = True
                cmdRemoveRTNSecurity.Enabled = True
            Else
                cmdEditRTNSecurity.Enabled = False
                cmdRemoveRTNSecurity.Enabled = False
            End If
            dsTemp.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only admins may add a rights entry. The grid is reloaded after the dialog closes whatever
    ''' its result, so the dialog does not need to report success.
    ''' </summary>
    Private Sub cmdAddRTNSecurity_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddRTNSecurity.Click

        Try
            If blnIsAdmin Then
                Dim fsn As New FrmRTNSecurity()
                fsn.ShowDialog()
                fsn.Dispose()
                FillRTNSecurity()
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The button and a double-click on the grid both go through EditSecurity, so the admin check
    ''' lives in one place.
    ''' </summary>
    Private Sub cmdEditRTNSecurity_Click(sender As Object, e As System.EventArgs) Handles cmdEditRTNSecurity.Click
        Try
            EditSecurity()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the focused row's rights by calling RTNSETSECURITY with RIGHT set to DBNull. The
    ''' entry is chosen by its GUID, which can be a user or a group ID.
    ''' </summary>
    Private Sub cmdRemoveRTNSecurity_Click(sender As System.Object, e As System.EventArgs) Handles cmdRemoveRTNSecurity.Click
        arrParam = New ArrayList
        arrValue = New ArrayList
        Dim blnTran As Boolean
        Try
            If blnIsAdmin Then
                ' The confirm box defaults to No (Button2), so pressing Enter does not remove the
                ' entry.
                If (DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT61"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes) Then
                    arrParam.Add("ID")
                    arrValue.Add(gvRTNRight.GetFocusedRowCellValue("GUID"))
                    arrParam.Add("RIGHT")
                    arrValue.Add(DBNull.Value)
                    Try
                        ' A transaction is opened only when objDB has none. blnTran records
                        ' whether this method owns it, so the method never commits or rolls back
                        ' an outer caller's transaction.
                        If Not objDB.blnTran Then
                            objDB.BeginTran()
                            blnTran = True
                        Else
                            blnTran = False
                        End If
                        objDB.storeProcedureNonQuery("RTNSETSECURITY", arrParam, arrValue)
                        ' The commit and the grid reload happen only when this method opened the
                        ' transaction. Inside an outer transaction the grid keeps showing the old
                        ' row until the caller reloads it.
                        If blnTran AndAlso objDB.blnTran Then
                            objDB.CommitTran()
                            FillRTNSecurity()
                        End If
                    Catch ex As Exception
                        ' On failure, only a transaction owned here is rolled back. The rethrow
                        ' then reaches the outer catch, which logs the error.
                        If blnTran AndAlso objDB.blnTran Then
                            objDB.RollbackTran()
                        End If
                        Throw
                    End Try
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Custom painting applies only to the name column. A 16 by 16 icon is drawn at the cell's left
    ''' edge, and the text goes into a rectangle shifted 16 pixels right, on one line, ending in an
    ''' ellipsis when it does not fit. Other columns fall through to default drawing because Handled
    ''' stays False for them.
    ''' </summary>
    Private Sub gvRTNRight_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvRTNRight.CustomDrawCell
        Try
            Dim r As New RectangleF(e.Bounds.X + 16, e.Bounds.Y, e.Bounds.Width - 16, e.Bounds.Height)
            Using sf As New StringFormat()
                sf.FormatFlags = StringFormatFlags.NoWrap
                sf.Trimming = StringTrimming.EllipsisCharacter
                If e.Column.Name = "colName" Then
                    ' A GUID starting with "UR" picks image 26 from imgReCmgrSmall, and any other
                    ' GUID picks image 25.
                    If gvRTNRight.GetRowCellValue(e.RowHandle, "GUID").ToString.StartsWith("UR") Then
                        e.Graphics.DrawImage(imgReCmgrSmall.Images(26), New Rectangle(e.Bounds.X, e.Bounds.Y, 16, 16))
                        e.Graphics.DrawString(e.DisplayText, e.Appearance.Font, Brushes.Black, r, sf)
                    Else
                        e.Graphics.DrawImage(imgReCmgrSmall.Images(25), New Rectangle(e.Bounds.X, e.Bounds.Y, 16, 16))
                        e.Graphics.DrawString(e.DisplayText, e.Appearance.Font, Brushes.Black, r, sf)
                    End If

                    e.Handled = True
                End If
            End Using
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Right-button double-clicks are ignored. A left double-click opens the editor only when the
    ''' hit test lands on a row or row cell and a data row is focused, so clicks on headers or empty
    ''' space do nothing.
    ''' </summary>
    Private Sub gvRTNRight_DoubleClick(sender As Object, e As System.EventArgs) Handles gvRTNRight.DoubleClick
        Try
            If DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).Button = Windows.Forms.MouseButtons.Right Then Exit Sub
            Dim ghInfo As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ghInfo = gvRTNRight.CalcHitInfo(New Point(DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).X, DevExpress.Utils.DXMouseEventArgs.GetMouseArgs(CType(e, System.Windows.Forms.MouseEventArgs)).Y))
            ' FocusedRowHandle >= 0 excludes group rows and the new-item row, which have negative
            ' handles.
            If (ghInfo.InRow Or ghInfo.InRowCell) AndAlso gvRTNRight.SelectedRowsCount > 0 AndAlso gvRTNRight.FocusedRowHandle >= 0 Then
                EditSecurity()
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the rights dialog for the focused row's GUID, for admins only, and reloads the grid
    ''' afterwards whether or not anything changed.
    ''' </summary>
    Private Sub EditSecurity()
        Try
            If blnIsAdmin Then
                Dim fsn As New FrmRTNSecurity(gvRTNRight.GetFocusedRowCellValue("GUID"))
                fsn.ShowDialog()
                fsn.Dispose()
                FillRTNSecurity()
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Leaves the security page through the same SelectDefaultScreen routine as the fiscal year
    ''' close button.
    ''' </summary>
    Private Sub cmdCloseSecurity_Click(sender As Object, e As System.EventArgs) Handles cmdCloseSecurity.Click
        Try
            SelectDefaultScreen()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#Region "CheckOutUser"
    ''' <summary>
    ''' Creates dtCOuser from RTNGETCOUSER with INIT = 1 and binds it. It sets captions and hides
    ''' COUSERID, then loads the check-out due time and reminder settings from SERVERSETTINGS.
    ''' Disply_RTNCOUsers reuses the dtCOuser created here.
    ''' </summary>
    Private Sub Fill_RTNCOUsers()
        Dim dtTemp As System.Data.DataTable = New DataTable
        Try
            dtCOuser = New System.Data.DataTable
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("INIT")
            arrValue.Add(1)
            objDB.storeProcedureDataTable("RTNGETCOUSER", dtCOuser, arrParam, arrValue, Nothing)
            gdCOUsers.DataSource = dtCOuser
            gvCOUsers.Columns("COUSERID").Visible = False

            gvCOUsers.Columns("COUSERNAME").Caption = My.Resources.Col_User_Cap
            gvCOUsers.Columns("COUSERPHONE").Caption = My.Resources.Col_Cap_Phone
            gvCOUsers.Columns("COUSEREMAIL").Caption = My.Resources.Col_Cap_Email
            gvCOUsers.Columns("COUSERNOTES").Caption = My.Resources.Col_Cap_Notes
            If gvCOUsers.RowCount > 0 Then
                cmdEditCOUser.Enabled = True
                cmdDeleteCOUser.Enabled = True
            Else
                cmdEditCOUser.Enabled = False
                cmdDeleteCOUser.Enabled = False
            End If
            dtCOuser.Dispose()
            ' blnCosettings is raised while the settings editors are filled and lowered both on
            ' success and in the catch, so it never stays set after this method returns.
            blnCosettings = True

            ' The RTNCOUDUETIME row must exist and its TAGPARAM must convert to an integer.
            ' Rows(0) on an empty result throws, and the catch then skips the reminder settings as
            ' well.
            dtTemp = objDB.cmdDataTable("SELECT TAGPARAM FROM SERVERSETTINGS WHERE TAGNAME ='RTNCOUDUETIME' ")
            spnCODueTime.EditValue = CInt(dtTemp.Rows(0)("TAGPARAM"))
            dtTemp.Clear()

            dtTemp = objDB.cmdDataTable("SELECT TAGVAL,TAGPARAM FROM SERVERSETTINGS WHERE TAGNAME ='RTNCOUREMTIME' ")
            ' The reminder box is checked only when TAGVAL equals the text "True". The reminder
            ' spin editor is enabled to match, while its value is loaded from TAGPARAM in either
            ' case.
            chkCOEmailReminder.CheckState = CInt(IIf(dtTemp.Rows(0)("TAGVAL") = "True", CheckState.Checked, CheckState.Unchecked))
            If chkCOEmailReminder.CheckState = CheckState.Checked Then
                spnCOEmailReminder.Enabled = True
            Else

                spnCOEmailReminder.Enabled = False
            End If

            spnCOEmailReminder.EditValue = CInt(dtTemp.Rows(0)("TAGPARAM"))

            dtTemp.Clear()
            blnCosettings = False
            dtTemp.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            blnCosettings = False
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the check-out user list in place. It clears and refills the existing dtCOuser
    ''' instead of creating a new table, so the column captions and the hidden COUSERID column set
    ''' by Fill_RTNCOUsers stay in effect. It must run after Fill_RTNCOUsers, which creates the
    ''' table.
    ''' </summary>
    Private Sub Disply_RTNCOUsers()
        Try
            dtCOuser.Clear()
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("INIT")
            arrValue.Add(1)
            objDB.storeProcedureDataTable("RTNGETCOUSER", dtCOuser, arrParam, arrValue, Nothing)
            gdCOUsers.DataSource = dtCOuser
            ' As in the fill method, edit and delete are enabled only when at least one check-out
            ' user is listed.
            If gvCOUsers.RowCount > 0 Then
                cmdEditCOUser.Enabled = True
                cmdDeleteCOUser.Enabled = True
            Else
                cmdEditCOUser.Enabled = False
                cmdDeleteCOUser.Enabled = False
            End If
            dtCOuser.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region
End Class
