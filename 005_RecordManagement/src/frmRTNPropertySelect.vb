''' <summary>
''' A dialog for picking one property. On load it fills a checked list box from the PROPERTIES
''' table, sorted by name. OK copies the first checked item's ID and name into Propertyid and
''' PropertyValue and sets DialogResult to OK, so the caller should read those properties only after
''' an OK result. Cancel closes without touching them.
''' </summary>
Public Class frmRTNPropertySelect
    Private dsProp As DataSet
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private _strProId As String
    Public Property Propertyid() As String
        Get
            Return _strProId
        End Get
        Set(ByVal Value As String)
            _strProId = Value
        End Set
    End Property
    Private _strProValue As String
    Public Property PropertyValue() As String
        Get
            Return _strProValue
        End Get
        Set(ByVal Value As String)
            _strProValue = Value
        End Set
    End Property

    Private Sub frmRTNPropertySelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Icon = My.Resources.Retention_AppIcon
            dsProp = New DataSet
            dsProp = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME  FROM PROPERTIES ORDER BY PROPERTYNAME")
            clbxIndex.DataSource = dsProp.Tables(0)
            ' Column captions default to the column names, so the list shows PROPERTYNAME and its
            ' values are PROPERTYID.
            clbxIndex.DisplayMember = dsProp.Tables(0).Columns(1).Caption
            clbxIndex.ValueMember = dsProp.Tables(0).Columns(0).Caption
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Dim check As DevExpress.XtraEditors.BaseCheckedListBoxControl.CheckedIndexCollection = clbxIndex.CheckedIndices
            ' Only the first checked index is read; any other checked items are ignored.
            Propertyid = CStr(clbxIndex.GetItemValue(check.Item(0)))
            PropertyValue = clbxIndex.GetItemText(check.Item(0))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub clbxIndex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbxIndex.SelectedIndexChanged
        Try
            ' Moving the selection clears every check, so a check never carries over to a newly
            ' selected item. Any failure here is silently ignored.
            clbxIndex.UnCheckAll()
        Catch ex As Exception
        End Try
    End Sub
End Class
