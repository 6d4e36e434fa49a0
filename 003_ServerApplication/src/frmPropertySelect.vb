' Lets the user pick properties from the PROPERTIES table. On load, the form fills a checkable
' tree with every property, optionally filtered by the clause in strQuery. On OK, it deletes each
' unchecked property's row from the shared dataset. Callers then read the selection from dsProp,
' where Tables(0) holds only the checked rows.
Imports System.Data.SqlClient
Imports DVCommon.ModMain
Imports System.Data.OleDb

Public Class frmPropertySelect
  Public Shared dsProp As DataSet
  ''' <summary>
  ''' Extra SQL text placed between FROM PROPERTIES and ORDER BY, such as a WHERE clause. It must be
  ''' set before the form loads; an empty value loads every property.
  ''' </summary>
  Public strQuery As String
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub frmPropertySelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      LoadApplicationIcon(Me)
      dsProp = New DataSet
      If strQuery = "" Then
        dsProp = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME ,DATATYPE FROM PROPERTIES ORDER BY PROPERTYNAME")
      Else
        dsProp = objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME ,DATATYPE FROM PROPERTIES " & strQuery & " ORDER BY PROPERTYNAME")
      End If
      Me.trvProperty.ParentFieldName = dsProp.Tables(0).Columns(0).ColumnName
      Me.trvProperty.DataSource = dsProp.Tables(0)
      ' A primary key on PROPERTYID lets Rows.Find in btnOk_Click locate a row from a node's id.
      Dim pk(1) As DataColumn
      pk(0) = dsProp.Tables(0).Columns(0)
      dsProp.Tables(0).PrimaryKey = pk
      Me.trvProperty.Columns("PROPERTYNAME").Caption = My.Resources.Cap_IndexName
      Me.trvProperty.Columns("DATATYPE").Visible = False
    Catch ex As Exception
      WriteLogServer(ex.ToString())
      If show_error = True Then
        MessageBox.Show(ex.ToString())
      End If
    End Try
  End Sub

  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
    Try
      Dim arrUncheck As ArrayList
      arrUncheck = New ArrayList
      ' Unchecked ids are gathered in one pass, and their rows are deleted in a second pass below.
      For i As Integer = 0 To trvProperty.Nodes.Count - 1
        If trvProperty.Nodes(i).Checked = False Then
          arrUncheck.Add(trvProperty.Nodes(i)("PROPERTYID"))
        End If
      Next
      Dim drRow As DataRow
      For k As Integer = 0 To arrUncheck.Count - 1
        drRow = dsProp.Tables(0).NewRow
        drRow = dsProp.Tables(0).Rows.Find(arrUncheck(k))
        drRow.Delete()
      Next
      ' AcceptChanges removes the rows marked Deleted for good, so dsProp keeps only the checked
      ' properties.
      dsProp.Tables(0).AcceptChanges()
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
    Catch ex As Exception
      WriteLogServer(ex.ToString())
      If show_error = True Then
        MessageBox.Show(ex.ToString())
      End If
    End Try
  End Sub

End Class
