' Adds or edits one entry in the checkout user list (name, phone, email, notes). The parameterless
' constructor keeps save mode "1" for a new entry, while the six-argument constructor stores an
' existing entry's values, which Load then copies into the editors, and switches to mode "2". Save
' checks the user's right, then calls CheckUserExists to reject an empty or duplicate name, then
' sends parallel parameter lists to the RTNSETCOUSER stored procedure. Only a successful save
' closes the form with DialogResult OK; Cancel closes it with DialogResult Cancel.
Imports DevExpress.XtraEditors
Imports DVCommon.ModMain
Imports System.Drawing
Public Class frmRTNCOUser
    ''' <summary>
    ''' "1" means add and "2" means edit; it is passed as INTSAVEMOD and decides which duplicate
    ''' query runs and whether COUSERID carries an ID.
    ''' </summary>
    Private intSaveMode As Char = "1"c
    Private strCOUserID As String
    Private strCOUserName As String
    Private strCOUserPhone As String
    Private strCOUserEmail As String
    Private strCOUserNotes As String
    Private strUseridRef As String

    ''' <summary>
    ''' Edit-mode constructor; strCOUserName is kept so the duplicate check can skip the entry's own
    ''' current name.
    ''' </summary>
    Public Sub New(ByVal strCOUID As String, ByVal strCOName As String, ByVal strCOPhone As String, ByVal strCOEmail As String, ByVal strCONOtes As String, Optional ByVal strUserid As String = Nothing)
        InitializeComponent()
        strCOUserID = strCOUID
        strCOUserName = strCOName
        strCOUserPhone = strCOPhone
        strCOUserEmail = strCOEmail
        strCOUserNotes = strCONOtes
        strUseridRef = strUserid
        intSaveMode = "2"c
    End Sub

    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' With the parameterless constructor the fields are Nothing, so the editors start empty;
    ''' errors are logged and only shown when show_error is set.
    ''' </summary>
    Private Sub frmRTNCOUser_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            txtEmail.Text = strCOUserEmail
            txtPhone.Text = strCOUserPhone
            txtUser.Text = strCOUserName
            MemoNotes.Text = strCOUserNotes
        Catch ex As System.Exception
            WriteLog(ex.ToString())
            If DVCommon.ModMain.show_error Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim bReturn As Boolean

        Dim strFieldNames As New ArrayList
        Dim strFieldValues As New ArrayList
        Dim intParameterDirection As New ArrayList
        Dim intParameterDataType As New ArrayList
        Dim intSize As New ArrayList
        Dim strResult As New ArrayList

        Try
            ' Without the right, message RT26 is shown and the form stays open.
            If RTNAppRight(RTNRIGHT.CHECKOUTRECORDS) Then   'if user has right to Set  checkout right

                ' Validation runs before any parameter is built, so a rejected name never reaches
                ' the database.
                If CheckUserExists() = False Then Return

                ' The five lists are parallel: index i in each describes the same parameter, so
                ' every parameter must add exactly one item to every list in the same order.
                strFieldNames.Add("INTSAVEMOD")
                strFieldValues.Add(intSaveMode)
                intParameterDirection.Add(1)                            'Specifies the Parameter was input type
                intParameterDataType.Add(SqlDbType.Char)                     'Specifies the Parameter Data Type as Text
                intSize.Add(1)                      'Specifies the Maximum Size of this parameter

                ' Direction 3 is ParameterDirection.InputOutput; edit mode passes the existing ID,
                ' add mode passes DBNull, size 10.
                strFieldNames.Add("COUSERID")
                If intSaveMode = "2" Then
                    strFieldValues.Add(strCOUserID)
                Else
                    strFieldValues.Add(DBNull.Value)
                End If
                intParameterDirection.Add(3)
                intParameterDataType.Add(SqlDbType.Char)                  'Specifies the Parameter Data Type as Text
                intSize.Add(10)                      'Specifies the Maximum Size of this parameter

                strFieldNames.Add("COUSERNAME")
                strFieldValues.Add(txtUser.Text.Trim)
                intParameterDirection.Add(1)                            'Specifies the Parameter was input type
                intParameterDataType.Add(SqlDbType.NVarChar)                  'Specifies the Parameter Data Type as Text
                ' Size is the trimmed text length, so "Ann Lee" gives 7 and an empty field gives
                ' 0.
                intSize.Add(txtUser.Text.Trim.Length)   'Specifies the Maximum Size of this parameter

                strFieldNames.Add("COUSERPHONE")
                strFieldValues.Add(txtPhone.Text.Trim)
                intParameterDirection.Add(1)                            'Specifies the Parameter was input type
                intParameterDataType.Add(SqlDbType.NVarChar)                  'Specifies the Parameter Data Type as Text
                intSize.Add(txtPhone.Text.Trim.Length)   'Specifies the Maximum Size of this parameter

                strFieldNames.Add("COUSEREMAIL")
                strFieldValues.Add(txtEmail.Text.Trim)
                intParameterDirection.Add(1)                            'Specifies the Parameter was input type
                intParameterDataType.Add(SqlDbType.NVarChar)                  'Specifies the Parameter Data Type as Text
                intSize.Add(txtEmail.Text.Trim.Length)   'Specifies the Maximum Size of this parameter

                strFieldNames.Add("COUSERNOTES")
                strFieldValues.Add(MemoNotes.Text.Trim)
                intParameterDirection.Add(1)                            'Specifies the Parameter was input type
                intParameterDataType.Add(SqlDbType.NVarChar)                  'Specifies the Parameter Data Type as Text
                intSize.Add(MemoNotes.Text.Trim.Length)   'Specifies the Maximum Size of this parameter


                Try

                    ' The method owns the transaction only if none was open; bReturn records that,
                    ' so an outer caller's transaction is left for that caller to commit or roll
                    ' back.
                    If objDB.blnTran = False Then
                        objDB.BeginTran()
                        bReturn = True
                    Else
                        bReturn = False
                    End If

                    objDB.storeProcedureNonQuery("RTNSETCOUSER", strFieldNames, strFieldValues, intParameterDirection, strResult, intParameterDataType, intSize)

                    If bReturn = True AndAlso objDB.blnTran Then
                        objDB.CommitTran()
                        Dim value = strResult(0).ToString
                    End If
                Catch ex As Exception
                    ' Rolls back only a transaction this method began, then rethrows so the outer
                    ' handler logs it and DialogResult is never set.
                    If bReturn = True AndAlso objDB.blnTran Then
                        objDB.RollbackTran()
                    End If
                    Throw
                End Try
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
            ' Reached only after the procedure ran without throwing.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As System.Exception
            WriteLog(ex.ToString())
            If DVCommon.ModMain.show_error Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Function CheckUserExists() As Boolean
        Try

            Dim strUsername As String = txtUser.Text.Trim

            ' A name of only spaces trims to "" and is rejected with message RT31.
            If strUsername = Nothing OrElse strUsername = "" Then
                XtraMessageBox.Show(Message("RT31"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return False
            End If

            Dim strResult As String
            ' Names are compared in uppercase using Cl_En, with single quotes doubled, so "O'Neil"
            ' becomes O''NEIL in the SQL; edit mode also skips the entry's own current name, so
            ' saving it unchanged is not flagged as a duplicate.
            If intSaveMode = "2" Then
                strResult = CStr(objDB.cmdExecuteScalar("SELECT COUSERNAME UNAME" + _
                  " FROM RTNCOUSERLIST" + _
                              " WHERE UPPER(COUSERNAME)=N'" & Replace(strUsername.ToUpper(Cl_En), "'", "''") & "'" + _
                                         " AND UPPER(COUSERNAME)<>N'" & Replace(strCOUserName.ToUpper(Cl_En), "'", "''") & "'" + _
                                                         " AND (DELETEFLAG=1)" + _
                                            " UNION SELECT USERNAME UNAME FROM USERMASTER" + _
                                                " WHERE UPPER(USERNAME)=N'" & Replace(strUsername.ToUpper(Cl_En), "'", "''") & "'" + _
                                                                " AND (DELFLAG=1)", False))
            Else
                ' Add mode checks the new name against every RTNCOUSERLIST row with DELETEFLAG=1
                ' and every USERMASTER row with DELFLAG=1.
                strResult = CStr(objDB.cmdExecuteScalar("SELECT COUSERNAME UNAME" + _
                  " FROM RTNCOUSERLIST" + _
                              " WHERE UPPER(COUSERNAME)=N'" & Replace(strUsername.ToUpper(Cl_En), "'", "''") & "'" + _
                                                         " AND (DELETEFLAG=1)" + _
                                            " UNION SELECT USERNAME UNAME FROM USERMASTER" + _
                                                " WHERE UPPER(USERNAME)=N'" & Replace(strUsername.ToUpper(Cl_En), "'", "''") & "'" + _
                                                                " AND (DELFLAG=1)", False))
            End If

            ' Any result other than "-1" or empty counts as a match and is rejected with message
            ' RT32.
            If strUsername <> Nothing AndAlso (strResult <> "-1" AndAlso strResult <> "") Then
                XtraMessageBox.Show(Message("RT32"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Return True

        Catch ex As Exception
            WriteLog(ex.ToString())
            If DVCommon.ModMain.show_error Then
                XtraMessageBox.Show(ex.ToString())
            End If
        End Try
    End Function

    ''' <summary>
    ''' Closes without saving.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
