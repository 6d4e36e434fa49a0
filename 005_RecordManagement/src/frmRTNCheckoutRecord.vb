' Lets a user check out a set of selected records to another user, with a due date and an optional
' e-mail reminder. The record IDs come in through the constructor. On load, the form fills the
' user lookup and takes the default due period and reminder setting from server settings. On OK,
' it validates the input, tests the user's check-out right and checks the IDs for an open
' check-out through a parameterised IN list, then saves them with one stored-procedure call inside
' a transaction. The blnFirstRun flag mutes the reminder warnings while the load code sets the
' check box.
Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports DVCommon


Public Class frmRTNCheckoutRecord
    ''' <summary>
    ''' IDs of the records to check out, in selection order; only the constructor that takes them
    ''' fills this list.
    ''' </summary>
    Dim arrRecID As New ArrayList
    Dim intEmailReminderDays As Date
    ''' <summary>
    ''' True only while the load code runs, so the CheckedChanged handler can untick the reminder
    ''' box without showing its warnings.
    ''' </summary>
    Dim blnFirstRun As Boolean

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal arrSelectedRecId As ArrayList)
        MyBase.New()
        InitializeComponent()
        arrRecID = arrSelectedRecId
    End Sub

#End Region

#Region " RunTime Code "

    Private Sub frmRTNCustFieldsValuers_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            blnFirstRun = True
            Call FillUserList()
            ' ORDER BY TAGNAME puts RTNCOUDUETIME before RTNCOUREMTIME ('D' sorts before 'R'), so
            ' row 0 holds the due period and row 1 the reminder setting; fewer than two rows
            ' throws into the Catch and leaves the defaults unset.
            Dim dsSettings As DataTable = objDB.cmdDataTable("SELECT TAGVAL,TAGPARAM FROM SERVERSETTINGS WHERE TAGNAME='RTNCOUDUETIME' OR TAGNAME='RTNCOUREMTIME' ORDER BY TAGNAME")

            ' The default due date is today plus TAGPARAM days, so a TAGPARAM of 7 on day 10 gives
            ' day 17.
            dtDueDate.EditValue = DateAdd(DateInterval.Day, dsSettings.Rows(0).Item("TAGPARAM"), Today)
            ' Setting CheckState raises CheckedChanged while blnFirstRun is still True, so if
            ' e-mail alerts are off the box is unticked without a message.
            chkCOEmailReminder.CheckState = IIf(dsSettings.Rows(1).Item("TAGVAL") = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            ' The Tag keeps the reminder TAGPARAM only when reminders are on by default, otherwise
            ' an empty string.
            chkCOEmailReminder.Tag = IIf(dsSettings.Rows(1).Item("TAGVAL") = True, dsSettings.Rows(1).Item("TAGPARAM"), "")
            blnFirstRun = False
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub FillUserList()
        Try
            Dim dsUserList As New DataTable
            ' arrParam and arrValue are shared lists that other calls here reuse, so they are
            ' replaced rather than added to.
            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Add("INIT")
            arrValue.Add(0)
            objDB.storeProcedureDataTable("RTNGETCOUSER", dsUserList, arrParam, arrValue, Nothing)
            LkpUserList.Properties.DataSource = dsUserList
            ' UID is added first, which is why Columns(0) is the one hidden below; the user sees
            ' names while EditValue holds the UID.
            LkpUserList.Properties.Columns.Add((New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsUserList.Columns("UID").ToString)))
            LkpUserList.Properties.Columns.Add((New DevExpress.XtraEditors.Controls.LookUpColumnInfo(dsUserList.Columns("USERNAME").ToString)))
            LkpUserList.Properties.DisplayMember = dsUserList.Columns("USERNAME").ToString
            LkpUserList.Properties.ValueMember = dsUserList.Columns("UID").ToString
            ' With the text editor disabled the user can only pick from the list, so EditValue is
            ' either Nothing or a listed UID.
            LkpUserList.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            LkpUserList.Properties.Columns(0).Visible = False
            dsUserList.Dispose()
            LkpUserList.Visible = True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a user and a due date are set; after an exception no Return runs, so
    ''' the function yields its default False and the save stops.
    ''' </summary>
    Private Function Checkrequired() As Boolean
        Try
            If LkpUserList.EditValue = "" OrElse LkpUserList.EditValue Is Nothing Then
                XtraMessageBox.Show(Me, Message("RT28"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                LkpUserList.Focus()
                Return False
            ElseIf dtDueDate.EditValue Is Nothing Then
                XtraMessageBox.Show(Me, Message("RT29"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                dtDueDate.Focus()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then MsgBox(ex.ToString)
        End Try
    End Function

    Private Function RecIdParamList(ByVal arrNames As ArrayList, ByVal arrValues As ArrayList) As String
        Dim strList As String = ""
        For i As Integer = 0 To arrRecID.Count - 1
            arrNames.Add("RECID" & i) : arrValues.Add(CStr(arrRecID(i)))
            If i > 0 Then strList &= ","
            strList &= "@RECID" & i
        Next
        Return strList
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim startTrans As Boolean
        Try
            If Checkrequired() = False Then Exit Sub
            If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) Then
                ' A record counts as checked out while its CHECKINDATE is null or empty. Every
                ' selected ID is tested here, and an empty list throws into the outer Catch.
                Dim arrIdNames As New ArrayList, arrIdValues As New ArrayList
                ' The batch is saved only when none of the selected records is currently checked
                ' out; a single open record blocks the whole batch with message RT27.
                If objDB.cmdExecuteScalar("SELECT COUNT(CR.FILEID) FROM RTNCHECKINOUTRECORD CR WHERE CR.FILEID IN (" & RecIdParamList(arrIdNames, arrIdValues) & ") AND (CR.CHECKINDATE IS NULL OR CR.CHECKINDATE ='')", False, arrIdNames, arrIdValues) = 0 Then
                    Dim strRecColl As String = ""
                    ' RECORDCOLL receives every selected ID appended in order with nothing between
                    ' them.
                    For i As Integer = 0 To arrRecID.Count - 1
                        strRecColl &= arrRecID(i)
                    Next
                    arrParam = New ArrayList
                    arrValue = New ArrayList
                    arrParam.Add("INTSAVEMOD") : arrValue.Add(1)
                    arrParam.Add("RECORDCOLL") : arrValue.Add(strRecColl)
                    arrParam.Add("CHECKOUTBY") : arrValue.Add(strUserId)
                    arrParam.Add("CHECKOUTREASON") : arrValue.Add(txtCONotes.Text.Trim)
                    arrParam.Add("CHECKINDATE") : arrValue.Add(DBNull.Value)
                    arrParam.Add("CHECCKINNOTES") : arrValue.Add(DBNull.Value)
                    arrParam.Add("RECORDDUEDATE") : arrValue.Add(dtDueDate.EditValue)
                    ' CheckState is passed as its enum value: 1 when ticked, 0 when not.
                    arrParam.Add("EMAILREMINDER") : arrValue.Add(chkCOEmailReminder.CheckState)
                    arrParam.Add("CHECKOUTTO") : arrValue.Add(LkpUserList.EditValue)
                    arrParam.Add("CHECKINBY") : arrValue.Add(DBNull.Value)
                    'record is not checked out
                    Try
                        ' A transaction is opened only when none is already running, and
                        ' startTrans records that this method owns it, so an outer caller's
                        ' transaction is neither committed nor rolled back here.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            startTrans = True
                        Else
                            startTrans = False
                        End If
                        objDB.storeProcedureNonQuery("RTNCORECORD", arrParam, arrValue)
                        If startTrans AndAlso objDB.blnTran = True Then
                            objDB.CommitTran()
                        End If
                    Catch exp As Exception
                        If startTrans AndAlso objDB.blnTran = True Then
                            objDB.RollbackTran()
                        End If
                        ' Rethrowing sends the error to the outer Catch, which logs it and leaves
                        ' the form open without setting DialogResult.
                        Throw
                    End Try
                Else
                    XtraMessageBox.Show(Me, Message("RT27"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Reached only after a successful save, so a DialogResult of OK tells the caller the
            ' records were checked out.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Ticking the box is undone when e-mail alerts are off (RT20) or client-side alerts are off
    ''' (RT21); unticking needs no check. Setting Checked to False raises this handler again, which
    ''' then does nothing.
    ''' </summary>
    Private Sub chkCOEmailReminder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCOEmailReminder.CheckedChanged
        Try
            If chkCOEmailReminder.Checked Then
                If Not SMTPSettings.EnableEmailAlerts Then
                    If Not blnFirstRun Then XtraMessageBox.Show(Me, Message("RT20"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    chkCOEmailReminder.Checked = False
                    Exit Sub
                Else
                    If Not SMTPSettings.ClientSideAlert Then
                        If Not blnFirstRun Then XtraMessageBox.Show(Me, Message("RT21"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        chkCOEmailReminder.Checked = False
                    End If
                End If
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub dtDueDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtDueDate.Validating
        Try
            ' Dates more than a day back are rejected and focus stays in the editor: at 10:00,
            ' yesterday at 00:00 is not later than yesterday at 10:00 and fails, while today at
            ' 00:00 passes.
            If dtDueDate.EditValue <= Now.AddDays(-1) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then XtraMessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

End Class
