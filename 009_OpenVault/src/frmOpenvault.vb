' Declares the state, child controls, constructors and disposal of a DevExpress dialog form built
' around a folder tree, an item list and a shortcut bar. The parameterized constructor picks where
' to read database settings by caller kind: the per-user registry for client modes, or the
' machine-wide registry plus the local host name for server modes. It then decrypts the stored
' password, builds a SQL connection string, and sets the shared database object and user id on
' modOpenvault. It copies the call options into fields before building the controls, then sets the
' caption and, in Server mode, rearranges the buttons.
Imports DevExpress.XtraTreeList.Nodes
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraEditors
Imports System.Drawing

Partial Public Class frmOpenvault
    Inherits DevExpress.XtraEditors.XtraForm
    Public blndra As Boolean = True
    Public Node As TreeListNode
    Public node1 As TreeListNode
    Private strfolid As String = ""
    Private strnamepath As String = ""
    Public DefaultLocation As String
    Public LastID As String
    ' Arraylist to hold the path of the folder selected
    Public arrIDPath As New ArrayList()
    Public arrNamePath As New ArrayList()
    Private strMaxTag As String
    Public blnfile As Boolean = True
    Private StrFilterExt As String
    Private strItemSelected As String
    Private myNode As TreeListNode
    Private blnDoubleClick As Boolean = False
    Private blnPath As Boolean = True
    Private idx As Short = -1
    Private nidx As Integer = -1
    Dim m_SortingColumn As ColumnHeader
    Dim strOpenFor As String
    Public strFileName As String
    Dim blnMultiple As Boolean
    Dim strOutlookFilter As String
    Private itemToRemove As NavBarItem
    Private nbarSelectedLink As NavBarItemLink
    Private ndSelected As TreeListNode
    Private strFileIdSelected As String
    Private blnIsNewFile As Boolean = True
    Public WithEvents imgMainList As System.Windows.Forms.ImageList
    Private blnAddins_Att As Boolean = False
    Friend WithEvents SEID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents OWRID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents pnlSpaceser As DevExpress.XtraEditors.PanelControl
    Private IntCallFrom As OpenVaultCallFrom

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Public WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lvdrfl As System.Windows.Forms.ListView
    Friend WithEvents NavBarControl1 As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents navShortCut As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDetails As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents trvDir As DevExpress.XtraTreeList.TreeList
    Friend WithEvents btnNew As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lkupFileType As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents trvDrawCol As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvIdCol As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvDrid As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents imgcmbDir As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents btnAdd As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnRemove As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popMenuShortcut As DevExpress.XtraBars.PopupMenu
    Friend WithEvents ImgSmall As System.Windows.Forms.ImageList
    Friend WithEvents btnCreateLink As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents imgShortCut1 As System.Windows.Forms.ImageList
    Friend WithEvents imgShortCut As DevExpress.Utils.ImageCollection

    'SD-878 - event to raise New Cabinet or Folder notification
    Public Event NewCabinetFolder As NewCabinetFolderEventHandler

#Region "Properties"
    Dim _SecurityID As String
    Dim _OwnerID As String
