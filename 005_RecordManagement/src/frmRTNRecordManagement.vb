' Declares the record-management form, a DevExpress XtraForm in a designer-generated partial
' class, along with its controls and some private state. Every control is a Friend WithEvents
' field, so event handlers can attach to it with Handles clauses. The controls form groups: a
' start and end DateEdit with a RadioGroup for the checkout log and the batch log, print buttons
' for three logs, a custom-fields grid with new, edit, delete and move buttons, and close buttons
' for several group panels. The code here has no executable logic.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports OpenVault
Imports DBOperation
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars
imports DVCommon
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRTNRecordManagement
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These dates and rdCheckoutLog go together as one filter set, and the batch-log fields below
    ''' repeat the same set.
    ''' </summary>
    Friend WithEvents dtEndDateCheckOutLog As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dtStartDateCheckOutLog As DevExpress.XtraEditors.DateEdit
    Friend WithEvents rdCheckoutLog As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents pnlBatchLogTop As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdShowBatchLog As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents dtEndDateBatchLog As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dtStartDateBatchLog As DevExpress.XtraEditors.DateEdit
    Friend WithEvents rdBatchLog As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents pnlRecordLog As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlSepaceRecordLog As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdPrintRecordLog As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlSpaceCheckOutLog As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdPrintCOLog As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblHeaderRecMgmt As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeaderValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdPrintBatchLog As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlCustomFields As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grpCustomFields As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdMoveUpCF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdMoveDownCF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdNewCF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEditCF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdDeleteCF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdCustomFields As DevExpress.XtraGrid.GridControl
    ''' <summary>
    ''' gvCustomFields and GridView2 are both GridView fields, and gdCustomFields is the only grid
    ''' control declared here.
    ''' </summary>
    Friend WithEvents gvCustomFields As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents grpRecordSeries As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdCloseCirculation As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCloseCustomField As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCloseHold As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCloseFY As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCloseSecurity As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCloseRecordSeries As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents grpCirculatationSe As DevExpress.XtraEditors.GroupControl

    ''' <summary>
    ''' Dim at class level makes a Private field, so each value lasts for the life of the form
    ''' instance and is shared by all of its methods.
    ''' </summary>
    Dim frmobjCustomFields As FrmRTNCustomFieldsValue
    ''' <summary>
    ''' Starts as False until it is assigned.
    ''' </summary>
    Dim blnCosettings As Boolean

    ''' <summary>
    ''' Both tables are Nothing until they are assigned, so any read before then must check for
    ''' Nothing.
    ''' </summary>
    Dim dtRTNSecurity As DataTable
    Dim dtCOuser As DataTable

    ''' <summary>
    ''' Starts at 0 until it is assigned.
    ''' </summary>
    Dim intCallFrom As Integer

    Dim strCreateBatchquery As String
    ''' <summary>
    ''' A single As clause applies to every name before it, so both variables are Date and start at
    ''' Date.MinValue.
    ''' </summary>
    Dim dtBatchStartDate, dtBatchEndDate As Date
    ''' <summary>
    ''' Both names are String and start as Nothing.
    ''' </summary>
    Dim strBatchType, StrRecordSeries As String
    Dim strCriteria As String
End Class
