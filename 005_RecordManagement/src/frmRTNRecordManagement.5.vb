' Fills the record search grid from the RTNSEARCHRECORDS stored procedure and widens the result
' table with one typed column per custom field, filling those columns from a third result set. It
' also drives the record log filter, the print buttons, and the custom field list with its new,
' edit and delete buttons. Each stored procedure call first rebuilds the form-level arrParam and
' arrValue lists, which are paired by index. After every reload or delete, the button enabled
' states are recalculated from the grid's row count.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid
Imports DBOperation
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports OpenVault
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports DevExpress.Utils.Menu
Imports DevExpress.Drawing
Imports DVCommon

Partial Public Class frmRTNRecordManagement
	Inherits DevExpress.XtraEditors.XtraForm

#Region "Initialize variables"
#End Region

#Region "Search Records"
	''' <summary>
	''' The tag picks the post-load behaviour: 0 updates the checkout and print buttons, 50 groups
	''' rows by SERIESPATH and applies the batch column layout, and any other value only binds the
	''' grid.
	''' </summary>
	Private Sub Fill_Records(tag As Integer, Strquery As String, StrqueryColl As String)
		Dim dsTable As DataSet = New DataSet()
		Dim MyDrow As DataRow
		' These lists are shared across the form, so they are recreated here to keep parameters
		' from an earlier call from being sent again.
		arrParam = New ArrayList
		arrValue = New ArrayList
		Dim blnGotData As Boolean
		Try
			arrParam.Add("INIT")
			arrValue.Add(1)
			arrParam.Add("SEARCHQUERY")
			arrValue.Add(Strquery)
			arrParam.Add("SEARCHQUERYCOLL")
			arrValue.Add(StrqueryColl)
			objDB.storeProcedureDataset("RTNSEARCHRECORDS", dsTable, arrParam, arrValue)

			' The second result set holds custom field definitions. Each one becomes a column
			' named by CUSTFIELDID and captioned with CFNAME. STATIC is stored as text, and an
			' unlisted type adds no column. An exception on one definition is ignored, so the
			' remaining definitions still get their columns.
			If dsTable.Tables.Contains("TABLE1") Then
				dsTable.Tables(1).TableName = "CUSTOMFIELD"
				For Each dr As DataRow In dsTable.Tables("CUSTOMFIELD").Rows
					Try
						Select Case dr("CFDATATYPE").ToString.ToUpper(Cl_En)
							Case "NUMERIC"
								dsTable.Tables(0).Columns.Add(dr("CUSTFIELDID"), Type.GetType("System.Double"))
								dsTable.Tables(0).Columns(dr("CUSTFIELDID")).Caption = dr("CFNAME")
							Case "TEXT"
								dsTable.Tables(0).Columns.Add(dr("CUSTFIELDID"), Type.GetType("System.String"))
								dsTable.Tables(0).Columns(dr("CUSTFIELDID")).Caption = dr("CFNAME")
							Case "STATIC"
								dsTable.Tables(0).Columns.Add(dr("CUSTFIELDID"), Type.GetType("System.String"))
								dsTable.Tables(0).Columns(dr("CUSTFIELDID")).Caption = dr("CFNAME")
							Case "DATE"
								dsTable.Tables(0).Columns.Add(dr("CUSTFIELDID"), Type.GetType("System.DateTime"))
								dsTable.Tables(0).Columns(dr("CUSTFIELDID")).Caption = dr("CFNAME")
						End Select
					Catch ex As Exception

					End Try
				Next
			End If

			' The third result set holds the stored custom field values, and the flag gates the
			' copy loop below.
			If dsTable.Tables.Contains("TABLE2") Then
				dsTable.Tables(2).TableName = "CFDATA"
				blnGotData = True
			End If

			For i As Integer = 0 To dsTable.Tables(0).Rows.Count - 1
				If blnGotData Then
					MyDrow = dsTable.Tables(0).Rows(i)
					' Value rows are matched to each record by RECORDID, read as Double. A cell is
					' written only while it is still DBNull, so the first matching value row for a
					' field wins.
					For Each r As DataRow In (From N In dsTable.Tables("CFDATA") Where N.Field(Of Double)("RECORDID") = dsTable.Tables(0).Rows(i)("RECORDID") Select N)
						If MyDrow(r("CUSTFIELDID")) Is DBNull.Value Then
							' Date columns need explicit parsing because the stored value is text,
							' while the column holds DateTime.
							If dsTable.Tables(0).Columns(r("CUSTFIELDID")).DataType.ToString = "System.DateTime" Then
								If r("CUSTFIELDVALUE").ToString.Trim = "" Then
									MyDrow(r("CUSTFIELDID")) = DBNull.Value
								Else
									' The text is split on "/" as month/day/year, so parts A/B/C
									' become New Date(C, A, B). Blank text leaves the cell null
									' instead.
									Dim dateString As String() = r("CUSTFIELDVALUE").ToString.Split("/")
									Dim frmDate As New Date(dateString(2), dateString(0), dateString(1))
									MyDrow(r("CUSTFIELDID")) = frmDate
								End If
							Else
								' Blank text becomes DBNull. Other text is assigned as it is, and
								' the DataTable converts it to the column type, such as Double for
								' a NUMERIC field.
								MyDrow(r("CUSTFIELDID")) = IIf(r("CUSTFIELDVALUE").ToString.Trim = "", DBNull.Value, r("CUSTFIELDVALUE"))
							End If
						End If
					Next
				End If
			Next
			gdRecordsSearch.DataSource = dsTable.Tables(0)
			dsTable.Dispose()
			' On a normal search, check-in/check-out is disabled when the first row's DOCUMENTTYPE
			' is 2. The button's Tag carries the focused row's CHECKOUTUSER: 0 shows the check-in
			' caption, 2 shows the check-out caption, and any other value keeps the previous
			' caption.
			If tag = 0 Then
				GridColumnSettingsSearch()
				If (gvRecordsSearch.RowCount > 0) Then
					If (gvRecordsSearch.GetRowCellValue(0, "DOCUMENTTYPE") = 2) Then
						cmdCOCIRecord.Enabled = False
					Else
						cmdCOCIRecord.Enabled = True
					End If
					cmdPrintCheckoutRecords.Enabled = True
					cmdCOCIRecord.Tag = gvRecordsSearch.GetFocusedRowCellValue("CHECKOUTUSER")
					If cmdCOCIRecord.Tag = 0 Then
						cmdCOCIRecord.Text = My.Resources.Resources.Cmd_Cap_CaheckIn
					ElseIf cmdCOCIRecord.Tag = 2 Then
						cmdCOCIRecord.Text = My.Resources.Resources.Cmd_Cap_CheckOut
					End If
				Else
					' With no rows, neither the checkout action nor the checkout print has
					' anything to act on.
					cmdCOCIRecord.Enabled = False
					cmdPrintCheckoutRecords.Enabled = False
				End If
			ElseIf tag = 50 Then
				' Batch mode groups the rows under their series path and expands every group, so
				' all records stay visible.
				gvRecordsSearch.Columns("SERIESPATH").GroupIndex = 0
				gvRecordsSearch.ExpandAllGroups()
				GridColumnSettingsBatch()
			End If
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then MessageBox.Show(ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Prints the search grid under the search report header.
	''' </summary>
	Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrintSearchRecord.Click
		Try
			Grid_Print(gdRecordsSearch, My.Resources.Report_Header_SearchRecords, 0)
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then MessageBox.Show(ex.ToString)
		End Try
	End Sub