#End Region

    ''' <summary>
    ''' Only builds the controls, so modOpenvault.objDB and strUserId keep whatever they already
    ''' held, and option fields such as strOpenFor and strOutlookFilter stay Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Reads connection settings, opens the shared database object, stores the call options, then
    ''' builds the controls. Any exception is logged and then rethrown to the caller.
    ''' </summary>
    Public Sub New(ByVal struid As String, ByVal strFlag As String, Optional ByVal strFileName As String = "", Optional ByVal blnMultiple As Boolean = False, Optional ByVal strFilter As String = "*.msg", Optional ByVal DefaultLocation As String = "DV", Optional ByVal blnAddinsAttmt As Boolean = False, Optional ByVal callFrom As OpenVaultCallFrom = OpenVaultCallFrom.Client)
        ' If callFrom matches none of the four handled values, these stay Nothing, and VB string
        ' concatenation treats Nothing as empty text.
        Dim strConnection, strDBName, strPassword, strInstance, strServer As String
        Try
            IntCallFrom = callFrom
            ' Both client modes read the settings from the current user's hive, opened read-only
            ' because the second argument is False.
            If callFrom = OpenVaultCallFrom.Client OrElse callFrom = OpenVaultCallFrom.Retention_Client Then
                ' If the key is absent, OpenSubKey returns Nothing and the GetValue call throws,
                ' which the Catch below logs and rethrows.
                Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex\DVSB", False)
                    strServer = CStr(regKey.GetValue("Server"))
                    strInstance = CStr(regKey.GetValue("SQLInstanceName"))
                    strDBName = CStr(regKey.GetValue("DBName"))
                    strPassword = CStr(regKey.GetValue("DBpwd"))
                End Using
                ' The registry holds the password encrypted. It is decoded with the same fixed
                ' arguments that the server branch uses.
                strPassword = Decrypt(strPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            ElseIf callFrom = OpenVaultCallFrom.Server OrElse callFrom = OpenVaultCallFrom.Retention_Server Then
                ' Server modes take the machine's own host name instead of a registry value.
                strServer = System.Net.Dns.GetHostName()
                ' The one-argument OpenSubKey opens the machine-wide Server subkey read-only. The
                ' password is read from a value named differently from the one in the client
                ' branch.
                Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSB\Server")
                    strInstance = CStr(regKey.GetValue("SQLInstanceName"))
                    strDBName = CStr(regKey.GetValue("DBName"))
                    strPassword = CStr(regKey.GetValue("DVSBSa"))
                End Using
                strPassword = Decrypt(strPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
            End If
            ' Joins the instance and database names with a fixed login. With instance "HOST\SQL"
            ' and database "Vault", this gives "Data Source=HOST\SQL;Initial Catalog=Vault;User
            ' ID=DVSBSA;password=" followed by the decrypted text.
            strConnection = "Data Source=" & strInstance & ";Initial Catalog=" & strDBName & ";User ID=DVSBSA;password=" & strPassword
            ' Replaces the module-level database object, so every later use through modOpenvault
            ' works against this connection, including from instances created earlier.
            modOpenvault.objDB = New DBOperation.clsSQLDBOperation(strConnection)
            modOpenvault.strUserId = struid
            ' Stored as given; its meaning is decided by the code that reads strOpenFor.
            strOpenFor = strFlag
            ' The Me qualifier is required because these parameters share names with the fields.
            ' Without it, the value would be assigned back to the parameter and the field would
            ' keep its old value.
            Me.strFileName = strFileName
            Me.DefaultLocation = DefaultLocation
            Me.blnMultiple = blnMultiple
            strOutlookFilter = strFilter
            blnAddins_Att = blnAddinsAttmt
            InitializeComponent()
            ' Only Server mode hides New and Create Link. It moves List and Details into the freed
            ' spots so no gap is left. Retention_Server keeps the default layout.
            If callFrom = OpenVaultCallFrom.Server Then
                Me.Text = CStr(DVCommon.ModMain.strDVTitleServer)
                btnNew.Visible = False
                btnCreateLink.Visible = False
                btnList.Location = btnNew.Location
                btnDetails.Location = btnCreateLink.Location
            ElseIf callFrom = OpenVaultCallFrom.Client Then
                Me.Text = CStr(DVCommon.ModMain.strDVTitleClient)
            ElseIf callFrom = OpenVaultCallFrom.Retention_Client Then
                ' Both retention modes share one resource caption, whatever side they run on.
                Me.Text = My.Resources.Form_Retention_Title
            ElseIf callFrom = OpenVaultCallFrom.Retention_Server Then
                Me.Text = My.Resources.Form_Retention_Title
            End If
        Catch ex As Exception
            ' The full exception text, including the stack, is written to the log whether or not
            ' the message box is shown.
            DVCommon.ModMain.WriteLog(ex.ToString())
            If DVCommon.ModMain.show_error Then
                MsgBox(ex.ToString(), MsgBoxStyle.OkOnly)
            End If
            ' A bare Throw keeps the original stack trace, so the caller sees where the failure
            ' actually began.
            Throw
        End Try
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is checked for Nothing because a form that registered no
        ' designer components never creates one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
