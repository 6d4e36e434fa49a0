' Edits the single email template stored with template type 1. Load reads that template into the
' sender, subject and HTML body editors. The placeholder buttons insert their Tag text at the
' caret of whichever editor last gained focus, as tracked in currentFocus. Save checks the user's
' right, validates the fields in order and writes all values through one stored procedure call.
Imports DevExpress.XtraEditors
Imports System.Text.RegularExpressions
Imports DVCommon

Public Class frmRTNEmailTemplate

    ''' <summary>
    ''' Holds "SUBJECT" or "BODY" while that editor has focus and "" otherwise; the placeholder
    ''' buttons insert nothing when it is "".
    ''' </summary>
    Private currentFocus As String = ""
    Private Sub frmRTNEmailTemplate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            Me.Icon = My.Resources.Retention_AppIcon
            Me.Text = strDVTitleRetnetion & " - " & Me.Text

            ' Only the first returned row is used; if there are no rows the editors keep their
            ' designer defaults.
            Dim dt As DataTable = objDB.cmdDataTable("SELECT FROMNAME,FROMEMAIL,EMAILSUBJECT,EMAILBODY FROM EMAILTEMPLATE WHERE TEMPLATETYPE=1")

            If dt.Rows.Count > 0 Then
                Me.txtFromName.Text = dt.Rows(0).Item("FROMNAME")
                Me.txtFromEmail.Text = dt.Rows(0).Item("FROMEMAIL")
                Me.txtSubject.Text = dt.Rows(0).Item("EMAILSUBJECT")
                ' The body is loaded as HTML markup, not plain text, so its formatting is kept.
                Me.txtBody.HtmlText = dt.Rows(0).Item("EMAILBODY")
            End If
            dt.Dispose()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim blnTran As Boolean
        Try
            ' Without the edit right nothing is validated or saved and the dialog stays open.
            If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
                If Me.txtFromEmail.Text.Trim = "" Then
                    XtraMessageBox.Show(Me, Message("RT14"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.txtFromEmail.Focus()
                    Exit Sub
                Else
                    Dim blnValidation = Regex.Match(Me.txtFromEmail.Text, "^([\w-]+\.)*?[\w-]+@[\w-]+\.([\w-]+\.)*?[\w]+$").Success
                    If blnValidation = False Then
                        XtraMessageBox.Show(Me, Message("RT14"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.txtFromEmail.Focus()
                        Exit Sub
                    End If
                End If

                If Me.txtSubject.Text.Trim = "" Then
                    XtraMessageBox.Show(Me, Message("RT15"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.txtSubject.Focus()
                    Exit Sub
                End If

                ' Checks the visible plain text rather than the HTML, so a body with formatting
                ' but no characters is rejected.
                If Me.txtBody.Text.Trim = "" Then
                    XtraMessageBox.Show(Me, Message("RT16"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.txtBody.Focus()
                    Exit Sub
                End If

                ' The two lists are shared rather than local and are read as parallel pairs, so
                ' each name must be added at the same position as its value.
                arrParam = New ArrayList
                arrValue = New ArrayList

                arrParam.Add("TEMPLATEID")
                arrValue.Add("ET00000001")

                arrParam.Add("TEMPLATETYPE")
                arrValue.Add(1)

                arrParam.Add("FROMNAME")
                arrValue.Add(Me.txtFromName.Text.Trim)

                arrParam.Add("FROMEMAIL")
                arrValue.Add(Me.txtFromEmail.Text)

                arrParam.Add("EMAILSUBJECT")
                arrValue.Add(Me.txtSubject.Text)

                arrParam.Add("EMAILBODY")
                arrValue.Add(Me.txtBody.HtmlText)

                Try
                    ' Starts a transaction only when none is already open; otherwise the update
                    ' joins the caller's transaction, which that caller commits or rolls back.
                    If objDB.blnTran = False Then
                        objDB.BeginTran()
                        blnTran = True
                    Else
                        blnTran = False
                    End If

                    objDB.storeProcedureNonQuery("UPDATEEMAILTEMPLATE", arrParam, arrValue)

                    If blnTran = True AndAlso (objDB.blnTran) Then
                        objDB.CommitTran()
                    End If

                Catch ex As Exception
                    ' Rolls back only a transaction opened here, then rethrows so the outer
                    ' handler logs it and the dialog stays open.
                    If blnTran = True AndAlso objDB.blnTran Then
                        objDB.RollbackTran()
                    End If
                    Throw
                End Try

                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the subject at the caret, adds the field with a space on each side, then puts the
    ''' caret after the trailing space. For example, with "Hi" and the caret at 2, inserting "X"
    ''' gives "Hi X " and caret 2 + 1 + 2 = 5.
    ''' </summary>
    Private Sub EnterFieldInSubject(ByVal field As String)
        Try
            Dim before As String = Me.txtSubject.Text.Substring(0, Me.txtSubject.SelectionStart)
            Dim after As String = Me.txtSubject.Text.Substring(Me.txtSubject.SelectionStart)
            Me.txtSubject.Text = before & " " & field & " " & after
            Me.txtSubject.SelectionStart = before.Length + field.Length + 2
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnName_Click(sender As Object, e As EventArgs) Handles btnName.Click
        Try
            If currentFocus = "SUBJECT" Then
                ' The button's Tag holds the placeholder text to insert.
                EnterFieldInSubject(btnName.Tag)
            ElseIf currentFocus = "BODY" Then
                Me.txtBody.Document.InsertText(Me.txtBody.Document.CaretPosition, btnName.Tag)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnDuedt_Click(sender As Object, e As EventArgs) Handles btnDuedt.Click
        Try
            If currentFocus = "SUBJECT" Then
                EnterFieldInSubject(btnDuedt.Tag)
            ElseIf currentFocus = "BODY" Then
                Me.txtBody.Document.InsertText(Me.txtBody.Document.CaretPosition, btnDuedt.Tag)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This placeholder is offered only for the body; it does nothing while the subject has focus.
    ''' </summary>
    Private Sub btnRecordList_Click(sender As Object, e As EventArgs) Handles btnRecordList.Click
        Try
            If currentFocus = "BODY" Then
                Me.txtBody.Document.InsertText(Me.txtBody.Document.CaretPosition, btnRecordList.Tag)
            End If
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub txtSubject_Enter(sender As Object, e As EventArgs) Handles txtSubject.Enter
        currentFocus = "SUBJECT"
    End Sub

    Private Sub txtBody_Enter(sender As Object, e As EventArgs) Handles txtBody.Enter
        currentFocus = "BODY"
    End Sub

    Private Sub txtBody_Leave(sender As Object, e As EventArgs) Handles txtBody.Leave
        currentFocus = ""
    End Sub

    Private Sub txtSubject_Leave(sender As Object, e As EventArgs) Handles txtSubject.Leave
        currentFocus = ""
    End Sub
End Class
