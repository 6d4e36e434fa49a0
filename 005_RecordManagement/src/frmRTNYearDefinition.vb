' This dialog creates or edits a fiscal-year definition made of a label, a start date and an end
' date. The parameterless constructor opens it in new mode. The four-argument constructor switches
' it to modify mode and stores the existing values, and Load then copies them into the controls.
' Whenever the start date changes, the end date is recomputed. Saving checks the user's right and
' runs ValidateName, asks for confirmation in modify mode, then sends six parameters to
' RTNSETFISCALYEAR and closes with OK once a transaction this form opened is committed.
Imports DevExpress.XtraEditors
Imports DVCommon
Imports DBOperation.modDatabaseOperation

Public Class frmRTNYearDefinition
    Private intFCYearID As Integer
    ''' <summary>
    ''' Despite its prefix this is a Char. Only the second constructor sets it to "2". Load, the
    ''' parameters sent on save and the duplicate query all branch on it.
    ''' </summary>
    Dim intSaveMode As Char = "1" '1 - New Fiscal Year Mode , 2-Modify Fiscal Year

    'Below variables defined only for editing

    Dim strYearlable As String
    ''' <summary>
    ''' The new-mode constructor leaves these unset, so Load reads them only in modify mode, apart
    ''' from the label.
    ''' </summary>
    Dim dtYearStart As Date
    Dim dtYearEnd As Date

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ' In case of Modify Mode , Dates are shown from selected fiscal year.
    Public Sub New(ByVal intFCID As Integer, ByVal strYLable As String, ByVal dtStartdate As Date, ByVal dtEnddate As Date)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        intFCYearID = intFCID
        intSaveMode = "2"
        strYearlable = strYLable
        dtYearStart = dtStartdate
        dtYearEnd = dtEnddate
    End Sub

    ''' <summary>
    ''' The end date must be assigned after the start date. Setting the start fires
    ''' dtStartdate_EditValueChanged, which overwrites the end, so in modify mode the stored end
    ''' would otherwise be replaced by start plus a year less a day.
    ''' </summary>
    Private Sub frmRTNYearDefinition_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            txtYearLable.Text = strYearlable
            If intSaveMode = "1" Then
                ' New mode defaults to the current calendar year, from 1 January to 31 December.
                dtStartdate.EditValue = New Date(Today.Year, 1, 1)
                dtEnddate.EditValue = New Date(Today.Year, 12, 31)
            Else
                dtStartdate.EditValue = dtYearStart
                dtEnddate.EditValue = dtYearEnd
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdSaveYearDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveYearDef.Click
        Dim strcol As New ArrayList
        Dim strvalue As New ArrayList
        Dim strcoldatatype As New ArrayList
        Dim strcolsize As New ArrayList
        Dim intsize As New ArrayList
        Dim strArValue As New ArrayList

        Dim blnYes As Boolean
        Dim blnTranOpened As Boolean

        Try
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) = True Then
                If ValidateName() = True Then
                    ' BLNYES becomes True only when the user confirms in modify mode. Answering No
                    ' still continues with it False, and in new mode it is always False.
                    If intSaveMode = "2" Then
                        If XtraMessageBox.Show(Message("RT08"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            blnYes = True
                        End If
                    End If

                    ' Following code Added to Save data in Case of Modify Mode.
                    strcol.Add("INTSAVEMOD")
                    strvalue.Add(intSaveMode)
                    strcoldatatype.Add(1)
                    strcolsize.Add(SqlDbType.Char)
                    intsize.Add(1)

                    strcol.Add("YEARTYPEID")
                    ' New mode sends DBNull for the ID. Modify mode sends the ID of the year being
                    ' edited.
                    If intSaveMode = "2" Then
                        strvalue.Add(intFCYearID)
                    Else
                        strvalue.Add(DBNull.Value)
                    End If
                    strcoldatatype.Add(3)
                    strcolsize.Add(SqlDbType.Char)
                    intsize.Add(10)

                    strcol.Add("YEARLABLE")
                    strvalue.Add(txtYearLable.Text.Trim)
                    strcoldatatype.Add(1)
                    strcolsize.Add(SqlDbType.NVarChar)
                    ' The size follows the trimmed text, so "Year A" gives 6.
                    intsize.Add(txtYearLable.Text.Trim.Length)

                    strcol.Add("STARTDATE")
                    strvalue.Add(dtStartdate.EditValue)
                    strcoldatatype.Add(1)
                    strcolsize.Add(SqlDbType.DateTime)
                    intsize.Add(15)

                    strcol.Add("ENDDATE")
                    strvalue.Add(dtEnddate.EditValue)
                    strcoldatatype.Add(1)
                    strcolsize.Add(SqlDbType.DateTime)
                    intsize.Add(15)

                    strcol.Add("BLNYES")
                    strvalue.Add(blnYes)
                    strcoldatatype.Add(1)
                    strcolsize.Add(SqlDbType.Bit)
                    intsize.Add(1)

                    Try
                        ' The form opens a transaction only when none is active, and it commits or
                        ' rolls back only one it opened itself. If a caller's transaction is
                        ' already open, the procedure runs but the form stays open without setting
                        ' DialogResult.
                        If objDB.blnTran = False Then
                            objDB.BeginTran()
                            blnTranOpened = True
                        Else
                            blnTranOpened = False
                        End If
                        objDB.storeProcedureNonQuery("RTNSETFISCALYEAR", strcol, strvalue, strcoldatatype, strArValue, strcolsize, intsize)

                        If blnTranOpened = True Then
                            If objDB.blnTran = True Then
                                objDB.CommitTran()
                                strArValue(0).ToString()
                                Me.DialogResult = Windows.Forms.DialogResult.OK
                                Me.Close()
                            End If
                        End If
                    Catch exT As Exception
                        If blnTranOpened = True Then
                            If objDB.blnTran = True Then
                                objDB.RollbackTran()
                            End If
                        End If
                        WriteLog(exT.ToString)
                        If show_error = True Then
                            XtraMessageBox.Show(exT.ToString)
                        End If
                    End Try
                End If
            Else
                ' Without the edit/delete right, the form shows a message and saves nothing.
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            End If
        Catch exp As Exception
            WriteLog(exp.ToString)
            If show_error = True Then
                XtraMessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ' This function validates the year label and start date and checks for a duplicate year label.
    Private Function ValidateName(Optional ByVal strID As String = "") As Boolean
        Try

            ' Checking duplicate name in both Save and Modify mode.
            Dim strCheckName As String

            If intSaveMode = "2" Then
                strCheckName = objDB.cmdExecuteScalar("SELECT YEARLABEL FROM RTNYEARTYPE WHERE UPPER(YEARLABEL) =N'" & Replace(UCase(Trim(txtYearLable.Text)), "'", "''", , , CompareMethod.Binary) & "' AND YEARTYPEID <> '" & intFCYearID & "'", False)
            Else
                strCheckName = objDB.cmdExecuteScalar("SELECT YEARLABEL FROM RTNYEARTYPE WHERE UPPER(YEARLABEL)=N'" & Replace(UCase(Trim(txtYearLable.Text)), "'", "''", , , CompareMethod.Binary) & "'", False)
            End If

            If dtStartdate.EditValue Is Nothing Then
                XtraMessageBox.Show(Me, Message("RT54"), strDVTitleRetnetion, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)
                dtStartdate.Focus()
                Return False
            End If

            If txtYearLable.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("RT55"), strDVTitleRetnetion, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)
                txtYearLable.Focus()
                Return False
            End If

            ' Any scalar result other than "-1" counts as an existing label with the same name.
            If Not strCheckName = CStr(-1) Then
                XtraMessageBox.Show(Me, Message("RT07"), strDVTitleRetnetion, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Asterisk)
                txtYearLable.Focus()
                Return False
            Else
                Return True
            End If
        Catch exp As Exception
            WriteLog(exp.ToString)
            If show_error = True Then
                XtraMessageBox.Show(exp.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Closes with Cancel and writes nothing.
    ''' </summary>
    Private Sub cmdCancelYearDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelYearDef.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The end date is always the start plus one year, minus one day. A start of 1 April gives 31
    ''' March of the next year. A start of 29 February moves to 28 February a year on, so the end
    ''' becomes 27 February.
    ''' </summary>
    Private Sub dtStartdate_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartdate.EditValueChanged
        Try
            Dim dtEnd As Date
            dtEnd = CDate(dtStartdate.EditValue)
            dtEnd = dtEnd.AddYears(1)
            dtEnd = dtEnd.AddDays(-1)
            dtEnddate.EditValue = dtEnd
        Catch exp As Exception
            WriteLog(exp.ToString)
            If show_error = True Then
                XtraMessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
End Class
