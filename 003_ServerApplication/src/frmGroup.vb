Imports DevExpress.XtraEditors
Imports DVCommon.ModMain

''' <summary>
''' Adds (mode 1) or edits (mode 2, with the group's id) a group. After OK grId, grName and grDesc
''' hold the saved values.
''' </summary>
Public Class frmGroup
    Private intMode As Integer

    Public grId As String = ""
    Public grName As String = ""
    Public grDesc As String = ""

    Public Sub New(ByVal mode As Integer, ByVal groupId As String)
        InitializeComponent()
        intMode = mode
        grId = groupId
    End Sub

    Private Sub frmGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            If intMode = 2 Then
                Dim dt As DataTable = objDB.cmdDataTable("SELECT GROUPNAME,GROUPDESC FROM GROUPMASTER WHERE GROUPID=@GROUPID", New ArrayList From {"GROUPID"}, New ArrayList From {grId})
                If dt.Rows.Count > 0 Then
                    txtGroupName.Text = dt.Rows(0)("GROUPNAME").ToString
                    txtGroupDesc.Text = dt.Rows(0)("GROUPDESC").ToString
                End If
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If txtGroupName.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A6"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtGroupName.Focus()
                Exit Sub
            End If
            If CInt(objDB.cmdExecuteScalar("SELECT COUNT(GROUPID) FROM GROUPMASTER WHERE UPPER(GROUPNAME)=@GROUPNAME AND GROUPID<>@GROUPID", False, New ArrayList From {"GROUPNAME", "GROUPID"}, New ArrayList From {txtGroupName.Text.Trim.ToUpper, If(grId, "")})) > 0 Then
                XtraMessageBox.Show(Me, txtGroupName.Text.Trim & " " & Message("A7"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtGroupName.Focus()
                Exit Sub
            End If
            If intMode = 1 Then
                grId = GETMAXNO("GROUPMASTER", "GR", 6)
                If grId Is Nothing Then Exit Sub
            End If
            Dim arrP As New ArrayList, arrV As New ArrayList
            arrP.Add("GROUPID") : arrV.Add(grId)
            arrP.Add("GROUPNAME") : arrV.Add(txtGroupName.Text.Trim)
            arrP.Add("GROUPDESC") : arrV.Add(txtGroupDesc.Text.Trim)
            If intMode = 1 Then
                objDB.cmdExecuteNonQuery("INSERT INTO GROUPMASTER (GROUPID,GROUPNAME,GROUPDESC) VALUES (@GROUPID,@GROUPNAME,@GROUPDESC)", arrP, arrV)
            Else
                objDB.cmdExecuteNonQuery("UPDATE GROUPMASTER SET GROUPNAME=@GROUPNAME,GROUPDESC=@GROUPDESC WHERE GROUPID=@GROUPID", arrP, arrV)
            End If
            grName = txtGroupName.Text.Trim
            grDesc = txtGroupDesc.Text.Trim
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If show_error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
