' Loads and saves the server's OCR settings and counters, fills the profile and property grids for
' user-defined fields, and holds process-level helpers for service status, single-instance checks,
' memory trimming and the tray icon. Display_OCR reads the OCR status, the server registry key and
' the FILLOCRSUMMARY procedure into the OCR page controls. The three editor handlers write the
' schedule and CPU choices back to the same key and switch the run-mode radio group to match. The
' grid fillers query objDB, bind the result, then set column captions, sorting and the edit/delete
' buttons. Each routine logs errors with WriteLogServer and shows them only when Show_Error is
' set.
Imports System.ServiceProcess

Imports System.Diagnostics
Imports System.Configuration.Install
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.Utils
Imports DevExpress.XtraWizard
Imports DevExpress.Data
Imports System.ServiceProcess.ServiceControllerStatus

Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraRichEdit
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Data.SqlClient
Imports System.DirectoryServices

Imports UnRARNET
Imports GdPicture
Imports System.Drawing.Printing

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

#Region "OCR"
    Public Sub Display_OCR()

        Try

            ' The result is compared with three resource strings in turn; a status matching none
            ' of them leaves the label text and colour as they were.
            Dim strStatus = OCR_Status()

            If strStatus = My.Resources.frmServer_OCR_status1 Then
                Dim strCnt As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("Opcnt")
                ' The stored counter is kept encrypted and is decrypted with fixed arguments
                ' before use; a Nothing result falls back to the plain status text.
                strCnt = Decrypt(strCnt, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER00", 192)
                If strCnt IsNot Nothing Then
                    ' The figure shown is 100 minus the numeric value of the counter, so a
                    ' decrypted "37" displays 63.
                    OCRStatus.Text = String.Format(My.Resources.frmServer_OCR_status4, (100 - Val(strCnt)).ToString())
                Else
                    OCRStatus.Text = My.Resources.frmServer_OCR_status1
                End If
                OCRStatus.ForeColor = Color.Black
            ElseIf strStatus = My.Resources.frmServer_OCR_status2 Then
                ' Exit Try leaves only this inner block, so the red colour below is still applied
                ' whichever text was chosen; a failed query keeps the label's previous text.
                Try
                    Dim CompName As String = objDB.cmdExecuteScalar("SELECT COMPANYNAME FROM SETTING", False)
                    If CompName = My.Resources.Melranex_Trial Then
                        OCRStatus.Text = My.Resources.frmServer_OCR_status2
                    Else
                        OCRStatus.Text = My.Resources.OCR_Not_Activate
                        Exit Try
                    End If

                Catch ex As Exception

                End Try

                OCRStatus.ForeColor = Color.Red
            ElseIf strStatus = My.Resources.frmServer_OCR_status3 Then
                OCRStatus.Text = My.Resources.frmServer_OCR_status3
                OCRStatus.ForeColor = Color.Green
            End If

            ' The Using block releases the key handle; a value that compares neither False nor
            ' True leaves the radio selection unchanged.
            Using keyServer As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True)
                If keyServer.GetValue("OCRService") = False Then
                    rgOCRService.SelectedIndex = 1
                ElseIf keyServer.GetValue("OCRService") = True Then
                    rgOCRService.SelectedIndex = 0
                End If
            End Using

            ' Events are locked so loading the stored value does not run the check editor's change
            ' handlers, which would otherwise treat the load as a user edit.
            ceOCRPDF.Properties.LockEvents()
            Try
                ceOCRPDF.Checked = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRPDFImports")
            Catch ex As Exception

            End Try
            ceOCRPDF.Properties.UnLockEvents()
            ceOCRVer.Properties.LockEvents()
            Try
                ceOCRVer.Checked = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRVerNot")
            Catch ex As Exception

            End Try
            ceOCRVer.Properties.UnLockEvents()

            ' Name and Value are parallel lists: entry i of Name is the parameter name for entry i
            ' of Value, here TYPE = 5, and the rows come back in a table named OCR.
            Dim Name As ArrayList
            Dim Value As ArrayList
            Dim ds As DataSet
            Dim dr As DataRow

            Name = New ArrayList
            Value = New ArrayList

            Name.Add("TYPE")
            Value.Add(5)
            ds = objDB.storeProcedureDataset("FILLOCRSUMMARY", Name, Value, "OCR", Nothing, Nothing, Nothing)

            ' All counters start at zero because several cases below add to the label's current
            ' number rather than replace it.
            lblFileOCRed.Text = 0
            lblPendingOCR.Text = 0
            lblFailedOCR.Text = 0
            lblNotmarkedOCR.Text = 0
            lblTextBasedPDF.Text = 0

            ' The assigning cases (OCRED, IMPORTOCR when checked, FAILURE, DONOTOCRSCAN,
            ' TEXTBASED) replace the label's current value, so the pending, failed and not-marked
            ' totals depend on the order in which rows are returned. For example, REOCR 4 then
            ' SCANOCR 6 gives pending 10.
            For Each dr In ds.Tables("OCR").Rows
                If Not dr.Item("NAME") Is DBNull.Value Then

                    Select Case dr.Item("NAME")
                        Case "OCRED"
                            lblFileOCRed.Text = dr.Item("CNT")

                        Case "IMPORTOCR"
                            ' When PDF imports are not set for OCR, imported files are counted as
                            ' not marked instead of pending.
                            If ceOCRPDF.Checked Then

                                lblPendingOCR.Text = dr.Item("CNT")
                            Else
                                lblNotmarkedOCR.Text = CInt(lblNotmarkedOCR.Text) + dr.Item("CNT")
                            End If
                        Case "REOCR"
                            lblPendingOCR.Text = CInt(lblPendingOCR.Text) + dr.Item("CNT")
                        Case "SCANOCR"
                            lblPendingOCR.Text = CInt(lblPendingOCR.Text) + dr.Item("CNT")
                        Case "FAILURE"
                            lblFailedOCR.Text = dr.Item("CNT")
                        Case "PROCESSING"
                            lblFailedOCR.Text = CInt(lblFailedOCR.Text) + dr.Item("CNT")
                        Case "DONOTOCRSCAN"
                            lblNotmarkedOCR.Text = dr.Item("CNT")
                        Case "DONOTOCRIMPORT"
                            lblNotmarkedOCR.Text = CInt(lblNotmarkedOCR.Text) + dr.Item("CNT")
                        Case "TEXTBASED"
                            lblTextBasedPDF.Text = dr.Item("CNT")
                    End Select

                End If
            Next

            ' Each hyperlink editor is placed 10 pixels right of its count label and 3 pixels
            ' higher, after the counts are written, so the label's current width is used.
            hleFileOCRed.Location = New Point(lblFileOCRed.Location.X + lblFileOCRed.Width + 10, lblFileOCRed.Location.Y - 3)
            hlePendingOCR.Location = New Point(lblPendingOCR.Location.X + lblPendingOCR.Width + 10, lblPendingOCR.Location.Y - 3)
            hleFailedOCR.Location = New Point(lblFailedOCR.Location.X + lblFailedOCR.Width + 10, lblFailedOCR.Location.Y - 3)
            hleNotmarkedOCR.Location = New Point(lblNotmarkedOCR.Location.X + lblNotmarkedOCR.Width + 10, lblNotmarkedOCR.Location.Y - 3)
            hleTextBase.Location = New Point(lblTextBasedPDF.Location.X + lblTextBasedPDF.Width + 10, lblTextBasedPDF.Location.Y - 3)

            ' Run modes 1, 2 and 3 map to radio indexes 0, 1 and 2; any other value leaves the
            ' selection as it was.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRRunMode") = 1 Then
                rgOCRProcess.SelectedIndex = 0
            ElseIf Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRRunMode") = 2 Then

                Dim Start As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRStart")
                Dim Ends As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCREnd")
                ' Times are stored as "HH:mm" strings, so characters 0–1 give the hour and 3–4 the
                ' minute, e.g. "22:30" becomes 22:30 today. OCRStart loads into teTo and OCREnd
                ' into teFrom, matching what their handlers write back. Setting EditValue here
                ' runs those handlers, which rewrite the same values.
                teTo.EditValue = New DateTime(Now.Year, Now.Month, Now.Day, CInt(Start.Substring(0, 2)), CInt(Start.Substring(3, 2)), 0, DateTimeKind.Local)
                teFrom.EditValue = New DateTime(Now.Year, Now.Month, Now.Day, CInt(Ends.Substring(0, 2)), CInt(Ends.Substring(3, 2)), 0, DateTimeKind.Local)

                rgOCRProcess.SelectedIndex = 1
            ElseIf Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRRunMode") = 3 Then
                ' Setting spCPU runs its change handler, which selects index 2 and writes the same
                ' value back to OCRCPU.
                spCPU.EditValue = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).GetValue("OCRCPU")
                rgOCRProcess.SelectedIndex = 2
            End If

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Editing either time switches the run mode to the scheduled option. The DateTime check skips
    ''' cleared or non-time values, so nothing is written for them.
    ''' </summary>
    Private Sub teTo_EditValueChanged(sender As Object, e As EventArgs) Handles teTo.EditValueChanged
        If rgOCRProcess.SelectedIndex <> 1 Then
            rgOCRProcess.SelectedIndex = 1
        End If
        If TypeOf teTo.EditValue Is DateTime Then
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRStart", Strings.Format(teTo.EditValue, "HH:mm"))
        End If
    End Sub

    Private Sub teFrom_EditValueChanged(sender As Object, e As EventArgs) Handles teFrom.EditValueChanged
        If rgOCRProcess.SelectedIndex <> 1 Then
            rgOCRProcess.SelectedIndex = 1
        End If
        If TypeOf teFrom.EditValue Is DateTime Then
            Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCREnd", Strings.Format(teFrom.EditValue, "HH:mm"))
        End If
    End Sub

    ''' <summary>
    ''' Any CPU change selects the third run-mode option and stores the spinner value unchanged.
    ''' </summary>
    Private Sub spCPU_EditValueChanged(sender As Object, e As EventArgs) Handles spCPU.EditValueChanged
        If rgOCRProcess.SelectedIndex <> 2 Then
            rgOCRProcess.SelectedIndex = 2
        End If
        Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server", True).SetValue("OCRCPU", spCPU.EditValue)
    End Sub
#End Region

#Region "User Defined FIeld"
    ''' <summary>
    ''' Rebinds the profile grid to a fresh query each call, then reapplies the grid options, since
    ''' the columns are regenerated from the new table.
    ''' </summary>
    Private Overloads Function FillProfile()

        Try
            dsProfile = New DataSet
            objDB.cmdDataset("SELECT PROFILEID,PROFILENAME,PROFILEDESC FROM PROFILE", dsProfile, "PROFILE")
            gdProfile.DataSource = dsProfile.Tables("PROFILE")
            gvProfile.OptionsSelection.EnableAppearanceFocusedCell = False
            gvProfile.OptionsView.ShowGroupPanel = False
            gvProfile.OptionsView.ShowFooter = False
            gvProfile.OptionsBehavior.Editable = False
            gvProfile.OptionsView.ShowAutoFilterRow = False
            ' A VisibleIndex of -1 hides the ID column while keeping it in the bound data for
            ' later lookups.
            gvProfile.Columns("PROFILEID").VisibleIndex = -1
            gvProfile.Columns("PROFILENAME").Caption = My.Resources.Cap_Name
            gvProfile.Columns("PROFILEDESC").Caption = My.Resources.Cap_Desc
            gvProfile.Columns("PROFILENAME").Width = 125
            gvProfile.Columns("PROFILENAME").SortOrder = ColumnSortOrder.Ascending
            gvProfile.Columns("PROFILEDESC").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False

            gvProfile.Columns("PROFILENAME").OptionsColumn.AllowMove = False

            gvProfile.Columns("PROFILEDESC").OptionsColumn.AllowMove = False


            gvProfile.Columns("PROFILENAME").OptionsColumn.AllowEdit = False
            gvProfile.Columns("PROFILEDESC").OptionsColumn.AllowEdit = False

            cmdAddProf.Focus()
            If gvProfile.RowCount > 0 Then
                cmdEditProf.Enabled = True
                cmdDeleteProf.Enabled = True
            Else
                cmdEditProf.Enabled = False
                cmdDeleteProf.Enabled = False
            End If
            ' This check runs after the row-count check and overrides it, so the edit and delete
            ' buttons end up enabled only when a row is selected.
            If gvProfile.SelectedRowsCount > 0 Then
                gvProfile.MoveFirst()
                cmdEditProf.Enabled = True
                cmdDeleteProf.Enabled = True
            Else
                cmdEditProf.Enabled = False
                cmdDeleteProf.Enabled = False
            End If
            dsProfile.Dispose()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Follows the same pattern as FillProfile for the PROPERTIES table, with a hidden ID column
    ''' and a narrow data-type column.
    ''' </summary>
    Private Function FillProperties()

        Try
            dsProperty = New DataSet
            objDB.cmdDataset("SELECT PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE FROM PROPERTIES", dsProperty, "PROPERTIES")
            gdProperty.DataSource = dsProperty.Tables("PROPERTIES")
            gvProperty.Columns("PROPERTYID").VisibleIndex = -1
            gvProperty.Columns("PROPERTYNAME").Caption = My.Resources.Cap_Name
            gvProperty.Columns("PROPERTYDESC").Caption = My.Resources.Cap_Desc
            gvProperty.Columns("DATATYPE").Caption = My.Resources.Cap_Type

            gvProperty.Columns("DATATYPE").Width = 30
            gvProperty.Columns("PROPERTYNAME").Width = 50

            gvProperty.OptionsSelection.EnableAppearanceFocusedCell = False
            gvProperty.OptionsBehavior.Editable = False

            gvProperty.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            gvProperty.Columns("PROPERTYDESC").OptionsColumn.AllowSort = DefaultBoolean.False
            gvProperty.Columns("DATATYPE").OptionsColumn.AllowSort = DefaultBoolean.False

            gvProperty.Columns("PROPERTYNAME").OptionsColumn.AllowMove = False
            gvProperty.Columns("PROPERTYDESC").OptionsColumn.AllowMove = False
            gvProperty.Columns("DATATYPE").OptionsColumn.AllowMove = False
            If gvProperty.RowCount > 0 Then
                cmdEditProp.Enabled = True
                cmdDelProp.Enabled = True
            Else
                cmdEditProp.Enabled = False
                cmdDelProp.Enabled = False
            End If

            ' As in FillProfile, this selection check decides the final button state.
            If gvProperty.SelectedRowsCount > 0 Then
                gvProperty.MoveFirst()
                cmdEditProp.Enabled = True
                cmdDelProp.Enabled = True
            Else
                cmdEditProp.Enabled = False
                cmdDelProp.Enabled = False
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function
#End Region
 
    ''' <summary>
    ''' New controllers are created on each call, so any cached status is discarded. Refresh makes
    ''' the next Status read query the service manager again.
    ''' </summary>
    Public Sub Refresh_Service()
        docsFileServer = New ServiceController("MelranexFileServer")
        docsOCRSB = New ServiceController("MelranexOCRSB")

        docsMISC = New ServiceController("MelranexJobs")
        docsAlert = New ServiceController("MelranexAlerts")
        Try
            docsFileServer.Refresh()
            docsOCR.Refresh()
            ' The SQL Server instance controller is created only when the server owns that
            ' instance.
            If blnSQLhandleByUS Then
                docsSQL = New ServiceController("MSSQL$MELRANEX")
                docsSQL.Refresh()
            End If

            docsMISC.Refresh()
            docsAlert.Refresh()
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Single-instance guard. UBound above 0 means at least two processes share this name. The
    ''' window whose handle is stored under MelranexHandle is shown with command 1, which is a
    ''' normal show, and then this process ends.
    ''' </summary>
    Public Sub MelranexRunning()
        Try
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                ShowWindow(Registry.CurrentUser.OpenSubKey("Software\Melranex", False).GetValue("MelranexHandle"), 1)
                optimizeMemory()
                ' End stops the process at once, after the existing window has been shown and this
                ' form disposed.
                Dispose()
                End
            End If
        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Public Sub optimizeMemory()
        Try
            Dim c As Process = Process.GetCurrentProcess
            ' Passing -1 for both sizes asks Windows to trim as many pages as possible from this
            ' process's working set.
            SetProcessWorkingSetSize(c.Handle, -1, -1)


        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub showNotifyIcon()
        Try
            dvpNotifyIcon.Text = My.Resources.DVSB_ServerManager
            ' The tray icon is built from the first image in imgFolder through a bitmap icon
            ' handle.
            dvpNotifyIcon.Icon = Icon.FromHandle(New Bitmap(imgFolder.Images(0)).GetHicon)
            dvpNotifyIcon.Visible = True
            ' Exit becomes available only once the tray icon is visible.
            btnExit.Enabled = True

        Catch ex As Exception
            WriteLogServer(ex.ToString)
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
