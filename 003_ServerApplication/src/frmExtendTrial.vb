' A dialog that extends a trial period whose state lives in encrypted values under HKLM
' Software\SYSDSBK. Activate reads the extension counter CNT and refuses once it reaches 2. It
' then requires a first name, a last name and a key equal to a fixed value. After that it rewrites
' INSTALLDATE with today, INSTALLFLAG with "FALSE" and CNT with the incremented count. The caller
' reads the outcome from DialogResult: OK on success, Abort at the limit, Cancel from the Cancel
' button.
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports DVCommon
Public Class frmExtendTrial
    Private Sub CmdActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdActivate.Click
        Try
            Dim sDate As String
            Dim strCNT As String
            Dim iCNT As Integer
            ' OpenSubKey returns Nothing when the key is absent, so the chained GetValue throws
            ' and the error lands in the Catch block; the key and CNT must already exist.
            strCNT = Registry.LocalMachine.OpenSubKey("Software\SYSDSBK", False).GetValue("CNT")
            ' The decrypted text is converted implicitly to Integer; every Encrypt call below uses
            ' the same arguments, so the stored values round-trip through this Decrypt.
            iCNT = Decrypt(strCNT, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            ' Counter 0 or 1 passes and becomes 1 or 2; at 2 the dialog aborts, allowing two
            ' extensions in all.
            If iCNT >= 2 Then
                XtraMessageBox.Show(Me, "Your limit for activate trial period is exceeded.", strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Exit Sub
            End If
            If txtFirst.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("LC6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtFirst.Focus()
                Exit Sub
            End If
            If txtLast.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("LC6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtLast.Focus()
                Exit Sub
            End If
            ' An empty key and a wrong key both show the same LC5 message, and neither moves
            ' focus.
            If txtkey.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("LC5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If txtkey.Text.Trim <> "DR6BZE5Y8WQ39X8721LTCA5GK" Then
                XtraMessageBox.Show(Me, Message("LC5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The date is encrypted as MM/dd/yyyy text, so whatever reads INSTALLDATE back must
            ' parse that format.
            sDate = Encrypt(Format(Today, "MM/dd/yyyy"), "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            ' Date and flag are written before the counter, so a failure on a later write leaves
            ' the new date stored with the old count.
            Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("INSTALLDATE", sDate)
            sDate = Encrypt("FALSE", "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("INSTALLFLAG", sDate)
            iCNT = iCNT + 1
            ' The Integer is converted implicitly to a string before encryption.
            sDate = Encrypt(iCNT, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("CNT", sDate)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub frmExtendTrial_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If ModMain.show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
End Class
