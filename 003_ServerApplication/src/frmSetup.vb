' Declares a DevExpress wizard form as a partial class, so its declarations can be split across
' files. It holds the wizard control, three pages (database, backup and a closing summary page)
' and the editors, labels and panels placed on them. It also holds private state fields and two
' Win32 entry points for logging on a Windows account and releasing the handle that logon returns.
' None of the members here run any setup steps themselves; they hold the controls and values that
' the form's handlers read and write.
Imports System.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils.Paint
Imports Microsoft.SqlServer.Management.Smo.Wmi
Imports DevExpress.XtraBars.ViewInfo


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed parts are released only when disposing is True, which is the explicit Dispose
        ' path. On the finalizer path, with disposing False, other managed objects may already be
        ' gone and must not be touched. The components check covers a form that never created a
        ' container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own window handle and base resources are
        ' released even when there is no components container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to this control. A CompletionWizardPage such as
    ''' wpSummary is DevExpress's closing page type, so the summary labels declared below show the
    ''' chosen values just before setup finishes.
    ''' </summary>
    Friend WithEvents setupWC As DevExpress.XtraWizard.WizardControl
    Friend WithEvents wpdatabase As DevExpress.XtraWizard.WizardPage
    Friend WithEvents wpSummary As DevExpress.XtraWizard.CompletionWizardPage
    ''' <summary>
    ''' Two radio groups are declared for the database step. Panels such as pnlExistanceInstance and
    ''' pnlSA group the controls that belong to each choice, so a handler can show or hide a whole
    ''' group at once.
    ''' </summary>
    Friend WithEvents rgdatabaseMelranexInstance As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents pnlExistanceInstance As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtInstanceName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblsqlName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtpwd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbldbOption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlSA As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblUserSA As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlSANote As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblSANote As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSApwdreconfirm As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtSApwd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblSApwdReconfirm As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSApwd As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblInstanceName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hlSAValidate As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents pnlExistInstanceNote As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblExistInstance As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' A FolderBrowserDialog returns its choice through SelectedPath only when ShowDialog reports
    ''' OK. Handlers copying a path into txtDocsLoc or txtBacupLocation need to check that result
    ''' first, or a cancelled dialog would overwrite the box.
    ''' </summary>
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents rgdatabaseExistInstance As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lblDatabase As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDocsLoc As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMelranexAdminpwd As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMelranexAdminUser_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDocsLoc_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMelranexAdminpwd_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDatabaseServer_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDBUserpwd_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hlGetInstance As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDB As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' A GridLookUpEdit shows its drop-down list through a GridView. gvleDatabase is declared with
    ''' that type, so columns and row handling for the database list go through it, not through
    ''' ledatabase itself.
    ''' </summary>
    Friend WithEvents ledatabase As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents gvleDatabase As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lblPwd As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDatabase_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDataServer_summary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents hlPDF As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents peNote As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents hyVerifyPwd As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents lblPwdValidation As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lnkHideUnhidePwd As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtReDOCSSApwd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDOCSSApwd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl13 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtDocsLoc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblDocPath As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnDocBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkFW As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents pnlFileStreamInfo As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblFileStreamNote As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDbInstance As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbldbInstaceName As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' Two separate ToolTipController components let password fields use different tooltip settings
    ''' from the rest of the form.
    ''' </summary>
    Friend WithEvents ToolTipPassord As DevExpress.Utils.ToolTipController
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController
    Friend WithEvents txtDBUser As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblUserName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents wpBackup As DevExpress.XtraWizard.WizardPage
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents rgDocsLocation As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents pnlAuth As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBackup As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblFullBackup As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblIncBackup As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblBackupSet As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlNetworkNote As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl14 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDocsNote As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlPath As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtBacupLocation As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnDocsBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblDocsLocation As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtUserPwd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblDocspwd As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtUserName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblDVService As DevExpress.XtraEditors.LabelControl
    ''' <summary>
    ''' A CheckEdit reports its state through Checked. This field is declared alongside the backup
    ''' controls on wpBackup.
    ''' </summary>
    Friend WithEvents chkSkipBackup As DevExpress.XtraEditors.CheckEdit

#Region "Variables"
    ''' <summary>
    ''' Like every field in this region, this starts as Nothing, False or zero until a handler
    ''' assigns it, so code reading it must allow for the unset value.
    ''' </summary>
    Private objsqlInstance As SQLINSTANCES.SQLInfoEnumerator
    Private serviceStatus As String
    ''' <summary>
    ''' Short limits the stored value to the range -32768 to 32767.
    ''' </summary>
    Private winSerRegV As Short
    ''' <summary>
    ''' These three flags default to False. A handler that depends on them has to run after whatever
    ''' step sets them, or it will see False.
    ''' </summary>
    Private blnDBExists As Boolean
    Private blnDocsExists As Boolean
    Private blnInstallDBbyUs As Boolean
    Private frmSetupStatus As setupStatus
    Private msg As String
    ''' <summary>
    ''' The wait dialog reference is Nothing until one is created. Closing it while it is still
    ''' Nothing would throw a NullReferenceException.
    ''' </summary>
    Private myWaitDialog As DevExpress.Utils.WaitDialogForm
    Private blnNetworkIndex As Boolean
    ''' <summary>
    ''' The array has no size given here, so it is Nothing until assigned. Indexing it before
    ''' assignment throws, and an empty result still needs a Length check.
    ''' </summary>
    Private instName() As String
    Private databasepath As String
    ''' <summary>
    ''' The FileInfo and DirectoryInfo objects read file system state when they are queried or
    ''' refreshed. Results may therefore be out of date if the files change after these objects are
    ''' built.
    ''' </summary>
    Private fileinfo_mdf As FileInfo
    Private fileinfo_ldf As FileInfo
    Private dirinfo_fs As DirectoryInfo
    ''' <summary>
    ''' Declare Auto picks the Unicode or ANSI form of the advapi32 export based on the platform. On
    ''' success it returns True and writes a token handle into phToken. The caller owns that handle
    ''' and must release it with CloseHandle. On failure it returns False and the token should not
    ''' be used.
    ''' </summary>
    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As String, _
              ByVal lpszDomain As String, _
            ByVal lpszPassword As String, _
            ByVal dwLogonType As Int32, _
            ByVal dwLogonProvider As Int32, _
            ByRef phToken As IntPtr) As Boolean
    ''' <summary>
    ''' Releases a kernel handle such as the token returned by LogonUser. If tokens are not closed,
    ''' each logon attempt leaks one handle for the life of the process.
    ''' </summary>
    Private Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Boolean
#End Region
End Class
