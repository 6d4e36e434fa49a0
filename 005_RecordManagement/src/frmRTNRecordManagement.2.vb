' Sets up the record management form. The user constructor stores the caller code and user ID,
' checks admin membership with a database query, builds the designer controls and registers a
' custom tab paint style once per process. The Load handler then sets the icon, opens the new
' record tab, hides the filter panel and fills the image combo with its three entries.
#Region "Imports"

Imports DevExpress.XtraTab
Imports DevExpress.XtraTab.Drawing
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Skins
Imports DevExpress.XtraEditors.ViewInfo
Imports WIN = System.Windows.Forms
Imports System.Drawing
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Popup
Imports DBOperation
Imports DVCommon

#End Region
Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Global Variables"

    Dim dsCustomFields As New DataSet
    Dim dtstart As New RepositoryItemDateEdit
    Dim dtEnd As New RepositoryItemDateEdit
    Private WithEvents frmOpVault As New OpenVault.frmOpenvault
    Dim repImageCombo As New RepositoryItemImageComboBox

#End Region

#Region "Controls"

#End Region

#Region "Form Methods"

    Sub New()
        InitializeComponent()
    End Sub

    Sub New(ByVal struid As String, Optional ByVal intCallForm As Integer = 2)
        Try
            intCallFrom = intCallForm
            strUserId = struid
            Try
                ' Doubling single quotes keeps a quote in the user ID inside the SQL literal. Any
                ' result other than "-1" makes the user an admin.
                If CStr(objDB.cmdExecuteScalar(String.Format("SELECT USERID FROM USERGROUP WHERE USERID='{0}' AND GROUPID='GR0001'", Replace(strUserId, "'", "''")), False)) <> "-1" Then
                    blnIsAdmin = True
                Else
                    blnIsAdmin = False
                End If
            Catch exAdmin As Exception
                WriteLog(exAdmin.ToString)
                blnIsAdmin = False
            End Try
            InitializeComponent()
            Me.Text = strDVTitleRetnetion
            ' This collection is shared across the process, so the registrator is added to it
            ' only once.
            If Not IsCustomSkinRegistered() Then
                DevExpress.XtraTab.Registrator.PaintStyleCollection.DefaultPaintStyles.Add(New CustomSkinViewInfoRegistrator)
            End If
            ' Raises the default look-and-feel change so the controls repaint with the newly
            ' registered paint style.
            LookAndFeelHelper.ForceDefaultLookAndFeelChanged()
        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Matches by type, because each new instance of the registrator would be a distinct object.
    ''' </summary>
    Private Shared Function IsCustomSkinRegistered() As Boolean
        For Each reg As Object In DevExpress.XtraTab.Registrator.PaintStyleCollection.DefaultPaintStyles
            If TypeOf reg Is CustomSkinViewInfoRegistrator Then Return True
        Next
        Return False
    End Function

    'Load the Form
    Private Sub frmRTNRecordManagement_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try
            Me.Icon = My.Resources.Retention_AppIcon
            ' The image list is attached before the items are added, because each item shows its
            ' picture by index.
            repImageCombo.SmallImages = imgReCmgrSmall
            tcRecordMgmt.SelectedTabPage = tpNewRecord
            cmdFilterPanel.Visible = False

            ' Values 0, 1 and 2 show the images at the same index and have blank captions, so only
            ' the icon appears.
            repImageCombo.Items.AddRange(New ImageComboBoxItem() {New ImageComboBoxItem("", 0, 0), New ImageComboBoxItem("", 1, 1), New ImageComboBoxItem("", 2, 2)})

        Catch ex As Exception
            WriteLog(ex.ToString)
            If show_error = True Then
                XtraMessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

#End Region


End Class
