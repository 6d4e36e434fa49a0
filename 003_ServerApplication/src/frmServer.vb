' Declares part of a DevExpress XtraForm as fields: controls for license and OCR-license details,
' a watch-folder grid, OCR scheduling settings and counts, a services grid, backup and restore,
' and file purge. Every field is declared WithEvents, so any method with a Handles clause on one
' of them stays attached to whatever object the field currently holds. Assigning a new control to
' a field moves those handlers to it, which is why replacement controls should go through the
' field. The shared message value sits beside the controls as the only non-control state.
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.SqlClient

Imports DBOperation.DBOperation
Imports RecordManagement.DTSearch
Imports System.Windows.Forms
Imports System.Security.AccessControl
Imports UnRARNET
Imports GdPicture
Imports System.DirectoryServices
Imports System.Management
Imports System.ServiceProcess
Imports System.DirectoryServices.AccountManagement
Imports OpenVault

Imports GdPicture.NET

Imports vb = Microsoft.VisualBasic

Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The value 17 is 0x0011, the Win32 WM_QUERYENDSESSION message sent to top-level windows at
    ''' logoff or shutdown. It is Shared, so every instance of the form sees one value, and it is a
    ''' plain field rather than a Const.
    ''' </summary>
    Private Shared WM_QUERYENDSESSION As Integer = 17

    ''' <summary>
    ''' The purchase link, the OCR license group with its activate button, and the key,
    ''' pages-remaining and license labels show licensing state.
    ''' </summary>
    Friend WithEvents hplnkPurchase As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents grpOCRLiceseInfo As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdOCRActivate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblOCRKey_Page As System.Windows.Forms.Label
    Friend WithEvents lblOCRPageRemaning As System.Windows.Forms.Label
    Friend WithEvents lblOCRLicenseKey As System.Windows.Forms.Label
    Friend WithEvents lblLicense As System.Windows.Forms.Label
    Friend WithEvents hplnkOCRPurchase As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents grpOther As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gcFilePurge As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnFilePurge As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblOptimize As System.Windows.Forms.Label
    ''' <summary>
    ''' The watch-folder tab pairs the gdSWF grid with its gvSWF view, and the new, edit and delete
    ''' buttons beside it act on that grid.
    ''' </summary>
    Friend WithEvents tpWatchFolder As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents pnlright As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdDelWatchFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdEditWatchFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdNewWatchFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdSWF As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvSWF As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' These are plain buttons; the names give no hint of their purpose, so check their Click
    ''' handlers before reusing them.
    ''' </summary>
    Friend WithEvents Services As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton4 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton5 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnADSetting As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton6 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton7 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton8 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tpOCR As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlOCR1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblP22 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblP21 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents OCRStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblOCRMode As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' The two radio groups, the CPU spin edit, the From and To time edits and the PDF check box
    ''' hold OCR settings; a From time later than To is not prevented by these declarations.
    ''' </summary>
    Friend WithEvents rgOCRService As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents rgOCRProcess As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents spCPU As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblP23 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents teFrom As DevExpress.XtraEditors.TimeEdit
    Friend WithEvents teTo As DevExpress.XtraEditors.TimeEdit
    Friend WithEvents lblP24 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ceOCRPDF As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Note As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlP21 As DevExpress.XtraEditors.PanelControl
    ''' <summary>
    ''' In the summary group, each count label is paired with a hyperlink for OCRed, pending, failed
    ''' and not-marked files, so the four lblP4x captions line up with four values.
    ''' </summary>
    Friend WithEvents gcSummary As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblP44 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblP43 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblP42 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblP41 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNotmarkedOCR As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFailedOCR As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblPendingOCR As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblFileOCRed As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hleFileOCRed As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents hleNotmarkedOCR As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents hleFailedOCR As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents hlePendingOCR As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents gcDatabase As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gcDocLoc As DevExpress.XtraEditors.GroupControl
    ''' <summary>
    ''' The backup and restore tab is declared together with two more numbered buttons and a group
    ''' holding the info picture and the server-name labels.
    ''' </summary>
    Friend WithEvents tpBackupRestore As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents SimpleButton9 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton10 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents peInfo As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents lblServerlable As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblServerName As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' The gcServices grid shows its rows through gvServices; the four repository editors below are
    ''' the in-cell editors it can use.
    ''' </summary>
    Friend WithEvents gcServices As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvServices As DevExpress.XtraGrid.Views.Grid.GridView


    ''' <summary>
    ''' These repository picture edits are Public, unlike the Friend controls, so code outside this
    ''' assembly can reach them; being WithEvents, their Click or other event handlers fire for any
    ''' grid cell that uses the editor.
    ''' </summary>
    Public WithEvents btnStart As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Public WithEvents btnStop As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Public WithEvents btnRestart As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Public WithEvents btnChangeLogon As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    ''' <summary>
    ''' This is a plain Windows Forms label rather than a DevExpress LabelControl, so it does not
    ''' follow the skin applied to the DevExpress labels.
    ''' </summary>
    Friend WithEvents lblusercount As System.Windows.Forms.Label
End Class
