' Declares the controls and private state of a DevExpress XtraForm, with no methods of its own.
' Every control is Friend WithEvents, so other code in the same assembly can reach it directly,
' and methods of this class can attach to its events with Handles clauses. The plain private
' fields hold state that the class's methods share, such as a DataTable with a current position
' and a total count, several flags and some strings. Nothing here assigns these fields, so each
' one starts at its type's default value: Nothing, 0 or False.
Imports OpenVault.Win32
Imports DBOperation

Partial Public Class frmRTNNewRecord
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpNewRecord As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblSeriesDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtRecDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ldlRecDesc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CmdRecordSeriesSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblRecSeries As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDispDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBasedate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtDispdate As DevExpress.XtraEditors.TextEdit
    Friend WithEvents dtEditBasedate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents lkpRecordSeries As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents lblRTNDurationValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblRTNDuration As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSeriesDesc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents grpFields As DevExpress.XtraEditors.GroupControl
    Private resources1 As System.ComponentModel.ComponentResourceManager
    ''' <summary>
    ''' Despite the cmd prefix, this is a ButtonEdit, which is an editor with embedded buttons, and
    ''' not a SimpleButton like the other cmd fields. Code that uses it therefore works with an
    ''' editor value and its button-click events rather than a plain Click.
    ''' </summary>
    Friend WithEvents cmdSaveToRecord As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Label6 As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' Because this form field is declared WithEvents, this class can handle its events through
    ''' Handles clauses. Those handlers run only after a form instance has been assigned, since the
    ''' field starts as Nothing.
    ''' </summary>
    Private WithEvents frmOpVault As OpenVault.frmOpenvault
    Friend WithEvents lblHoldType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtHoldReason As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents lblHoldReason As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LkpHoldtype As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cmdNext As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdPrevious As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtRecordID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblId As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' This is a Short, so any mode value stored here must fit in the range -32768 to 32767.
    ''' </summary>
    Private intSavemode As Short
    ''' <summary>
    ''' dtrecords, intCurrRecord and intTotalrecord start as Nothing, 0 and 0. Any code that reads
    ''' rows of dtrecords by intCurrRecord must run only after the table has been assigned.
    ''' </summary>
    Private dtrecords As DataTable
    Private intCurrRecord As Integer
    Private intTotalrecord As Integer
    Private strSavetoFolder As String
    Private strSavetoLocation As String
    Private blnfromRecMgr As Boolean
    Private intViewCurrRecord As Integer
    Private blnViewOnly As Boolean
    Private intCallFrom As Integer
    ''' <summary>
    ''' This is a String rather than a Boolean, so any check on it compares text. Until it is
    ''' assigned, it holds Nothing.
    ''' </summary>
    Private isMultipleRecords As String
    Private strMultiple As String
    Friend WithEvents pnlNewRecord As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlHold As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblCoUserValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDueDateValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDueDate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCheckOut As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CustomFieldsCtrl As CustomFieldsControl.CustomFieldsControl
    Friend WithEvents lblVolume As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtVolume As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblRecordTypeValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblRecordType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmdSearchRecord As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCheckInOut As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblAutoBaseDateValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblAutoBaseDateLable As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rbnApplySubFileFolders As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents btnRemoveAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlButtons As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlRadioButton As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlTop As DevExpress.XtraEditors.PanelControl
    Private _getRefresh As Boolean
    Private blnNotLoad As Boolean
    Private components As System.ComponentModel.IContainer
    Private _AutoSeriesRecordID As String
    ''' <summary>
    ''' The wait dialog is not declared WithEvents, so its events cannot be bound with Handles
    ''' clauses. It stays Nothing until it is created.
    ''' </summary>
    Private connWait As DevExpress.Utils.WaitDialogForm

End Class
