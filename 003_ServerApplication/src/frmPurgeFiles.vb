Imports DevExpress.XtraEditors
Imports DVCommon.ModMain

''' <summary>
''' Confirms with the user, then permanently deletes the documents in the recycle bin (deleted,
''' not records) last changed before the chosen date, with their versions; each is noted in the
''' permanent-deletion trail.
''' </summary>
Public Class frmPurgeFiles

    Private Sub frmPurgeFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            dtpPurgeDate.DateTime = Now.Date
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdPurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPurge.Click
        Try
            If XtraMessageBox.Show(Me, Message("PU3"), strDVTitleServer, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            Dim arrP As New ArrayList, arrV As New ArrayList
            arrP.Add("PURGEDATE") : arrV.Add(dtpPurgeDate.DateTime.Date)
            Dim strWhere As String = "FILEDELETEFLAG='Y' AND DOCUMENTTYPE<>'1' AND ISNULL(MODIFIEDDATE,IMPORTDATE) < @PURGEDATE"
            Dim intCount As Integer
            intCount = CInt(objDB.cmdExecuteScalar("SELECT COUNT(*) FROM CONTAINER WHERE " & strWhere, False, arrP, arrV))
            arrP.Add("USERID") : arrV.Add(strUserId)
            objDB.BeginTran()
            Try
                objDB.cmdExecuteNonQuery("INSERT INTO PERMANENTDELTRAIL (FILEFOLDERID,FILEPATH,USERID,EVENTTIME,REMARKS) " & _
                                         "SELECT FILEID,dbo.NAMEPATH(FILEID,'X'),@USERID,GETDATE(),'Purge' FROM CONTAINER WHERE " & strWhere, arrP, arrV)
                ' A version's id is the document's id followed by a 5-digit number.
                objDB.cmdExecuteNonQuery("DELETE FROM FILEVERSION WHERE LEFT(FILEID, LEN(FILEID) - 5) IN (SELECT FILEID FROM CONTAINER WHERE " & strWhere & ")", arrP, arrV)
                objDB.cmdExecuteNonQuery("DELETE FROM CONTAINER WHERE " & strWhere, arrP, arrV)
                objDB.CommitTran()
            Catch
                objDB.RollbackTran()
                Throw
            End Try
            Me.Cursor = Cursors.Default
            XtraMessageBox.Show(Me, Message("PU4") & " " & intCount, strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As System.Exception
            Me.Cursor = Cursors.Default
            WriteLogServer(ex.ToString())
            If show_error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
