' Dialog for adding or renaming a hold type. The parameterless constructor leaves the form in save
' mode "1" (new). The two-argument constructor switches to mode "2" and keeps the existing ID and
' name, and the Load handler copies that name into the text box. Saving first runs ValidateName to
' reject an empty or duplicate name. It then passes the mode, ID and trimmed name to the
' RTNSETHOLDTYPE stored procedure and closes with OK only if that call succeeds.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DVCommon.ModMain
Imports System.Data.SqlClient

Public Class FrmRTNHoldType

    ''' <summary>
    ''' Existing hold type ID, set only by the edit constructor; it is sent to the procedure and
    ''' excluded from the duplicate check in mode "2".
    ''' </summary>
    Dim intHTID As String
    ''' <summary>
    ''' Save mode: "1" adds a new hold type and "2" updates the one in intHTID; it is sent as the
    ''' INTSAVEMOD parameter.
    ''' </summary>
    Dim intSaveMode As Char = "1"
    Dim strHoldTypeName As String
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(intHoldTID As String, strHTLable As String)
        MyBase.New()
        InitializeComponent()
        Me.intHTID = intHoldTID
        Me.intSaveMode = "2"
        Me.strHoldTypeName = strHTLable
    End Sub

    Private Sub cmdSaveHoldtype_Click(sender As Object, e As EventArgs) Handles cmdSaveHoldtype.Click
        Dim rIpProprtyNameArr As New ArrayList()
        Dim rIpPropertyValArr As New ArrayList()
        Dim iPropertyLenArr As New ArrayList()
        Dim dataTypeArr As New ArrayList()
        Dim rOpPropValArray As New ArrayList()
        Dim propertySize As New ArrayList()
        Try
            If ValidateName("") = True Then
                ' Each parameter adds one entry at the same index in the parallel lists, so all
                ' lists must grow in step: name, value, length, SQL type and size.
                rIpProprtyNameArr.Add("INTSAVEMOD")
                rIpPropertyValArr.Add(intSaveMode)
                iPropertyLenArr.Add(1)
                dataTypeArr.Add(SqlDbType.Char)
                propertySize.Add(1)

                rIpProprtyNameArr.Add("HOLDTYPEID")
                If intSaveMode = "2" Then
                    rIpPropertyValArr.Add(intHTID)
                Else
                    ' In mode "1" there is no ID yet, so a database null is sent.
                    rIpPropertyValArr.Add(DBNull.Value)
                End If
                iPropertyLenArr.Add(3)
                dataTypeArr.Add(SqlDbType.Char)
                propertySize.Add(10)

                rIpProprtyNameArr.Add("HOLDNAME")
                rIpPropertyValArr.Add(txtHoldtypeName.Text.Trim)
                iPropertyLenArr.Add(1)
                dataTypeArr.Add(SqlDbType.NVarChar)
                ' The size equals the length of the trimmed name, the same text that was added as
                ' the value.
                propertySize.Add(txtHoldtypeName.Text.Trim.Length)

                Dim IntTran As Boolean
                Try
                    ' A transaction is opened only if none is active, and IntTran records this so
                    ' that commit or rollback happen only for a transaction this method began.
                    If objDB.blnTran = False Then
                        objDB.BeginTran()
                        IntTran = True
                    Else
                        IntTran = False
                    End If
                    objDB.storeProcedureNonQuery("RTNSETHOLDTYPE", rIpProprtyNameArr, rIpPropertyValArr, iPropertyLenArr, rOpPropValArray, dataTypeArr, propertySize)

                    Dim strID As String = rOpPropValArray(0).ToString()

                    If IntTran = True And objDB.blnTran = True Then
                        objDB.CommitTran()
                    End If

                Catch ex As Exception
                    If IntTran = True And objDB.blnTran = True Then
                        objDB.RollbackTran()
                    End If
                    ' Rethrowing passes the error to the outer handler, which logs it and leaves
                    ' the dialog open without setting a result.
                    Throw
                End Try
                Me.DialogResult = DialogResult.OK
                Me.Close()

            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the trimmed name is non-empty and no other hold type has it, ignoring
    ''' case. If an exception is caught, nothing is returned, so the result is False and the save is
    ''' skipped.
    ''' </summary>
    Private Function ValidateName(Optional strID As String = "") As Boolean
        Try
            If txtHoldtypeName.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("RT42"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtHoldtypeName.Focus()
                Return False
            End If
            Dim strTitleName As String

            ' In edit mode the current record is excluded, so keeping its own name or changing
            ' only its case is not a duplicate. Quotes are doubled to keep the name inside the SQL
            ' literal.
            If Me.intSaveMode = "2" Then
                strTitleName = objDB.cmdExecuteScalar("SELECT HOLDTYPENAME FROM RTNHOLDTYPE WHERE UPPER(HOLDTYPENAME) =N'" & Replace(UCase(Trim(txtHoldtypeName.Text)), "'", "''") & "' AND HOLDTYPEID <> '" & Replace(intHTID, "'", "''") & "'", False)
            Else
                strTitleName = objDB.cmdExecuteScalar("SELECT HOLDTYPENAME FROM RTNHOLDTYPE WHERE UPPER(HOLDTYPENAME)=N'" & Replace(UCase(Trim(txtHoldtypeName.Text)), "'", "''") & "'", False)
            End If
            ' This code treats the scalar result "-1" as no matching row, and any other value
            ' means the name is already taken.
            If strTitleName <> CStr(-1) Then
                XtraMessageBox.Show(Me, Message("RT10"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtHoldtypeName.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    Private Sub FrmRTNHoldType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            Me.txtHoldtypeName.Text = Me.strHoldTypeName
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdCancelHoldType_Click(sender As Object, e As EventArgs) Handles cmdCancelHoldType.Click
        ' Cancel tells the caller that nothing was saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub pnlHoldType_Paint(sender As Object, e As PaintEventArgs) Handles pnlHoldType.Paint

    End Sub
End Class
