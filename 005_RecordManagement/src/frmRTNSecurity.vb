' Edits the retention rights of one user or group in a dialog. The rights are held as a string of
' "1" and "0" characters, one per entry of the clbxRTNRight checklist in item order. FillUserGroup
' reads that string through RTNGETSECURITY, and cmdSave_Click writes it back through
' RTNSETSECURITY. When the form is built with an id, it edits that user or group and locks the
' tabs. Without an id, it lists the returned users and groups on two tabs and saves for the
' selected entry. The ItemCheck handler keeps prerequisite rights checked and locked while a right
' that needs them is checked.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTab
Imports DVCommon.ModMain
Public Class FrmRTNSecurity
    ''' <summary>
    ''' Filled by FillUserGroup. In edit mode, row 0 of table 0 holds UGNAME and RTNRIGHT; otherwise
    ''' table 0 holds users and table 1 holds groups. The load and tab handlers read its row counts,
    ''' so FillUserGroup must run before them.
    ''' </summary>
    Dim dsUser As DataSet
    ''' <summary>
    ''' "0" lets the user pick a user or group from the lists; "1" edits the id held in strUGid.
    ''' </summary>
    Private strSaveMode As String = "0"
    Private strUGid As String
    Dim StrRTNRight As String
    Dim RR As ModRecordMgmt.RTNRIGHT

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal strid As String)
        InitializeComponent()
        strUGid = strid
        ' The integer 1 is stored as the string "1", which is the value the load and save handlers
        ' compare against.
        strSaveMode = 1
    End Sub

    Private Sub FrmSecurity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            FillUserGroup()
            ' In edit mode the target is fixed, so the tabs are locked. Otherwise saving starts
            ' disabled when no user rows came back.
            If strSaveMode = "1" Then
                cmdSave.Text = My.Resources.ButtonCaptionSave
                tabctrlUG.Enabled = False
            Else
                If dsUser.Tables(0).Rows.Count = 0 Then
                    cmdSave.Enabled = False
                End If
                cmdSave.Text = My.Resources.ButtonCaptionSave
            End If
        Catch Ex As System.Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then MsgBox(Ex.ToString())
        End Try
    End Sub

    Private Sub FillUserGroup(Optional ByVal blnFol As Boolean = False, Optional ByVal blnSecTemplet As Boolean = False)
        Try
            dsUser = New DataSet
            dsUser.Tables.Clear()
            arrParam = New ArrayList
            arrValue = New ArrayList
            ' A missing or empty id sends 0 as ASSIGNED, and the result is then bound as user and
            ' group lists instead of read as one record.
            If (strUGid IsNot Nothing) AndAlso (strUGid <> "") Then
                arrParam.Add("ASSIGNED")
                arrValue.Add(strUGid)
            Else
                arrParam.Add("ASSIGNED")
                arrValue.Add(0)
            End If
            objDB.storeProcedureDataset("RTNGETSECURITY", dsUser, arrParam, arrValue, Nothing, Nothing)
            If (strUGid IsNot Nothing) AndAlso (strUGid <> "") Then
                lblNameValue.Text = dsUser.Tables(0).Rows(0).Item("UGNAME")
                ' Each character of the trimmed RTNRIGHT string sets the item at the same
                ' position, with "1" converting to True and "0" to False inside IIf. For "101",
                ' items 0 and 2 are checked and item 1 is cleared. Items beyond the string's
                ' length keep their current state.
                For CLD As Integer = 1 To dsUser.Tables(0).Rows(0).Item("RTNRIGHT").ToString().Trim().Length
                    Dim strindex As String
                    strindex = CLD - 1 ' position of the CLD-th right (the items are indexed from 0)
                    clbxRTNRight.Items.Item(strindex).CheckState = IIf(dsUser.Tables(0).Rows(0).Item("RTNRIGHT").ToString().Substring(CLD - 1, 1),
                                        CheckState.Checked, CheckState.Unchecked)
                Next
            Else
                ilbxUser.DisplayMember = dsUser.Tables(0).Columns("USERNAME").Caption
                ilbxUser.ValueMember = dsUser.Tables(0).Columns("USERID").Caption
                ' A computed column with the constant expression "0" gives every user row image
                ' index 0. Groups get 1 below, so the two lists show different icons.
                dsUser.Tables(0).Columns.Add("Icon", Type.GetType("System.String"), "0")
                ilbxUser.ImageIndexMember = "Icon"
                ilbxUser.DataSource = dsUser.Tables(0)
                ' The label starts with the text of the first user item.
                lblNameValue.Text = ilbxUser.GetItemText(0)
                ilbxGroup.DisplayMember = dsUser.Tables(1).Columns("GROUPNAME").Caption
                ilbxGroup.ValueMember = dsUser.Tables(1).Columns("GROUPID").Caption
                dsUser.Tables(1).Columns.Add("Icon", Type.GetType("System.String"), "1")
                ilbxGroup.ImageIndexMember = "Icon"
                ilbxGroup.DataSource = dsUser.Tables(1)
            End If
        Catch Ex As System.Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then XtraMessageBox.Show(Ex.ToString())
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim strUG As String
        Dim strRRight As String
        Dim blnBegan As Boolean
        arrParam = New ArrayList
        arrValue = New ArrayList
        Try
            ' Non-admins get message RT26, and nothing is written.
            If blnIsAdmin Then
                If strSaveMode = "1" Then
                    strUG = strUGid
                Else
                    ' In list mode the id comes from the selected item in the active tab's list:
                    ' page 0 for users, any other page for groups.
                    If tabctrlUG.SelectedTabPageIndex = 0 Then
                        strUG = ilbxUser.GetItemValue(ilbxUser.SelectedIndex)
                    Else
                        strUG = ilbxGroup.GetItemValue(ilbxGroup.SelectedIndex)
                    End If
                End If

                ' Builds the rights string in item order, the same layout FillUserGroup reads.
                ' With four items where the first and third are checked, it gives "1010".
                ' strRRight starts as Nothing, which concatenates as an empty string.
                For CLD As Integer = 0 To clbxRTNRight.ItemCount - 1
                    Dim strindex As String
                    strindex = CLD ' position of the item (indexed from 0)
                    strRRight = strRRight & IIf(clbxRTNRight.Items.Item(strindex).CheckState = CheckState.Checked, 1, 0)
                Next
                arrParam.Add("ID")
                arrValue.Add(strUG)
                arrParam.Add("RIGHT")
                arrValue.Add(strRRight)

                Try
                    ' A transaction is begun only when none is open, and only that one is
                    ' committed here, after which the dialog closes with OK. When a transaction is
                    ' already open, the write joins it and the dialog stays open.
                    If objDB.blnTran = False Then
                        objDB.BeginTran()
                        blnBegan = True
                    Else
                        blnBegan = False
                    End If
                    objDB.storeProcedureNonQuery("RTNSETSECURITY", arrParam, arrValue)
                    If blnBegan AndAlso objDB.blnTran Then
                        objDB.CommitTran()
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    End If
                Catch ex As Exception
                    ' Only a transaction begun here is rolled back. The error goes on to the handler
                    ' below, which logs it, and the dialog stays open.
                    If blnBegan AndAlso objDB.blnTran Then
                        objDB.RollbackTran()
                    End If
                    Throw
                End Try

            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch Ex As System.Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then XtraMessageBox.Show(Ex.ToString())
        End Try
    End Sub

    Private Sub tabctrlUG_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles tabctrlUG.SelectedPageChanged
        Try
            ' The page whose Tag is 0 is checked against the user table, and switching to it
            ' clears all rights. Any other page is checked against the group table and keeps the
            ' current checks.
            If e.Page.Tag = 0 Then
                If dsUser.Tables(0).Rows.Count = 0 Then
                    cmdSave.Enabled = False
                Else
                    clbxRTNRight.UnCheckAll()
                    cmdSave.Enabled = True
                End If
            Else
                e.Page.Tag = 1
                If dsUser.Tables(1).Rows.Count = 0 Then
                    cmdSave.Enabled = False
                Else
                    cmdSave.Enabled = True
                End If
            End If
        Catch Ex As System.Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then XtraMessageBox.Show(Ex.ToString())
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The label follows the user list only while the user tab is active.
    ''' </summary>
    Private Sub ilbxUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ilbxUser.Click
        Try
            If tabctrlUG.SelectedTabPageIndex = 0 Then _
            lblNameValue.Text = ilbxUser.GetItemText(ilbxUser.SelectedIndex)
        Catch Ex As System.Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then XtraMessageBox.Show(Ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The label follows the group list only while the group tab is active.
    ''' </summary>
    Private Sub ilbxGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ilbxGroup.Click
        Try
            If tabctrlUG.SelectedTabPageIndex = 1 Then _
            lblNameValue.Text = ilbxGroup.GetItemText(ilbxGroup.SelectedIndex)
        Catch Ex As System.Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then XtraMessageBox.Show(Ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Treats the changed item's current CheckState as its new state. Checking a right forces the
    ''' rights it depends on to Checked and disables them. CREATEBATCH and EDITDELETERECORD need
    ''' CREATERECORDS, APPROVEDBATCH needs CREATERECORDS and CREATEBATCH, and DISPOSEBATCH needs
    ''' those two plus APPROVEDBATCH.
    ''' </summary>
    Private Sub clbxRTNRight_ItemCheck(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles clbxRTNRight.ItemCheck
        Try
            If clbxRTNRight.Items.Item(e.Index).CheckState = CheckState.Checked Then
                For CLD As Integer = 0 To clbxRTNRight.Items.Count - 1
                    ' Dependent items are found by their Value on each pass of the loop, not by
                    ' position, so the rules hold whatever order the checklist uses.
                    If clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.CREATEBATCH Then
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATERECORDS Then
                            clbxRTNRight.Items.Item(CLD).CheckState = CheckState.Checked
                            clbxRTNRight.Items.Item(CLD).Enabled = False
                        End If
                    ElseIf clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.APPROVEDBATCH Then
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATERECORDS OrElse _
                        clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATEBATCH Then
                            clbxRTNRight.Items.Item(CLD).CheckState = CheckState.Checked
                            clbxRTNRight.Items.Item(CLD).Enabled = False
                        End If
                    ElseIf clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.DISPOSEBATCH Then
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATERECORDS _
                        OrElse clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATEBATCH OrElse _
                        clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.APPROVEDBATCH Then
                            clbxRTNRight.Items.Item(CLD).CheckState = CheckState.Checked
                            clbxRTNRight.Items.Item(CLD).Enabled = False
                        End If
                    ElseIf clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.EDITDELETERECORD Then
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATERECORDS Then
                            clbxRTNRight.Items.Item(CLD).CheckState = CheckState.Checked
                            clbxRTNRight.Items.Item(CLD).Enabled = False
                        End If
                    End If
                Next
            Else

                ' Unchecking releases dependencies without unchecking them. The forced items stay
                ' checked but can be edited again.
                For CLD As Integer = 0 To clbxRTNRight.Items.Count - 1
                    If clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.CREATEBATCH _
                    OrElse clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.EDITDELETERECORD Then
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATERECORDS Then
                            ' CREATERECORDS stays disabled while CREATEBATCH or EDITDELETERECORD
                            ' is still checked. The scan stops at the first checked one and leaves
                            ' it disabled, and enables it only when both are unchecked. For
                            ' example, with EDITDELETERECORD still checked, unchecking CREATEBATCH
                            ' leaves CREATERECORDS locked.
                            For CLDLoop As Integer = 0 To clbxRTNRight.Items.Count - 1
                                If clbxRTNRight.Items.Item(CLDLoop).Value = ModRecordMgmt.RTNRIGHT.EDITDELETERECORD OrElse _
                                clbxRTNRight.Items.Item(CLDLoop).Value = ModRecordMgmt.RTNRIGHT.CREATEBATCH Then
                                    If clbxRTNRight.Items.Item(CLDLoop).CheckState = CheckState.Checked Then
                                        clbxRTNRight.Items.Item(CLD).Enabled = False
                                        Exit For
                                    Else
                                        clbxRTNRight.Items.Item(CLD).Enabled = True
                                    End If
                                End If
                            Next
                        End If
                    ElseIf clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.APPROVEDBATCH Then
                        ' Unchecking APPROVEDBATCH re-enables only CREATEBATCH. CREATERECORDS
                        ' keeps its current enabled state.
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.CREATEBATCH Then
                            clbxRTNRight.Items.Item(CLD).Enabled = True
                        End If
                    ElseIf clbxRTNRight.Items.Item(e.Index).Value = ModRecordMgmt.RTNRIGHT.DISPOSEBATCH Then
                        ' Unchecking DISPOSEBATCH re-enables only APPROVEDBATCH. CREATEBATCH and
                        ' CREATERECORDS are left as they are.
                        If clbxRTNRight.Items.Item(CLD).Value = ModRecordMgmt.RTNRIGHT.APPROVEDBATCH Then
                            clbxRTNRight.Items.Item(CLD).Enabled = True
                        End If
                    End If
                Next
            End If
        Catch Ex As Exception
            DVCommon.ModMain.WriteLog(Ex.ToString())
            If show_error = True Then XtraMessageBox.Show(Ex.ToString())
        End Try
    End Sub
End Class
