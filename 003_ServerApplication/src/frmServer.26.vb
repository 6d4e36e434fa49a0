' Exports the selected profile's grid data to a folder the user picks, as CSV, PDF, XLS or XLSX
' through a DevExpress printing document, or as XML written straight from a copy of the bound
' DataTable. Opening the export tab refills the profile list. Choosing a profile binds
' ExportProfileProperty's table to the grid. The export button checks its inputs and then passes
' the export-type combo's index to GridExport. The file also colours checked-combo items, reads
' and saves the VERDEL server setting through objDB, and supplies a formatter that prints booleans
' as two fixed strings.
Imports DVCommon.ModMain

Imports DVCommon

Imports RecordManagement.HelperObjects
Imports RecordManagement.IDAndPages
Imports RecordManagement.FileStructureAndLocations
Imports System.Data.SqlClient
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management
Imports Microsoft.Win32
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.Utils.Win
Imports DevExpress.XtraBars.Forms
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Bit flags, each a power of two up to SERVICE_USER_DEFINED_CONTROL, so rights can be combined
    ''' with Or.
    ''' </summary>
    Public Enum ACCESS_TYPE As Integer
        SERVICE_QUERY_CONFIG = 1
        SERVICE_CHANGE_CONFIG = 2
        SERVICE_QUERY_STATUS = 4
        SERVICE_ENUMERATE_DEPENDENTS = 8
        SERVICE_START = 16
        SERVICE_STOP = 32
        SERVICE_PAUSE_CONTINUE = 64
        SERVICE_INTERROGATE = 128
        SERVICE_USER_DEFINED_CONTROL = 256
        SERVICE_ALL_ACCESS = 983551
    End Enum

    ''' <summary>
    ''' btnExportTo_Click converts cmbExportType.SelectedIndex straight to this enum, so the combo's
    ''' items must be listed in this same order, from 0 to 4.
    ''' </summary>
    Public Enum ExportType As Short
        CSV = 0
        PDF = 1
        XLS = 2
        XLSX = 3
        XML = 4
    End Enum

    ''' <summary>
    ''' Chooses which service configuration block is addressed: the description or the failure
    ''' actions.
    ''' </summary>
    Public Enum InfoLevel As Integer
        SERVICE_CONFIG_DESCRIPTION = 1
        SERVICE_CONFIG_FAILURE_ACTIONS = 2
    End Enum

    Public Structure SC_ACTION
        Public SCActionType As SC_ACTION_TYPE
        Public Delay As Integer
    End Structure

    Public Enum SC_ACTION_TYPE As Integer
        SC_ACTION_NONE = 0
        SC_ACTION_RESTART = 1
        SC_ACTION_REBOOT = 2
        SC_ACTION_RUN_COMMAND = 3
    End Enum

    ''' <summary>
    ''' Uses the Win32 layout, where cActions gives the number of SC_ACTION entries that lpsaActions
    ''' refers to.
    ''' </summary>
    Public Structure SERVICE_FAILURE_ACTIONS
        Public dwResetPeriod As Integer
        Public lpRebootMsg As String
        Public lpCommand As String
        Public cActions As Integer
        Public lpsaActions As Integer
    End Structure

    Public Enum ServiceControlManagerType As Integer
        SC_MANAGER_CONNECT = 1
        SC_MANAGER_CREATE_SERVICE = 2
        SC_MANAGER_ENUMERATE_SERVICE = 4
        SC_MANAGER_LOCK = 8
        SC_MANAGER_QUERY_LOCK_STATUS = 16
        SC_MANAGER_MODIFY_BOOT_CONFIG = 32
        SC_MANAGER_ALL_ACCESS = 983103
    End Enum

    Public Delegate Sub displaypicture(ByVal [type] As String, ByVal blnStartStop As Boolean, ByVal collationStat As Boolean)

    Public Enum tbType As Integer
        File = 0
        Profile = 1
        ProfileProperty = 2
    End Enum

    ''' <summary>
    ''' Builds a landscape printable document from the grid and asks for a folder. It then writes
    ''' one file named from the trimmed ExportFileName resource, the profile text and the type's
    ''' extension. If the folder dialog is cancelled, nothing is written and no message is shown,
    ''' but the Finally block still disposes everything.
    ''' </summary>
    Private Sub GridExport(ByVal gdPrint As GridControl, ByVal ExportType As ExportType)

        Dim ps As PrintingSystem = Nothing
        Dim link As PrintableComponentLink = Nothing
        Try
            ' dv is a class-level field, so these print options stay set on the grid's own main
            ' view after the export.
            dv = gdPrint.MainView
            dv.OptionsPrint.AutoWidth = True
            dv.AppearancePrint.Row.Options.UseTextOptions = True
            ps = New PrintingSystem()
            link = New PrintableComponentLink()

            ps.ExportOptions.PrintPreview.ActionAfterExport = ActionAfterExport.AskUser

            Dim options As New CsvExportOptions()

            link.Component = gdPrint
            link.Landscape = True
            link.PrintingSystem = ps
            ' Runs only after Component and PrintingSystem are assigned, so that ps holds the
            ' grid's pages before any ExportTo call.
            link.CreateDocument()
            ps.PreviewFormEx.WindowState = FormWindowState.Normal
            ps.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
            ps.PreviewFormEx.PrintingSystem.SetCommandVisibility(DevExpress.XtraPrinting.PrintingSystemCommand.Save, DevExpress.XtraPrinting.CommandVisibility.None)
            ps.PreviewFormEx.AutoScroll = False
            ps.ShowPrintStatusDialog = False
            ps.ShowMarginsWarning = False
            ps.PreviewFormEx.PrintControl.ShowPageMargins = False

            Dim FolderPath As Object
            If FBDRepLocation.ShowDialog = Windows.Forms.DialogResult.OK Then

                FolderPath = FBDRepLocation.SelectedPath

                Select Case ExportType
                    Case Server_Application.frmServer.ExportType.CSV
                        ' For example, folder C:\Out, resource text Data_ and profile Sales give
                        ' C:\Out\Data_Sales.csv; no separator is put between the resource text and
                        ' the profile name.
                        ps.ExportToCsv(FolderPath + "\" + My.Resources.ExportFileName.Trim + cmbProfile.Text + ".csv")
                    Case Server_Application.frmServer.ExportType.PDF
                        ps.ExportToPdf(FolderPath + "\" + My.Resources.ExportFileName.Trim + cmbProfile.Text + ".pdf")
                    Case Server_Application.frmServer.ExportType.XLS
                        ps.ExportToXls(FolderPath + "\" + My.Resources.ExportFileName.Trim + cmbProfile.Text + ".xls")
                    Case Server_Application.frmServer.ExportType.XLSX
                        ps.ExportToXlsx(FolderPath + "\" + My.Resources.ExportFileName.Trim + cmbProfile.Text + ".xlsx")
                    Case Server_Application.frmServer.ExportType.XML

                        Dim dtExport As New DataTable

                        ' A copy is used so that removing columns below leaves the grid's bound
                        ' table untouched. If DataSource is not a DataTable, the cast throws and
                        ' the Catch block logs it.
                        dtExport = CType(gdPrint.DataSource, DataTable).Copy()

                        ' Columns typed System.Object are first gathered by name and removed in a
                        ' second loop, because removing them inside the index loop would shift
                        ' later columns and skip some. These columns are left out of the XML.
                        Dim arrColName As New ArrayList
                        Dim iCnt As Integer
                        For iCnt = 0 To dtExport.Columns.Count - 1
                            If dtExport.Columns(iCnt).DataType.FullName.ToString = "System.Object" Then
                                arrColName.Add(dtExport.Columns(iCnt).ColumnName)
                            End If
                        Next
                        If arrColName.Count > 0 Then
                            For iCnt = 0 To arrColName.Count - 1
                                dtExport.Columns.Remove(arrColName(iCnt))
                            Next
                        End If


                        ' DataTable.WriteXml throws when the table has no name, and this name also
                        ' becomes each row's element name in the file.
                        dtExport.TableName = "Profile"
                        dtExport.WriteXml(FolderPath + "\" + My.Resources.ExportFileName.Trim + cmbProfile.Text + ".xml")
                End Select


                ps.ExportOptions.PrintPreview.ShowOptionsBeforeExport = False
                ' Reached only when a folder was chosen and the export did not throw.
                XtraMessageBox.Show(Message("A270"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If



        Catch ex As System.Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        Finally
            ' Runs on success, cancel and failure alike, and releases the preview form, then the
            ' link, then the printing system.
            If ps IsNot Nothing Then ps.PreviewFormEx.Dispose()
            If link IsNot Nothing Then link.Dispose()
            If ps IsNot Nothing Then ps.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Shows A268 when no profile or export type is chosen, and A269 when the grid has no data
    ''' bound. Only otherwise does it export.
    ''' </summary>
    Private Sub btnExportTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTo.Click


        Try

            If Me.cmbProfile.Text = "" Or Me.cmbExportType.Text = "" Then
                XtraMessageBox.Show(Message("A268"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            Else

                If Me.grdExport.DataSource IsNot Nothing Then
                    GridExport(Me.grdExport, Me.cmbExportType.SelectedIndex)
                Else
                    XtraMessageBox.Show(Message("A269"), strDVTitleServer, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If

        Catch ex As System.Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Fires before the tab switch, so the profile list is reloaded every time the export page is
    ''' about to be shown.
    ''' </summary>
    Private Sub tcProfileProperty_SelectedPageChanging(sender As Object, e As DevExpress.XtraTab.TabPageChangingEventArgs) Handles tcProfileProperty.SelectedPageChanging
        Try
            If e.Page.Name = tcExportTo.Name Then

                FillProfile(cmbProfile)

            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Clearing the columns first makes the view build its columns from the new table rather than
    ''' keeping those of the previous profile.
    ''' </summary>
    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        Try
            Dim dtExport As New DataTable
            dtExport = ExportProfileProperty()
            gvExport.Columns.Clear()
            grdExport.DataSource = dtExport
            gvExport.RowHeight = 30

        Catch ex As System.Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub
    Private Sub chkUser_Properties_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUser.Popup

    End Sub
    ''' <summary>
    ''' Finds the popup's list box at a fixed child position and hooks its item drawing. Removing
    ''' the handler before adding it keeps repeated popups from attaching it more than once. If the
    ''' popup's layout differs, TryCast yields Nothing, the handler calls throw, and the exception
    ''' is logged.
    ''' </summary>
    Private Sub chkUser_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUser.Popup

        Try
            Dim checkCombo As DevExpress.XtraEditors.CheckedComboBoxEdit
            checkCombo = TryCast(sender, DevExpress.XtraEditors.CheckedComboBoxEdit)   ' Get the underlying PopupContainerForm from the combo's PopupWindow property.
            Dim form As PopupContainerForm
            form = TryCast(DirectCast(checkCombo, DevExpress.Utils.Win.IPopupControl).PopupWindow, PopupContainerForm)
            Dim checkedListBoxCont As CheckedListBoxControl
            checkedListBoxCont = (TryCast((TryCast(sender, DevExpress.Utils.Win.IPopupControl)).PopupWindow.Controls(3).Controls(0), CheckedListBoxControl))
            RemoveHandler checkedListBoxCont.DrawItem, New DevExpress.XtraEditors.ListBoxDrawItemEventHandler(AddressOf listBox_DrawItem)
            AddHandler checkedListBoxCont.DrawItem, New DevExpress.XtraEditors.ListBoxDrawItemEventHandler(AddressOf listBox_DrawItem)
        Catch ex As System.Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Colours red any item whose text ends in the digit 0, judged on the whole text: "A-10" is
    ''' red, while "A-1" is not.
    ''' </summary>
    Private Sub listBox_DrawItem(ByVal sender As Object, _
                    ByVal e As ListBoxDrawItemEventArgs)

        Try
            If e.Item.ToString().EndsWith("0") Then
                e.Appearance.ForeColor = Color.Red
            End If
        Catch ex As System.Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Convert.ToInt16 throws on non-numeric values or values outside -32768 to 32767, and in that
    ''' case txtVersion keeps its previous text.
    ''' </summary>
    Private Sub getVersionDelInfo()
        Try

            txtVersion.Text = Convert.ToInt16(objDB.cmdExecuteScalar("SELECT TAGVAL FROM SERVERSETTINGS WHERE TAGNAME='VERDEL'", False))

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Saves VERDEL on every key release through UPDATESERVERSETTINGS, passing parallel lists of
    ''' names and values with TAGPARAM set to null. arrParam and arrValue are shared class fields
    ''' that are replaced on each call.
    ''' </summary>
    Private Sub txtVersion_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtVersion.KeyUp
        Try

            arrParam = New ArrayList
            arrValue = New ArrayList
            arrParam.Clear()
            arrValue.Clear()

            arrParam.Add("TAGNAME")
            arrValue.Add("VERDEL")
            arrParam.Add("TAGVAL")
            ' Empty or non-numeric text, such as after every digit is deleted, or a value like
            ' 40000 throws here before the procedure is called, so nothing is written for that
            ' keystroke.
            arrValue.Add(Convert.ToInt16(txtVersion.Text.ToString.Trim))
            arrParam.Add("TAGPARAM")
            arrValue.Add(DBNull.Value)

            objDB.storeProcedureNonQuery("UPDATESERVERSETTINGS", arrParam, arrValue)

        Catch ex As Exception
            WriteLogServer(ex.ToString())
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try

    End Sub
End Class

Friend Class BooleanFormatter
    Implements IFormatProvider, ICustomFormatter

    Private trueString As String
    Private falseString As String

    Public Sub New(ByVal trueString As String, ByVal falseString As String)
        Me.trueString = trueString
        Me.falseString = falseString
    End Sub

    Public Function GetFormat(ByVal [type] As System.Type) As Object Implements IFormatProvider.GetFormat
        Return Me
    End Function

    ''' <summary>
    ''' The format string is ignored. Convert.ToBoolean treats nonzero numbers as true and Nothing
    ''' as false, and other strings than "True" or "False" throw. For example, New
    ''' BooleanFormatter("Yes", "No") formats 1 as "Yes" and 0 as "No".
    ''' </summary>
    Public Function Format(ByVal formatString As String, ByVal arg As Object, ByVal formatProvider As IFormatProvider) As String Implements ICustomFormatter.Format
        Dim value As Boolean = Convert.ToBoolean(arg)
        If value Then
            Return trueString
        End If
        Return falseString
    End Function
End Class
