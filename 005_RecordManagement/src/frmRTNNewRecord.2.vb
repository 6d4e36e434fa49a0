' Sets up a record-entry form. Three constructors choose how the form is fed records and store the
' caller mode, save mode, record table, focused row and selection mode in fields that the rest of
' the form reads later. Every constructor runs InitializeComponent first and then builds the
' resource manager for this form type, so the controls exist before any state is stored. Dispose
' releases the designer components before handing off to the base form.
Imports DevExpress.XtraEditors
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.DXErrorProvider
Imports OpenVault
Imports DevExpress.XtraTreeList
Imports CustomFieldsControl
Imports DevExpress.XtraGrid.Views.Grid
Imports OV = OpenVault
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Holds the record table when the caller mode is 1 or 2, while modes 0 and 3 put it in
    ''' dtrecords instead.
    ''' </summary>
    Private dtrecordsCollFromMain As New DataTable
    Private strRecordId As String = ""
    Private arrRecList As New ArrayList
    ''' <summary>
    ''' Each instance of this form creates its own frmOpenvault through this initializer.
    ''' </summary>
    ' Left out: frmOpVault is the WithEvents field in frmRTNNewRecord.vb. Private Property frmOpVault As OpenVault.frmOpenvault = New OpenVault.frmOpenvault

    Public Property getRefresh As Boolean
        Get
            Return _getRefresh
        End Get
        Set(ByVal value As Boolean)
            _getRefresh = value
        End Set
    End Property
    Private strAuditString As String = "00000000"
    ' Left out below: AutoSeriesRecordID is defined in frmRTNNewRecord.3.vb (field _AutoSeriesRecordID).
'     Public Property AutoSeriesRecordID As String
'         Get
'             Return m_AutoSeriesRecordID
'         End Get
'         Set(value As String)
'             m_AutoSeriesRecordID = value
'         End Set
'     End Property
'     Private m_AutoSeriesRecordID As String = ""
    Private IsRecordEdit As Boolean = False

    ''' <summary>
    ''' Leaves the caller mode, save mode and record tables at their field defaults.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        resources1 = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNNewRecord))
    End Sub

    Public Sub New(ByVal selMode As String, ByVal intcall As Integer, ByVal blnInsertfromRecMgr As Boolean, Optional ByVal Recid As String = "", Optional ByVal intSave As Short = 1, Optional ByVal dtRecordsColl As DataTable = Nothing, Optional ByVal intFocusRow As Integer = 0, Optional ByVal arrRecordList As ArrayList = Nothing, Optional ByVal blnViewOnlyRecord As Boolean = False)
        InitializeComponent()
        intCallFrom = intcall
        blnfromRecMgr = blnInsertfromRecMgr
        resources1 = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNNewRecord))
        intSavemode = intSave
        ' Mode 4 stops here with a count of one, so the record id, tables, focus row, record list,
        ' view-only flag and selection mode keep their defaults.
        If intCallFrom = 4 Then
            intTotalrecord = 1
            Return
        End If
        strRecordId = Recid
        If intCallFrom = 0 Then
            dtrecords = dtRecordsColl
        ElseIf intCallFrom = 1 Then
            dtrecordsCollFromMain = dtRecordsColl
        ElseIf intCallFrom = 2 Then
            dtrecordsCollFromMain = dtRecordsColl
        ElseIf intCallFrom = 3 Then
            dtrecords = dtRecordsColl
        End If
        intViewCurrRecord = intFocusRow
        ' Every mode except 4 reads Rows.Count, so those callers must pass a table. For example, a
        ' three-row table with intFocusRow 0 gives intTotalrecord 3 and intViewCurrRecord 0.
        intTotalrecord = dtRecordsColl.Rows.Count
        arrRecList = arrRecordList
        blnViewOnly = blnViewOnlyRecord
        isMultipleRecords = selMode
    End Sub

    ''' <summary>
    ''' Always uses save mode 1 and selection mode "S", and keeps the target folder and location for
    ''' later use.
    ''' </summary>
    Public Sub New(ByVal blnInsertfrmRecMgr As Boolean, ByVal SavetoFolder As String, ByVal SavetoLocation As String)
        InitializeComponent()
        blnfromRecMgr = blnInsertfrmRecMgr
        resources1 = New System.ComponentModel.ComponentResourceManager(GetType(frmRTNNewRecord))
        intSavemode = 1
        strSavetoLocation = SavetoLocation
        strSavetoFolder = SavetoFolder
        isMultipleRecords = "S"
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
