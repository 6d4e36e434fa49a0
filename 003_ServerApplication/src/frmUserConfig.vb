' Lists the users stored in the user table so an administrator can bring their number down to a
' licensed limit, or raise the limit by activating another key. The constructor receives that
' limit, and FillGrid loads the users into a grid with a checkbox column. The delete button
' removes the checked users through a stored procedure and then calls FillGrid again. The link
' opens an activation form, after which ConfigUserCount rebuilds the limit from the keys stored in
' the registry and closes this form with OK if the users fit.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports DVCommon

Public Class frmUserConfig

    Dim dtUser As DataTable
    ''' <summary>
    ''' Allowed number of users: set from the constructor argument and replaced by the total that
    ''' ConfigUserCount computes.
    ''' </summary>
    Dim strNoOfUsers As Short
    Dim callAfterRestore As Boolean

    Private WithEvents chkUser As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit

    ''' <summary>
    ''' When restore is True, the alternate label is shown and the activation link stays visible;
    ''' otherwise the link is hidden, so no extra key can be activated from this form.
    ''' </summary>
    Public Sub New(ByVal keyUserCount As Short, Optional ByVal restore As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strNoOfUsers = keyUserCount
        callAfterRestore = restore
        If callAfterRestore = True Then
            LabelControl1.Text = My.Resources.UserConfigLabel1
            LabelControl2.Visible = False
        Else
            LabelControl1.Text = My.Resources.UserConfigLabel
            LabelControl2.Visible = False
            hpclickhere.Visible = False
        End If
    End Sub

    Private Sub frmUserConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            FillGrid()
            ' Shows how many users exceed the limit, e.g. 12 rows against a limit of 10 gives 2.
            lblMsg.Text = String.Format(My.Resources.DeleteUserMsg, gvUser.RowCount - strNoOfUsers)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Closes with OK; the button is enabled by FillGrid only once the row count is within the
    ''' limit.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub gvUser_ShowingEditor(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gvUser.ShowingEditor
        Try
            Dim view As DevExpress.XtraGrid.Views.Grid.GridView = sender
            ' Blocks the checkbox editor on the row whose USERID is UR0001, so that user can never
            ' be selected for deletion.
            If view.FocusedColumn.FieldName = "SELECT" And view.GetRowCellValue(view.FocusedRowHandle, "USERID") = "UR0001" Then
                e.Cancel = True
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub FillGrid()
        Try

            dtUser = New DataTable
            ' Loads only rows with DELFLAG '1', sorted by user name, and turns the numeric
            ' AUTHENTICATION and ACTIVE codes into display text in the query.
            dtUser = objDB.cmdDataTable("SELECT USERID,USERNAME,FULLNAME,EMAIL, CASE AUTHENTICATION WHEN 0 THEN 'Melranex' WHEN 1 THEN 'Active Dir' END AUTHENTICATION, CASE ACTIVE WHEN 1 THEN '" + _
                                           My.Resources.App_Yes + "' WHEN 0 THEN '" + My.Resources.App_No + "' END ACTIVE FROM USERMASTER WHERE DELFLAG='1'  ORDER BY USERNAME")

            Dim columns(0 To 5) As DataColumn
            ' Adds an unbound Boolean column used only for selection; its values start as DBNull,
            ' which the check editor draws as grayed.
            columns(0) = New DataColumn("SELECT", Type.GetType("System.Boolean"))
            dtUser.Columns.AddRange(columns)


            gdUser.DataSource = dtUser
            gvUser.Columns("SELECT").VisibleIndex = 0

            chkUser.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Grayed
            chkUser.ValueGrayed = DBNull.Value
            Me.gdUser.RepositoryItems.Add(chkUser)
            gvUser.Columns("SELECT").ColumnEdit = chkUser
            gvUser.Columns("USERID").Visible = False
            gvUser.Columns("USERNAME").Caption = My.Resources.frmServer_gvUsers_Col_USERNAME_Cap
            gvUser.Columns("FULLNAME").Caption = My.Resources.frmServer_gvUsers_Col_FULLNAME_Cap
            gvUser.Columns("EMAIL").Caption = My.Resources.frmServer_gvUsers_Col_EMAIL_Cap
            gvUser.Columns("AUTHENTICATION").Caption = My.Resources.frmServer_gvUsers_Col_AUTHENTICATION_Cap
            gvUser.Columns("ACTIVE").Caption = My.Resources.frmServer_gvUsers_Col_ACTIVE_Cap
            gvUser.Columns("SELECT").Caption = ""

            ' Makes every column read-only except SELECT, so ticking a box is the only edit
            ' possible.
            For i As Integer = 0 To gvUser.Columns.Count - 1
                If gvUser.Columns(i).ToString <> "SELECT" Then
                    gvUser.Columns(i).OptionsColumn.AllowEdit = False
                End If
            Next

            gvUser.Columns("SELECT").OptionsColumn.ShowCaption = False
            gvUser.BestFitColumns()
            gvUser.Columns("SELECT").Width = 30
            ' Enables OK when the remaining users fit the limit, e.g. 10 rows with a limit of 10.
            If gvUser.RowCount <= strNoOfUsers Then btnOk.Enabled = True


        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub SimpleButton1_Click(sender As System.Object, e As System.EventArgs) Handles btnDel.Click
        Try
            Dim Validate As Boolean
            For row As Integer = 0 To gvUser.RowCount - 1
                ' Rows whose box was never touched hold DBNull and are skipped, as are rows set
                ' back to False.
                If IsDBNull((gvUser.GetRowCellValue(row, "SELECT"))) = False Then
                    If gvUser.GetRowCellValue(row, "SELECT") = True Then
                        ' The confirmation is asked once, before the first checked row is deleted;
                        ' answering No leaves the loop with nothing deleted.
                        If Not Validate Then
                            If DevExpress.XtraEditors.XtraMessageBox.Show(Message("GU40"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then Exit For
                            Validate = True
                        End If
                        Dim strUserID As String = gvUser.GetRowCellValue(row, "USERID")
                        arrParam = New ArrayList
                        arrValue = New ArrayList
                        arrParam.Add("UID")
                        arrValue.Add(strUserID)
                        ' Each checked user is deleted on its own through the DELUSER procedure,
                        ' with the user ID passed as the UID parameter.
                        objDB.storeProcedureNonQuery("DELUSER", arrParam, arrValue)
                    End If
                End If
            Next

            ' Reloads the grid so deleted users vanish and the OK button is checked again against
            ' the limit.
            FillGrid()

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnCancle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancle.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub lnkClick_OpenLink(sender As System.Object, e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles hpclickhere.OpenLink
        Try
            ' Opens the activation form in a shorter layout: the registration group is hidden, the
            ' name group moves into the key group's spot, and the key group, key grid and buttons
            ' move down.
            Dim frm As New frmActivation("OA")
            frm.grpKey.Text = My.Resources.frmServer_frmAct_grpKey_Text2
            frm.grpRegistration.Visible = False
            frm.grpKeys.Height += 30
            frm.grpFirstLast.Location = frm.grpKey.Location
            frm.grpFirstLast.Visible = True

            frm.grpKey.Location = New Point(frm.grpKey.Location.X, frm.grpKey.Location.Y + 32)
            frm.gdKeys.Location = New Point(frm.gdKeys.Location.X, frm.gdKeys.Location.Y + 30)
            frm.Height = frm.Height - frm.grpRegistration.Height + 35
            frm.CmdActivate.Top = frm.grpKeys.Height + 20
            frm.cmdCancel.Top = frm.grpKeys.Height + 20

            frm.txtFirst.Focus()
            If frm.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            ' After a successful activation, the limit is rebuilt from all stored keys, and this
            ' form closes with OK only if the existing users fit within it.
            If ConfigUserCount() = False Then
                Exit Sub
            Else
                Me.DialogResult = DialogResult.OK
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    'Reads the number of users added in the registry
    Function ConfigUserCount() As Boolean
        Try
            Dim strCounter As Short
            Dim intval As Short
            Dim intCounter As Short
            Dim strKey(4) As String
            ' Resets the limit so the total is rebuilt from the registry keys alone instead of
            ' being added to the old value.
            strNoOfUsers = 0

            strEncryptedKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSBKEY")
            strDecryptedKey = Decrypt(strEncryptedKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            intCounter = 0

            ' Splits the decrypted key into five-character groups, stored in order in strKey(0)
            ' and onward.
            For i As Short = 1 To strDecryptedKey.Trim.Length Step 5
                strKey(intCounter) = Mid(strDecryptedKey, i, 5)
                intCounter += 1
            Next

            ' Four characters picked from the groups are shifted down by a fixed offset and read
            ' as digits for the thousands, hundreds, tens and units places; the NFR flag selects
            ' other positions and another offset. For example, digits 0, 0, 2 and 5 give 25.
            If NFR = False Then
                strNoOfUsers = Val(Chr(Asc(Mid(strKey(4), 4, 1)) - 20))
                strNoOfUsers = strNoOfUsers * 1000 + 100 * Val(Chr(Asc(Mid(strKey(3), 4, 1)) - 20)) + 10 * Val(Chr(Asc(Mid(strKey(1), 5, 1)) - 20)) + Val(Chr(Asc(Mid(strKey(0), 4, 1)) - 20))
            Else
                strNoOfUsers = Val(Chr(Asc(Mid(strKey(4), 3, 1)) - 19))
                strNoOfUsers = strNoOfUsers * 1000 + 100 * Val(Chr(Asc(Mid(strKey(3), 3, 1)) - 19)) + 10 * Val(Chr(Asc(Mid(strKey(1), 2, 1)) - 19)) + Val(Chr(Asc(Mid(strKey(2), 4, 1)) - 19))
            End If

            ' Key# counts the stored keys; the extra ones are named DVSB1 to DVSB(Key#−1), and
            ' each adds its own four-digit value, always read with the non-NFR positions.
            Dim keyCount As Short = CShort(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Key#"))
            For i As Short = 1 To keyCount - 1
                strEncryptedKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSB" & i)
                strDecryptedKey = Decrypt(strEncryptedKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
                intCounter = 0

                For j As Short = 1 To strDecryptedKey.Trim.Length Step 5
                    strKey(intCounter) = Mid(strDecryptedKey, j, 5)
                    intCounter += 1
                Next

                intval = Val(Chr(Asc(Mid(strKey(4), 4, 1)) - 20))
                strCounter = strCounter + (intval * 1000 + 100 * Val(Chr(Asc(Mid(strKey(3), 4, 1)) - 20)) + 10 * Val(Chr(Asc(Mid(strKey(1), 5, 1)) - 20)) + Val(Chr(Asc(Mid(strKey(0), 4, 1)) - 20)))

            Next
            strNoOfUsers = strNoOfUsers + strCounter

            ' Fails when more users have been created than the combined limit allows.
            If noUserCreated() > strNoOfUsers Then
                Return False
            End If

            Return True
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            ' If an exception occurs, the function ends without Return and so yields False, which
            ' the link handler treats as a failure.
            If ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
End Class
