' Purges audit history older than a chosen date. The load handler sets the date picker to today.
' The purge handler first asks for a Yes/No confirmation, then deletes AUDITEVENT and
' PERMANENTDELTRAIL rows whose EVENTTIME is earlier than that date, reports the cutoff and closes.
' Errors are logged and shown only when show_error is set.
Imports System.Data.SqlClient
Imports DVCommon.ModMain
Imports System
Imports System.Drawing.Color
Imports System.Windows.Forms.CheckState
Imports System.Data.OleDb
Imports DevExpress.XtraEditors

Public Class frmPurgeAudit

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

		Try
			Me.Close()
		Catch ex As Exception
      If show_error = True Then
        MessageBox.Show(ex.ToString())
      End If
		End Try
	End Sub

	Private Sub cmdPurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPurge.Click
		Try
			' No is the default button, so pressing Enter cancels the purge.
			If XtraMessageBox.Show(Message("GN2"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
			' The date is formatted with the DateFormat resource and compared with a strict
			' less-than, so events on the chosen date are kept. The same cutoff is used for both
			' tables.
			objDB.cmdExecuteNonQuery("DELETE FROM AUDITEVENT WHERE AUDITEVENT.EVENTTIME < '" & Strings.Format(dtpPurgeDate.DateTime, My.Resources.DateFormat) & "'", Nothing, Nothing, Nothing, Nothing)
			objDB.cmdExecuteNonQuery("DELETE FROM PERMANENTDELTRAIL WHERE EVENTTIME < '" & Strings.Format(dtpPurgeDate.DateTime, My.Resources.DateFormat) & "'", Nothing, Nothing, Nothing, Nothing)
      XtraMessageBox.Show(Message("PU1") & " " & dtpPurgeDate.DateTime & " " & Message("PU2"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
			Me.Close()
		Catch ex As System.Exception
      WriteLogServer(ex.ToString())
      If show_error = True Then
        MessageBox.Show(ex.ToString())
      End If
		End Try
	End Sub

	Private Sub frmPurgeAudit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
      LoadApplicationIcon(Me)
      Me.Text = strDVTitleServer
      ' Now.Date drops the time, so by default only events before today's midnight are purged.
      dtpPurgeDate.DateTime = Now.Date
		Catch ex As Exception
      WriteLogServer(ex.ToString())
      If show_error = True Then
				MessageBox.Show(ex.ToString())
			End If
		End Try
	End Sub
End Class
