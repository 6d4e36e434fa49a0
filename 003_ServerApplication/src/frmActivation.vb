Imports DevExpress.XtraEditors
Imports DVCommon.ModMain
Imports Microsoft.Win32

''' <summary>
''' Enters a licence key. Mode "S": the server key with the registration (DVSBKEY, DVSBREG); "OA": an
''' additional-users key (DVSB1, DVSB2 ... counted by Key#); "OCR": the OCR add-on key (OCRKey, OFLAG).
''' A key is stored only when the key checks of MainModule accept it; OK then, else the dialog stays.
''' The callers rearrange the groups for "OA" and "OCR" before showing it.
''' </summary>
Public Class frmActivation
    Private strMode As String

    Public Sub New(ByVal mode As String)
        InitializeComponent()
        strMode = mode.ToUpperInvariant()
        If strMode = "OCR" Then gdKeys.Visible = False
    End Sub

    Private Sub frmActivation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDVTitleServer
            If strMode = "OCR" Then
                ' The caller has moved the name boxes into the key group; the key gets their label.
                ' The buttons go below the key group and the window ends below them.
                lblKey.Visible = False
                grpKeys.Height = grpKey.Bottom + 5
                CmdActivate.Top = grpKeys.Bottom + 10
                cmdCancel.Top = CmdActivate.Top
                Me.ClientSize = New Size(Me.ClientSize.Width, CmdActivate.Bottom + 10)
            Else
                FillKeys()
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>The keys already stored (server key and additional-users keys).</summary>
    Private Sub FillKeys()
        Dim dt As New DataTable
        dt.Columns.Add("PRODUCT", GetType(String))
        dt.Columns.Add("KEY", GetType(String))
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
        If key IsNot Nothing Then
            Dim strKey As String = CStr(key.GetValue("DVSBKEY", ""))
            If strKey <> "" Then dt.Rows.Add("Melranex Server", FormatKey(Decrypt(strKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)))
            Dim intKeys As Integer = CInt(Val(key.GetValue("Key#", "1")))
            For i As Integer = 1 To intKeys - 1
                strKey = CStr(key.GetValue("DVSB" & i, ""))
                If strKey <> "" Then dt.Rows.Add("Additional Users", FormatKey(Decrypt(strKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)))
            Next
        End If
        gdKeys.DataSource = dt
    End Sub

    Private Shared Function FormatKey(ByVal strKey As String) As String
        If strKey Is Nothing Then Return ""
        Dim parts As New List(Of String)
        For k As Integer = 0 To strKey.Length - 1 Step 5
            parts.Add(Mid(strKey, k + 1, 5))
        Next
        Return String.Join(" - ", parts.ToArray)
    End Function

    ''' <summary>The key as typed, without separators: 25 characters, or Nothing.</summary>
    Private Function EnteredKey() As String
        Dim strKey As String = txtkey.Text.Replace("-", "").Replace(" ", "").Trim.ToUpperInvariant()
        If strKey.Length <> 25 Then Return Nothing
        Return strKey
    End Function

    Private Function Required(ByVal txt As TextEdit) As Boolean
        If txt.Text.Trim <> "" Then Return True
        XtraMessageBox.Show(Me, Message("LC6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
        txt.Focus()
        Return False
    End Function

    Private Sub CmdActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdActivate.Click
        Try
            Select Case strMode
                Case "S"
                    If Not Required(txtFName) OrElse Not Required(txtLName) Then Exit Sub
                    If Not System.Text.RegularExpressions.Regex.IsMatch(txtEmail.Text.Trim, "^[^@\s]+@[^@\s]+\.[^@\s]+$") Then
                        XtraMessageBox.Show(Me, Message("LC7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtEmail.Focus()
                        Exit Sub
                    End If
                Case "OA"
                    If Not Required(txtFirstOA) OrElse Not Required(txtLastOA) Then Exit Sub
                Case "OCR"
                    If Not Required(txtFirst) OrElse Not Required(txtLast) Then Exit Sub
            End Select

            Dim strKey As String = EnteredKey()
            If strKey Is Nothing OrElse Not KeyAccepted(strKey) Then
                XtraMessageBox.Show(Me, Message("LC5"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtkey.Focus()
                Exit Sub
            End If

            Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSB\Server")
            Dim strEncrypted As String = Encrypt(strKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            Select Case strMode
                Case "S"
                    key.SetValue("DVSBKEY", strEncrypted)
                    Dim strRegistered As String = If(txtCompany.Text.Trim <> "", txtCompany.Text.Trim, txtFName.Text.Trim & " " & txtLName.Text.Trim)
                    key.SetValue("DVSBREG", Encrypt(strRegistered, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
                    If CStr(key.GetValue("Key#", "")) = "" Then key.SetValue("Key#", "1")
                    blnTrail = False
                Case "OA"
                    ' Additional keys are DVSB1 ... DVSB(Key#-1); Key# counts on.
                    Dim intNo As Integer = Math.Max(1, CInt(Val(key.GetValue("Key#", "1"))))
                    key.SetValue("DVSB" & intNo, strEncrypted)
                    key.SetValue("Key#", CStr(intNo + 1))
                Case "OCR"
                    key.SetValue("OCRKey", strEncrypted)
                    Registry.LocalMachine.CreateSubKey("Software\SYSDSBK").SetValue("OFLAG", Encrypt("THREE", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192))
            End Select
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The key checks of MainModule, in the order IsRegister tries them for a server or
    ''' additional-users key; the OCR checks for an OCR key. A key already stored is not taken twice.
    ''' </summary>
    Private Function KeyAccepted(ByVal strKey As String) As Boolean
        Dim k1 As String = strKey.Substring(0, 5), k2 As String = strKey.Substring(5, 5), k3 As String = strKey.Substring(10, 5)
        Dim k4 As String = strKey.Substring(15, 5), k5 As String = strKey.Substring(20, 5)
        If strMode = "OCR" Then
            If blnEnterpriseEdition Then Return ValidateKeyMelranexEnterpriseOCR(k1, k2, k3, k4, k5)
            Return ValidateKeyOCR(k1, k2, k3, k4, k5)
        End If
        Dim blnValid As Boolean = (ValidateKey(k1, k2, k3, k4, k5) And blnEnterpriseEdition = False) _
            OrElse ValidateKeyMelranexEnterprise(k1, k2, k3, k4, k5) _
            OrElse ValidateKeyMelranexEnterpriseNFR(k1, k2, k3, k4, k5)
        If Not blnValid Then Return False
        If strMode = "OA" Then
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
            Dim stored As New List(Of String)
            stored.Add(CStr(key.GetValue("DVSBKEY", "")))
            For i As Integer = 1 To CInt(Val(key.GetValue("Key#", "1"))) - 1
                stored.Add(CStr(key.GetValue("DVSB" & i, "")))
            Next
            For Each s As String In stored
                If s <> "" AndAlso Decrypt(s, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192) = strKey Then Return False
            Next
        End If
        Return True
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
