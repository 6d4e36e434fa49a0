' Reads the stored activation keys from the local machine registry, decrypts each with the CPU
' identifier and lists them in a grid with the user count each grants. Any failure is logged and,
' when enabled, shown.
Imports Microsoft.Win32
Imports DVCommon

Public Class FrmKeyDetails

    Private Sub FrmKeyDetails_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oDS As New DataSet
        Dim oDT As New DataTable
        Dim strtemp As String
        Dim StrKey(4) As String
        Dim i As Int16
        Dim Key_Number As Int16
        Dim No_Of_User As Int16
        Dim odr As DataRow

        Try
            LoadApplicationIcon(Me)
            oDT.Columns.Add("Activation Keys", System.Type.GetType("System.String"))
            oDT.Columns.Add("# of Users", System.Type.GetType("System.String"))
            ' Only values DVSB1 through DVSB(Key#-1) are read, so a Key# of 1 or less leaves the
            ' grid empty.
            Key_Number = CShort(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Key#"))
            For i = 1 To Key_Number - 1
                strEncryptedKey = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DVSB" & i))
                strtemp = Decrypt(strEncryptedKey, CpuId, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)


                ' Each user-count character is shifted down 17 in ASCII, so 'C' (67) becomes "2".
                ' Above "M" at position 19, only position 7 counts; otherwise 'B' and 'D' there
                ' give 13.
                If Mid(strtemp, 19, 1) > "M" Then
                    No_Of_User = No_Of_User + Val(Chr(Asc(Mid(strtemp, 7, 1)) - 17))
                Else
                    No_Of_User = Val(Chr(Asc(Mid(strtemp, 7, 1)) - 17))
                    No_Of_User = No_Of_User * 10 + Val(Chr(Asc(Mid(strtemp, 19, 1)) - 17))
                End If

                odr = oDT.NewRow()
                ' Requires at least 25 characters; a shorter decrypted string throws and stops
                ' loading.
                StrKey(0) = strtemp.Substring(0, 5)
                StrKey(1) = strtemp.Substring(5, 5)
                StrKey(2) = strtemp.Substring(10, 5)
                StrKey(3) = strtemp.Substring(15, 5)
                StrKey(4) = strtemp.Substring(20, 5)


                odr("Activation Keys") = String.Join(" - ", StrKey)
                odr("# of Users") = No_Of_User
                oDT.Rows.Add(odr)
                ' Reset so the next key's one-digit branch doesn't add onto this count.
                No_Of_User = 0
            Next
            gdkeys.DataSource = oDT
            gvkeys.Columns(0).Width = 300
            gvkeys.Columns(1).Width = 70
        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If show_error Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            oDS = Nothing
            oDT = Nothing
        End Try
    End Sub


    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