#End Region

#Region "Record Log"
	Private Sub CmdShowRecordLog_Click(sender As Object, e As EventArgs) Handles CmdShowRecordLog.Click
		Try
			' A custom range (index 1) needs both dates before loading, and each missing date gets
			' its own message. The other option loads straight from the selection change handler.
			If rdDateRangeRecordLog.SelectedIndex = 1 Then
				If dtStartDateRecordLog.EditValue Is Nothing Then
					XtraMessageBox.Show(Me, Message("RT56"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If

				If dtEndDateRecordLog.EditValue Is Nothing Then
					XtraMessageBox.Show(Me, Message("RT57"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return
				End If
			End If
			Fill_RecordLog()
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then MessageBox.Show(ex.ToString)
		End Try
	End Sub

	Private Sub rdDateRangeRecordLog_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rdDateRangeRecordLog.SelectedIndexChanged
		Try
			' Index 0 disables the date pickers and reloads at once. Index 1 only enables the
			' pickers, and loading waits for the Show button.
			If rdDateRangeRecordLog.SelectedIndex = 0 Then
				dtStartDateRecordLog.Enabled = False
				dtEndDateRecordLog.Enabled = False
				Fill_RecordLog()
			ElseIf rdDateRangeRecordLog.SelectedIndex = 1 Then
				dtStartDateRecordLog.Enabled = True
				dtEndDateRecordLog.Enabled = True
			End If
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then MessageBox.Show(ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Prints the record log grid under its own report header.
	''' </summary>
	Private Sub cmdPrintRecordLog_Click(sender As Object, e As EventArgs) Handles cmdPrintRecordLog.Click
		Try
			Grid_Print(gdRecordLog, My.Resources.Report_Header_RecordLog, 0)
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then MessageBox.Show(ex.ToString)
		End Try
	End Sub

#End Region

#Region "Custom Fields"
	''' <summary>
	''' Reloads the custom field definitions ordered by CFORDER and binds them read-only. It hides
	''' the ID, flag and order columns and shows name, type and required in that order.
	''' </summary>
	Private Function FillCustomFields()
		Try
			dsCustomFields = New DataSet
			objDB.cmdDataset("SELECT CUSTFIELDID,CFNAME,CFDATATYPE,CFFLAG,CFREQUIRED,CFORDER FROM RTNCUSTOMFIELDS ORDER BY CFORDER", dsCustomFields, "CUSTOMFIELDS")

			gvCustomFields.BeginInit()
			dsCustomFields.Tables("CUSTOMFIELDS").DefaultView.Sort = "CFORDER"
			gdCustomFields.DataSource = dsCustomFields.Tables("CUSTOMFIELDS")
			gvCustomFields.Columns("CUSTFIELDID").VisibleIndex = -1
			gvCustomFields.Columns("CFFLAG").VisibleIndex = -1
			gvCustomFields.Columns("CFORDER").VisibleIndex = -1
			gvCustomFields.Columns("CFNAME").Caption = My.Resources.CF_Name
			gvCustomFields.Columns("CFDATATYPE").Caption = My.Resources.CF_Type
			gvCustomFields.Columns("CFREQUIRED").Caption = My.Resources.CF_Required
			gvCustomFields.Columns("CFNAME").VisibleIndex = 0
			gvCustomFields.Columns("CFDATATYPE").VisibleIndex = 1
			gvCustomFields.Columns("CFREQUIRED").VisibleIndex = 2
			gvCustomFields.OptionsSelection.EnableAppearanceFocusedCell = False
			gvCustomFields.OptionsBehavior.Editable = False
			gvCustomFields.Columns("CFDATATYPE").OptionsColumn.AllowSort = DefaultBoolean.False
			gvCustomFields.Columns("CFNAME").OptionsColumn.AllowMove = False
			gvCustomFields.Columns("CFDATATYPE").OptionsColumn.AllowMove = False
			gvCustomFields.Columns("CFDATATYPE").Width = 40
			gvCustomFields.Columns("CFREQUIRED").Width = 40
			gvCustomFields.EndInit()

			If gvCustomFields.RowCount > 0 Then ' verifies if there are any item on the grid
				' sets the cursor on the 1st item, else the 1st will be still showing on the
				' attributes form where the data from the 2nd item is located
				gvCustomFields.MoveFirst()
				cmdEditCF.Enabled = True
				cmdDeleteCF.Enabled = True
				cmdMoveDownCF.Enabled = True
				cmdMoveUpCF.Enabled = True
			Else
				cmdMoveDownCF.Enabled = False
				cmdMoveUpCF.Enabled = False
				cmdEditCF.Enabled = False
				cmdDeleteCF.Enabled = False
			End If
			cmdMoveUpCF.Enabled = False  ''initally will be desabled because the first custom field is selected
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then XtraMessageBox.Show(ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Needs the edit/delete right. The dialog is opened with 0 and "CF0000", and the list is
	''' reloaded after it closes, however it was closed.
	''' </summary>
	Private Sub cmdNewCF_Click(sender As Object, e As EventArgs) Handles cmdNewCF.Click
		Dim mFRTNCustomFieldsValue As FrmRTNCustomFieldsValue
		Try
			If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
				mFRTNCustomFieldsValue = New FrmRTNCustomFieldsValue(0, "CF0000")
				mFRTNCustomFieldsValue.ShowDialog()
				mFRTNCustomFieldsValue.Dispose()
				FillCustomFields()
			Else
				XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then XtraMessageBox.Show(ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Editing is delegated to EditCustomFields, and this handler only logs and reports its errors.
	''' </summary>
	Private Sub cmdEditCF_Click(sender As Object, e As EventArgs) Handles cmdEditCF.Click
		Try
			Call EditCustomFields()
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then XtraMessageBox.Show(ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Needs the edit/delete right. The ID comes from the focused row's first column, which is
	''' CUSTFIELDID given the load query's column order. The confirmation defaults to No.
	''' </summary>
	Private Sub cmdDeleteCF_Click(sender As Object, e As EventArgs) Handles cmdDeleteCF.Click
		Dim strCustFieldID As String
		Dim blnTran As Boolean
		arrParam = New ArrayList
		arrValue = New ArrayList
		Try
			If RTNAppRight(RTNRIGHT.EDITDELETERECORD) Then
				If gvCustomFields.SelectedRowsCount > 0 Then
					strCustFieldID = gvCustomFields.GetRowCellValue(gvCustomFields.FocusedRowHandle, gvCustomFields.Columns(0))
					If XtraMessageBox.Show(Message("RT11"), strDVTitleRetnetion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
						arrParam.Add("CUSTFID")
						arrValue.Add(strCustFieldID)
						Try
							' If objDB already has an open transaction, the delete joins it, and
							' only a transaction opened here is committed or rolled back here.
							If Not objDB.blnTran Then
								objDB.BeginTran()
								blnTran = True
							Else
								blnTran = False
							End If

							objDB.storeProcedureNonQuery("RTNDELETECUSTOMFIELDS", arrParam, arrValue)

							' When the delete joined an outer transaction, this block is skipped.
							' The row then stays in the grid and the buttons keep their state.
							If blnTran AndAlso objDB.blnTran Then
								objDB.CommitTran()
								' The grid row is removed only after the commit, so a failed
								' delete leaves the list unchanged.
								gvCustomFields.DeleteRow(gvCustomFields.FocusedRowHandle)
								gdCustomFields.Focus()
								If gvCustomFields.RowCount > 0 Then
									gvCustomFields.MoveFirst()
									cmdEditCF.Enabled = True
									cmdDeleteCF.Enabled = True
									cmdMoveDownCF.Enabled = True
									cmdMoveUpCF.Enabled = True
								Else
									cmdMoveDownCF.Enabled = False
									cmdMoveUpCF.Enabled = False
									cmdEditCF.Enabled = False
									cmdDeleteCF.Enabled = False
								End If
							End If
						Catch ex As Exception
							' Only a transaction opened here is rolled back, and the error is
							' logged and reported.
							If blnTran AndAlso objDB.blnTran Then
								objDB.RollbackTran()
							End If
							WriteLog(ex.ToString)
							If show_error Then XtraMessageBox.Show(ex.ToString)
						End Try
					End If
				End If
			Else
				XtraMessageBox.Show(Me, Message("RT26"), strDVTitleRetnetion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
		Catch ex As Exception
			WriteLog(ex.ToString)
			If show_error Then XtraMessageBox.Show(ex.ToString)
		End Try
	End Sub

#End Region

#Region "Controls"
#End Region

End Class
