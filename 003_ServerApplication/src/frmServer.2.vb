' Holds the server manager form's shared state, its constructor and its disposal. Field
' initializers read settings from one HKLM registry key when the form is built and set up Win32
' service-control constants, with the all-access mask built from the specific rights above it. The
' constructor builds the designer controls and then walks the left tree list, replacing each
' node's English caption with a resource string and hiding three optional nodes by flag. The
' WithEvents control fields are the references the designer code fills and that Handles clauses
' elsewhere in the class attach to.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.xml
Imports Microsoft.VisualBasic
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.data.sqlclient
Imports System.ServiceProcess
Imports System.Security
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports System.Net.Mail
Imports System.Threading.Thread
Imports Microsoft.SqlServer.Management.Smo.Agent
Imports Server_Application.My.Resources
Imports System.Runtime.InteropServices.Marshal
Imports DVCommon
Partial Public Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm
    Dim dtskin As New DataTable
    Dim dtPathLong As New DataTable
    Dim bk As New Backup
#Region "Variable Declaration"

    Dim mainFolderName As String = "Melranex backup "
    Dim fullFoldername As String = "Full"
    ''' <summary>
    ''' The settings fields read the same registry key. If the key is absent, OpenSubKey returns
    ''' Nothing and the GetValue call throws when the form is built, before the constructor's Try
    ''' block is reached.
    ''' </summary>
    Dim backupflag As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("backupflag"))
    ''' <summary>
    ''' Reads the same DocsLocation value that strdocs reads further down, so the two fields start
    ''' out equal.
    ''' </summary>
    Dim strDocsLocation As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation"))
    Dim RenameSafeFolder As String = "TORRIVEL Data_temp"
    Dim exception_flag As Boolean = False
    Dim dtstart As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Dim dtEnd As New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    ' Dim dvpNotifyIcon As New System.Windows.Forms.NotifyIcon (declared WithEvents in frmServer.3.vb)
    Dim blnBkSets As Boolean = False
    ''' <summary>
    ''' Win32 service access rights are bit flags, so the service values below are single bits that
    ''' can be combined with Or.
    ''' </summary>
    Dim fireRestart As Boolean = False
    ' SERVICE INIT

    Dim SC_MANAGER_CREATE_SERVICE As Integer = &H2

    ''' <summary>
    ''' Service type value for a service that runs in its own process, as passed when a service is
    ''' created.
    ''' </summary>
    Dim SERVICE_WIN32_OWN_PROCESS As Integer = &H10

    Dim SERVICE_ERROR_NORMAL As Integer = &H1

    Dim SERVICE_QUERY_CONFIG As Integer = &H1

    Dim SERVICE_CHANGE_CONFIG As Integer = &H2

    Dim SERVICE_QUERY_STATUS As Integer = &H4

    Dim SERVICE_ENUMERATE_DEPENDENTS As Integer = &H8

    Dim SERVICE_START As Integer = &H10

    Dim SERVICE_STOP As Integer = &H20

    Dim SERVICE_PAUSE_CONTINUE As Integer = &H40

    Dim SERVICE_INTERROGATE As Integer = &H80

    Dim SERVICE_USER_DEFINED_CONTROL As Integer = &H100

    ''' <summary>
    ''' VB runs field initializers in declaration order, so the nine rights used here must be
    ''' declared above this line, or they would still be zero. The nine specific rights &amp;H1,
    ''' &amp;H2, &amp;H4, &amp;H8, &amp;H10, &amp;H20, &amp;H40, &amp;H80 and &amp;H100 together
    ''' give &amp;H1FF, which is then ORed with STANDARD_RIGHTS_REQUIRED.
    ''' </summary>
    Dim SERVICE_ALL_ACCESS As Integer = (STANDARD_RIGHTS_REQUIRED Or SERVICE_QUERY_CONFIG Or SERVICE_CHANGE_CONFIG Or SERVICE_QUERY_STATUS Or SERVICE_ENUMERATE_DEPENDENTS Or SERVICE_START Or SERVICE_STOP Or SERVICE_PAUSE_CONTINUE Or SERVICE_INTERROGATE Or SERVICE_USER_DEFINED_CONTROL)

    ''' <summary>
    ''' Start type value for automatic start. It equals SC_MANAGER_CREATE_SERVICE numerically, but
    ''' the two are used in different arguments, so they cannot be swapped.
    ''' </summary>
    Dim SERVICE_AUTO_START As Integer = &H2
    'SERVICE INIT

    'SQL


    Dim collationChanged As Boolean = False
    Dim sqlinstance As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SQLInstanceName"))
    Dim dbpswd As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("SAPwd"))
    Dim databasename As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DBName"))
    Dim strdocs As String = CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("DocsLocation"))
    ''' <summary>
    ''' CBool of a missing registry value (Nothing) gives False, so an absent InstallDBbyUs entry is
    ''' treated as False.
    ''' </summary>
    Dim sqlinstancebyus As Boolean = CBool(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server").GetValue("InstallDBbyUs"))
    Dim blnMoverepositoryMessage As Boolean = True
    Dim strTempNetworkFolder As String = "dvWriteChk"
    Dim blnForException As Boolean = True
    Dim chkCopyEroor As Boolean = True
    Dim blnDBExists As Boolean = True
#End Region

    Friend WithEvents PanelControl6 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grpExportTo As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PanelControl9 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl12 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl15 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents DefaultToolTipController1 As DevExpress.Utils.DefaultToolTipController
    Friend WithEvents grpVersion As DevExpress.XtraEditors.GroupControl
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lblVersion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtVersion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl

#Region "Constructor"

    ''' <summary>
    ''' Field initializers, including the registry reads, run before this body, so a failure there
    ''' stops construction before the Try block below.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.

        Try
            InitializeComponent()
            ' InitializeComponent must run first, because trvleft and its nodes do not exist until
            ' the designer code creates them.
            For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In trvleft.Nodes
                ' Column 0 holds the caption. Matching on the English caption the designer sets
                ' selects the resource string to show, and captions not listed keep their designer
                ' text. After one pass the captions no longer match these cases, so running the
                ' loop again changes nothing.
                Select Case node(0).ToString()
                    Case "Services"
                        node(0) = frmServer_trvLeft_Node1
                    Case "OCR"
                        node(0) = frmServer_trvLeft_Node2
                    Case "Users/Groups"
                        node(0) = frmServer_trvLeft_Node3
                        ' Only the children of the three group nodes are scanned, so deeper levels
                        ' and the children of other nodes keep their designer captions.
                        For Each userNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                            Select Case userNode(0).ToString
                                Case "Users"
                                    userNode(0) = frmServer_trvLeft_Node4
                                Case "Groups"
                                    userNode(0) = frmServer_trvLeft_Node5
                                Case "AD Settings"
                                    userNode(0) = frmServer_trvLeft_Node6
                            End Select
                        Next
                    ' Top-level cases repeat the child captions ("Users", "Settings", "Backup" and
                    ' others), so each caption is localized whether it sits at the root or under
                    ' its group node.
                    Case "Users"
                        node(0) = frmServer_trvLeft_Node4
                    Case "Groups"
                        node(0) = frmServer_trvLeft_Node5
                    Case "AD Settings"
                        node(0) = frmServer_trvLeft_Node6
                    Case "Profiles/Indexes"
                        node(0) = frmServer_trvLeft_Node7
                    Case "Connected Users"
                        node(0) = frmServer_trvLeft_Node8
                    Case "Watch Folders"
                        node(0) = frmServer_trvLeft_Node9
                    Case "Audit Trail"
                        node(0) = frmServer_trvLeft_Node10
                    Case "Others"
                        node(0) = frmServer_trvLeft_Node11
                    Case "Licensing"
                        node(0) = frmServer_trvLeft_Node12
                    Case "About"
                        node(0) = frmServer_trvLeft_Node13
                    Case "Repository"
                        node(0) = frmServer_trvLeft_Node14
                        For Each repoNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                            Select Case repoNode(0).ToString
                                Case "Settings"
                                    repoNode(0) = frmServer_trvLeft_Node15
                                Case "Backup"
                                    repoNode(0) = frmServer_trvLeft_Node19
                                Case "Restore"
                                    repoNode(0) = frmServer_trvLeft_Node20
                            End Select
                        Next
                    ' "Settings" at the root maps to the same string as the Settings child under
                    ' Repository.
                    Case "Settings"
                        node(0) = frmServer_trvLeft_Node15
                    Case "Email Alerts"
                        node(0) = frmServer_trvLeft_Node16
                    Case "Email Setup"
                        node(0) = frmServer_trvLeft_Node17
                    Case "Alerts"
                        node(0) = frmServer_trvLeft_Node18
                        For Each alertsNode As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                            Select Case alertsNode(0).ToString
                                Case "Email Alerts"
                                    alertsNode(0) = frmServer_trvLeft_Node16
                                Case "Email Setup"
                                    alertsNode(0) = frmServer_trvLeft_Node17
                            End Select
                        Next
                    Case "Backup"
                        node(0) = frmServer_trvLeft_Node19
                    Case "Restore"
                        node(0) = frmServer_trvLeft_Node20
                    Case "Retention"
                        ' Visibility is set from ShowRetetion before the caption changes; when the
                        ' flag is False, the node is hidden but still localized.
                        node.Visible = ShowRetetion
                        node(0) = frmServer_trvLeft_Node21
                    Case "Full-Text Search"
                        node(0) = frmServer_trvLeft_Node23
                    Case "Help"
                        node(0) = frmServer_trvLeft_Node22
                    Case "Export"
                        ' The Export and Reports nodes follow the same pattern, with ShowExport
                        ' and ShowReport deciding visibility.
                        node.Visible = ShowExport
                        node(0) = frmServer_trvLeft_Node32
                    Case "Reports"
                        node.Visible = ShowReport
                        node(0) = frmServer_trvLeft_Node33
                End Select
            Next
        Catch ex As Exception
            ' An error here shows the full exception text, and the constructor still returns. The
            ' form is then created with the captions replaced up to the failing node.
            MessageBox.Show(ex.ToString)
        End Try


        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is the designer's container of non-visual components and may be Nothing if
        ' none were added. It is disposed only on an explicit Dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base XtraForm disposal runs in both cases, so its own resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The bar manager and its dock controls host the pop-up menu items declared below.
    ''' </summary>
    Friend WithEvents bmGuard As DevExpress.XtraBars.BarManager
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    ''' <summary>
    ''' The pop* items are the menu commands for opening the window, starting, stopping and
    ''' restarting the service, logging out and exiting. Their click handlers attach through
    ''' WithEvents.
    ''' </summary>
    Friend WithEvents popOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popStartSer As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popStopSer As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popRestartSer As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popServerManager As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popLogOutIn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FBDRepLocation As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents imgFolder1 As System.Windows.Forms.ImageList
    Friend WithEvents imgFolder As DevExpress.Utils.ImageCollection
    Friend WithEvents pnlServerManager As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tcServer As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tpService As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents hlnkLogOut As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents pbServerStart As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents pbServerStop As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents lblLoggedin As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents tpRepository As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gbxOptimization As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdOptimize As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbOptInterval As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cbxOptimize As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblOptimization As System.Windows.Forms.Label
End Class
