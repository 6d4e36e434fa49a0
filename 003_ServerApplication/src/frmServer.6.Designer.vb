' The layout of the server manager's main window frmServer: its controls, tab pages, navigation tree,
' tray icon and menus. The control fields are declared in frmServer.vb and the frmServer.*.Designer.vb files.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServer
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dvpNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblSteps = New System.Windows.Forms.Label()
        Me.lblReload = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.hypLnkBackupWarning = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lblInfinite = New DevExpress.XtraEditors.LabelControl()
        Me.lblSetKeep = New DevExpress.XtraEditors.LabelControl()
        Me.lblOldBackup = New DevExpress.XtraEditors.LabelControl()
        Me.spnBackupSet = New DevExpress.XtraEditors.SpinEdit()
        Me.pnlDistributor = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP45 = New DevExpress.XtraEditors.LabelControl()
        Me.lblTextBasedPDF = New DevExpress.XtraEditors.LabelControl()
        Me.hleTextBase = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.chkExportXML = New DevExpress.XtraEditors.CheckEdit()
        Me.tpExport = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlExport = New DevExpress.XtraEditors.PanelControl()
        Me.lblExport = New System.Windows.Forms.Label()
        Me.grpMnualExport = New DevExpress.XtraEditors.GroupControl()
        Me.chkExport = New DevExpress.XtraEditors.CheckEdit()
        Me.txtExportLocation = New DevExpress.XtraEditors.TextEdit()
        Me.cmdExportLocation = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdExport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblExpLocation = New DevExpress.XtraEditors.LabelControl()
        Me.grpScheExport = New DevExpress.XtraEditors.GroupControl()
        Me.pnlExportNote = New DevExpress.XtraEditors.PanelControl()
        Me.lblExpNote = New DevExpress.XtraEditors.LabelControl()
        Me.lblScheExports = New DevExpress.XtraEditors.LabelControl()
        Me.lblScheExpLocation = New DevExpress.XtraEditors.LabelControl()
        Me.cmdDeleteExpSchedule = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSetExpSchedule = New DevExpress.XtraEditors.SimpleButton()
        Me.txtScheExport = New DevExpress.XtraEditors.TextEdit()
        Me.cmdScheExpLocation = New DevExpress.XtraEditors.SimpleButton()
        Me.lblExportSchedule = New DevExpress.XtraEditors.LabelControl()
        Me.grpRetention = New DevExpress.XtraEditors.GroupControl()
        Me.cmdRetentionOpen = New DevExpress.XtraEditors.SimpleButton()
        Me.lblRetention = New System.Windows.Forms.Label()
        Me.tpReports = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlReports = New DevExpress.XtraEditors.PanelControl()
        Me.grpReports = New DevExpress.XtraEditors.GroupControl()
        Me.btnExtReport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblExtReport = New DevExpress.XtraEditors.LabelControl()
        Me.lblOCRSummary = New DevExpress.XtraEditors.LabelControl()
        Me.btnCabinetReport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblCabinetReport = New DevExpress.XtraEditors.LabelControl()
        Me.btnVersionReport = New DevExpress.XtraEditors.SimpleButton()
        Me.spnVersion = New DevExpress.XtraEditors.SpinEdit()
        Me.lblVersions = New DevExpress.XtraEditors.LabelControl()
        Me.btnAssignedProfileReport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblAssignProfile = New DevExpress.XtraEditors.LabelControl()
        Me.btnCheckedoutReport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblCheckedoutByUserReport = New DevExpress.XtraEditors.LabelControl()
        Me.cmdOwnerReport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblOwnWiseReport = New DevExpress.XtraEditors.LabelControl()
        Me.btnOCRReport = New DevExpress.XtraEditors.SimpleButton()
        Me.grdReport = New DevExpress.XtraGrid.GridControl()
        Me.gvReport = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnCheckoutFileReport = New DevExpress.XtraEditors.SimpleButton()
        Me.lblCheckoutFileList = New DevExpress.XtraEditors.LabelControl()
        Me.chkAssignProfile = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.chkCheckedOutOwner = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.lblList = New DevExpress.XtraEditors.LabelControl()
        Me.lblCount = New DevExpress.XtraEditors.LabelControl()
        Me.ceOCRVer = New DevExpress.XtraEditors.CheckEdit()
        Me.popupExport = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.btnCSV = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPDF = New DevExpress.XtraBars.BarButtonItem()
        Me.btnXLS = New DevExpress.XtraBars.BarButtonItem()
        Me.tcExportTo = New DevExpress.XtraTab.XtraTabPage()
        Me.PanelControl5 = New DevExpress.XtraEditors.PanelControl()
        Me.btnExportTo = New DevExpress.XtraEditors.SimpleButton()
        Me.cmbExportType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblExportType = New DevExpress.XtraEditors.LabelControl()
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblProfile = New DevExpress.XtraEditors.LabelControl()
        Me.grdExport = New DevExpress.XtraGrid.GridControl()
        Me.gvExport = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.pnlRestoreMesssage = New DevExpress.XtraEditors.PanelControl()
        Me.lblSqlinstallbyus = New DevExpress.XtraEditors.LabelControl()
        Me.ImageService1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.lblIncrBackup = New DevExpress.XtraEditors.LabelControl()
        Me.lblMainBackup = New DevExpress.XtraEditors.LabelControl()
        Me.grpThemes = New DevExpress.XtraEditors.GroupControl()
        Me.popUpConThemes = New DevExpress.XtraEditors.PopupContainerEdit()
        Me.lblTheme = New DevExpress.XtraEditors.LabelControl()
        Me.PopupContainerControlThemes = New DevExpress.XtraEditors.PopupContainerControl()
        Me.gdThemes = New DevExpress.XtraGrid.GridControl()
        Me.gvThemes = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.lblAbout = New DevExpress.XtraEditors.LabelControl()
        Me.grpStartUp = New DevExpress.XtraEditors.GroupControl()
        Me.chkStartup = New DevExpress.XtraEditors.CheckEdit()
        Me.rdoExit = New DevExpress.XtraEditors.RadioGroup()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnRestartAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStopAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnStartAll = New DevExpress.XtraEditors.SimpleButton()
        Me.grpbroadcast = New DevExpress.XtraEditors.GroupControl()
        Me.btnBroadcast = New DevExpress.XtraEditors.SimpleButton()
        Me.lblBroadcast = New DevExpress.XtraEditors.LabelControl()
        Me.tpRetention = New DevExpress.XtraTab.XtraTabPage()
        Me.chkAudit = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.chkUser = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.pnlDbNote = New DevExpress.XtraEditors.PanelControl()
        Me.lblP114 = New DevExpress.XtraEditors.LabelControl()
        Me.lblDbInstance = New DevExpress.XtraEditors.LabelControl()
        Me.lbldbInstaceName = New DevExpress.XtraEditors.LabelControl()
        Me.lblDatabase_summary = New DevExpress.XtraEditors.LabelControl()
        Me.lblDataServer_summary = New DevExpress.XtraEditors.LabelControl()
        Me.lblDatabaseServer_summary = New DevExpress.XtraEditors.LabelControl()
        Me.lblDatabase = New DevExpress.XtraEditors.LabelControl()
        Me.pnlLocalDrive = New DevExpress.XtraEditors.PanelControl()
        Me.lblLocalDrive = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lblRestoreLocation = New DevExpress.XtraEditors.LabelControl()
        Me.tpHelp = New DevExpress.XtraTab.XtraTabPage()
        Me.grphelp = New DevExpress.XtraEditors.GroupControl()
        Me.lnkWhatsnew = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lnkOthersRes = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lnkOpenSupportticket = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lnkFullText = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lnkClientConn = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lnkOnlineHelp = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.blbEmailsetup = New DevExpress.XtraEditors.LabelControl()
        Me.txtDocsLocation1 = New DevExpress.XtraEditors.TextEdit()
        Me.btnLogout = New DevExpress.XtraEditors.SimpleButton()
        Me.lblwhatsnew = New DevExpress.XtraEditors.LabelControl()
        Me.lblSupport = New DevExpress.XtraEditors.LabelControl()
        Me.lblResourcesHelp = New DevExpress.XtraEditors.LabelControl()
        Me.lblFulltexhelp = New DevExpress.XtraEditors.LabelControl()
        Me.lblClientHelp = New DevExpress.XtraEditors.LabelControl()
        Me.lblOnlineHelp = New DevExpress.XtraEditors.LabelControl()
        Me.PictWhatsnew = New DevExpress.XtraEditors.PictureEdit()
        Me.PictResources = New DevExpress.XtraEditors.PictureEdit()
        Me.PictSupport = New DevExpress.XtraEditors.PictureEdit()
        Me.PictFulltext = New DevExpress.XtraEditors.PictureEdit()
        Me.PictClientHelp = New DevExpress.XtraEditors.PictureEdit()
        Me.PictOnline = New DevExpress.XtraEditors.PictureEdit()
        Me.tpFulltextSearch = New DevExpress.XtraTab.XtraTabPage()
        Me.lnkIndexingTrouble = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.grpIndexingOption = New DevExpress.XtraEditors.GroupControl()
        Me.cmdRebuild = New DevExpress.XtraEditors.SimpleButton()
        Me.lblRebuild = New System.Windows.Forms.Label()
        Me.lblFTEnable = New System.Windows.Forms.Label()
        Me.lblStatusFS = New System.Windows.Forms.Label()
        Me.lblFSService = New System.Windows.Forms.Label()
        Me.cmdEnableDisable = New DevExpress.XtraEditors.SimpleButton()
        Me.lblEnableDisable = New System.Windows.Forms.Label()
        Me.grpDocumentType = New DevExpress.XtraEditors.GroupControl()
        Me.gdDocType = New DevExpress.XtraGrid.GridControl()
        Me.gvDocType = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.grpFullTextHelp = New DevExpress.XtraEditors.GroupControl()
        Me.cmdReload = New DevExpress.XtraEditors.SimpleButton()
        Me.lblInstalliFilter = New System.Windows.Forms.Label()
        Me.PanelControl6 = New DevExpress.XtraEditors.PanelControl()
        Me.grpExportTo = New DevExpress.XtraEditors.GroupControl()
        Me.PanelControl9 = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl12 = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl15 = New DevExpress.XtraEditors.PanelControl()
        Me.DefaultToolTipController1 = New DevExpress.Utils.DefaultToolTipController(Me.components)
        Me.grpVersion = New DevExpress.XtraEditors.GroupControl()
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup()
        Me.lblVersion = New DevExpress.XtraEditors.LabelControl()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        Me.txtVersion = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        Me.bmGuard = New DevExpress.XtraBars.BarManager(Me.components)
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.popOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.popStartSer = New DevExpress.XtraBars.BarButtonItem()
        Me.popStopSer = New DevExpress.XtraBars.BarButtonItem()
        Me.popRestartSer = New DevExpress.XtraBars.BarButtonItem()
        Me.popServerManager = New DevExpress.XtraBars.BarButtonItem()
        Me.popExit = New DevExpress.XtraBars.BarButtonItem()
        Me.popLogOutIn = New DevExpress.XtraBars.BarButtonItem()
        Me.FBDRepLocation = New System.Windows.Forms.FolderBrowserDialog()
        Me.imgFolder1 = New System.Windows.Forms.ImageList(Me.components)
        Me.imgFolder = New DevExpress.Utils.ImageCollection(Me.components)
        Me.pnlServerManager = New DevExpress.XtraEditors.PanelControl()
        Me.tcServer = New DevExpress.XtraTab.XtraTabControl()
        Me.tpService = New DevExpress.XtraTab.XtraTabPage()
        Me.hlnkLogOut = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.pbServerStart = New DevExpress.XtraEditors.PictureEdit()
        Me.pbServerStop = New DevExpress.XtraEditors.PictureEdit()
        Me.lblLoggedin = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.tpRepository = New DevExpress.XtraTab.XtraTabPage()
        Me.gbxOptimization = New DevExpress.XtraEditors.GroupControl()
        Me.cmdOptimize = New DevExpress.XtraEditors.SimpleButton()
        Me.cmbOptInterval = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cbxOptimize = New DevExpress.XtraEditors.CheckEdit()
        Me.lblOptimization = New System.Windows.Forms.Label()
        Me.hplnkPurchase = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.grpOCRLiceseInfo = New DevExpress.XtraEditors.GroupControl()
        Me.cmdOCRActivate = New DevExpress.XtraEditors.SimpleButton()
        Me.lblOCRKey_Page = New System.Windows.Forms.Label()
        Me.lblOCRPageRemaning = New System.Windows.Forms.Label()
        Me.lblOCRLicenseKey = New System.Windows.Forms.Label()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.hplnkOCRPurchase = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.grpOther = New DevExpress.XtraEditors.GroupControl()
        Me.gcFilePurge = New DevExpress.XtraEditors.GroupControl()
        Me.btnFilePurge = New DevExpress.XtraEditors.SimpleButton()
        Me.lblOptimize = New System.Windows.Forms.Label()
        Me.tpWatchFolder = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlright = New DevExpress.XtraEditors.PanelControl()
        Me.cmdDelWatchFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditWatchFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNewWatchFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.gdSWF = New DevExpress.XtraGrid.GridControl()
        Me.gvSWF = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Services = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton5 = New DevExpress.XtraEditors.SimpleButton()
        Me.btnADSetting = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton6 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton7 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton8 = New DevExpress.XtraEditors.SimpleButton()
        Me.tpOCR = New DevExpress.XtraTab.XtraTabPage()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.pnlOCR1 = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.lblP22 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP21 = New DevExpress.XtraEditors.LabelControl()
        Me.OCRStatus = New DevExpress.XtraEditors.LabelControl()
        Me.lblOCRMode = New DevExpress.XtraEditors.LabelControl()
        Me.rgOCRService = New DevExpress.XtraEditors.RadioGroup()
        Me.rgOCRProcess = New DevExpress.XtraEditors.RadioGroup()
        Me.spCPU = New DevExpress.XtraEditors.SpinEdit()
        Me.lblP23 = New DevExpress.XtraEditors.LabelControl()
        Me.teFrom = New DevExpress.XtraEditors.TimeEdit()
        Me.teTo = New DevExpress.XtraEditors.TimeEdit()
        Me.lblP24 = New DevExpress.XtraEditors.LabelControl()
        Me.ceOCRPDF = New DevExpress.XtraEditors.CheckEdit()
        Me.Note = New DevExpress.XtraEditors.LabelControl()
        Me.pnlP21 = New DevExpress.XtraEditors.PanelControl()
        Me.gcSummary = New DevExpress.XtraEditors.GroupControl()
        Me.lblP44 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP43 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP42 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP41 = New DevExpress.XtraEditors.LabelControl()
        Me.lblNotmarkedOCR = New DevExpress.XtraEditors.LabelControl()
        Me.lblFailedOCR = New DevExpress.XtraEditors.LabelControl()
        Me.lblPendingOCR = New DevExpress.XtraEditors.LabelControl()
        Me.lblFileOCRed = New DevExpress.XtraEditors.LabelControl()
        Me.hleFileOCRed = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.hleNotmarkedOCR = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.hleFailedOCR = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.hlePendingOCR = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.gcDatabase = New DevExpress.XtraEditors.GroupControl()
        Me.gcDocLoc = New DevExpress.XtraEditors.GroupControl()
        Me.tpBackupRestore = New DevExpress.XtraTab.XtraTabPage()
        Me.SimpleButton9 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton10 = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.peInfo = New DevExpress.XtraEditors.PictureEdit()
        Me.lblServerlable = New DevExpress.XtraEditors.LabelControl()
        Me.lblServerName = New DevExpress.XtraEditors.LabelControl()
        Me.gcServices = New DevExpress.XtraGrid.GridControl()
        Me.gvServices = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnStart = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.btnStop = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.btnRestart = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.btnChangeLogon = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.lblusercount = New System.Windows.Forms.Label()
        Me.lblADpwdtxt = New DevExpress.XtraEditors.LabelControl()
        Me.lblADUsertxt = New DevExpress.XtraEditors.LabelControl()
        Me.lblADPorttxt = New DevExpress.XtraEditors.LabelControl()
        Me.lblADServertxt = New DevExpress.XtraEditors.LabelControl()
        Me.lblADDomaintxt = New DevExpress.XtraEditors.LabelControl()
        Me.trvleft = New DevExpress.XtraTreeList.TreeList()
        Me.objects = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.lblUserLogin = New System.Windows.Forms.Label()
        Me.lblFilePurge = New System.Windows.Forms.Label()
        Me.pnlADSetting = New DevExpress.XtraEditors.PanelControl()
        Me.pnlAuditmain = New DevExpress.XtraEditors.PanelControl()
        Me.PanelControl10 = New DevExpress.XtraEditors.PanelControl()
        Me.txtSenderName = New DevExpress.XtraEditors.TextEdit()
        Me.lblSenderName = New DevExpress.XtraEditors.LabelControl()
        Me.lblEmailPort = New DevExpress.XtraEditors.LabelControl()
        Me.txtSender = New DevExpress.XtraEditors.TextEdit()
        Me.lblsenderEmail = New DevExpress.XtraEditors.LabelControl()
        Me.btnSaveSMTP = New DevExpress.XtraEditors.SimpleButton()
        Me.chkEnabledSSL = New DevExpress.XtraEditors.CheckEdit()
        Me.btnTest = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl14 = New DevExpress.XtraEditors.LabelControl()
        Me.txtSMTPPwd = New DevExpress.XtraEditors.TextEdit()
        Me.txtSMTPUserName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl16 = New DevExpress.XtraEditors.LabelControl()
        Me.txtPortNo = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl17 = New DevExpress.XtraEditors.LabelControl()
        Me.txtSMTPName = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl18 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.chkStartupLogin = New DevExpress.XtraEditors.PanelControl()
        Me.txtDatabase = New DevExpress.XtraEditors.TextEdit()
        Me.txtRepository = New DevExpress.XtraEditors.TextEdit()
        Me.btnDatabse = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdRepLocation = New DevExpress.XtraEditors.SimpleButton()
        Me.popGuardMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.tpRestore = New DevExpress.XtraTab.XtraTabPage()
        Me.PanelControl13 = New DevExpress.XtraEditors.PanelControl()
        Me.TextEdit3 = New DevExpress.XtraEditors.TextEdit()
        Me.SimpleButton11 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton12 = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl24 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl25 = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl14 = New DevExpress.XtraEditors.PanelControl()
        Me.SimpleButton13 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton14 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton15 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton16 = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl26 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl27 = New DevExpress.XtraEditors.LabelControl()
        Me.SimpleButton17 = New DevExpress.XtraEditors.SimpleButton()
        Me.TextEdit4 = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl28 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl29 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl30 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl31 = New DevExpress.XtraEditors.LabelControl()
        Me.cmbIncRestoreFile = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbFullRestoreFile = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnRestore = New DevExpress.XtraEditors.SimpleButton()
        Me.lblRestoreIncrBackup = New DevExpress.XtraEditors.LabelControl()
        Me.lblRestoreFullBackup = New DevExpress.XtraEditors.LabelControl()
        Me.btnBrowseLocation = New DevExpress.XtraEditors.SimpleButton()
        Me.txtRestoreLocation = New DevExpress.XtraEditors.TextEdit()
        Me.pnlOwn = New DevExpress.XtraEditors.PanelControl()
        Me.txtBackupLoc = New DevExpress.XtraEditors.TextEdit()
        Me.btnBackup = New DevExpress.XtraEditors.SimpleButton()
        Me.btnBrowLoc = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.btnIncreCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancelMain = New DevExpress.XtraEditors.SimpleButton()
        Me.brnIncBackup = New DevExpress.XtraEditors.SimpleButton()
        Me.btnFullbackup = New DevExpress.XtraEditors.SimpleButton()
        Me.lblIncbackup = New DevExpress.XtraEditors.LabelControl()
        Me.lblFullbackup = New DevExpress.XtraEditors.LabelControl()
        Me.btnBrowSche = New DevExpress.XtraEditors.SimpleButton()
        Me.txtBackupSchLoc = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.pnlUser = New DevExpress.XtraEditors.PanelControl()
        Me.lblMsg = New DevExpress.XtraEditors.LabelControl()
        Me.pnlRestoremain = New DevExpress.XtraEditors.PanelControl()
        Me.grpRestore = New DevExpress.XtraEditors.GroupControl()
        Me.lblRestore = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl11 = New DevExpress.XtraEditors.PanelControl()
        Me.grpSechBackup = New DevExpress.XtraEditors.GroupControl()
        Me.grpManualBackup = New DevExpress.XtraEditors.GroupControl()
        Me.gcExport = New DevExpress.XtraEditors.GroupControl()
        Me.cmdArchive = New DevExpress.XtraEditors.SimpleButton()
        Me.rbtnArchive = New DevExpress.XtraEditors.RadioGroup()
        Me.lblArchive = New System.Windows.Forms.Label()
        Me.tpUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.tcUsers = New DevExpress.XtraTab.XtraTabControl()
        Me.tpADUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.tpAllUsers = New DevExpress.XtraTab.XtraTabPage()
        Me.cmdAddUser = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditUser = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteUser = New DevExpress.XtraEditors.SimpleButton()
        Me.tcProfileProperty = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.cmdAddProf = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditProf = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteProf = New DevExpress.XtraEditors.SimpleButton()
        Me.gdProfile = New DevExpress.XtraGrid.GridControl()
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage()
        Me.cmdAddProp = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditProp = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDelProp = New DevExpress.XtraEditors.SimpleButton()
        Me.gdProperty = New DevExpress.XtraGrid.GridControl()
        Me.tpClient = New DevExpress.XtraTab.XtraTabPage()
        Me.gpUser = New DevExpress.XtraEditors.GroupControl()
        Me.gdUserList = New DevExpress.XtraGrid.GridControl()
        Me.tpLicence = New DevExpress.XtraTab.XtraTabPage()
        Me.cmdActivate = New DevExpress.XtraEditors.SimpleButton()
        Me.grpLicenceinfo = New DevExpress.XtraEditors.GroupControl()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblInUse = New System.Windows.Forms.Label()
        Me.lblTotalUser = New System.Windows.Forms.Label()
        Me.lbllicenseTo = New System.Windows.Forms.Label()
        Me.lblLicenseKey = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.lblDaysRemaing = New System.Windows.Forms.Label()
        Me.gvProfile = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gvProperty = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gvUserList = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.tpOthers = New DevExpress.XtraTab.XtraTabPage()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.GrpService = New DevExpress.XtraEditors.GroupControl()
        Me.tpProfile = New DevExpress.XtraTab.XtraTabPage()
        Me.lblkey = New System.Windows.Forms.Label()
        Me.popHelp = New DevExpress.XtraBars.BarButtonItem()
        Me.hlDetails = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.btnExit = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlLeft = New DevExpress.XtraEditors.PanelControl()
        Me.lblRP21 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP12 = New DevExpress.XtraEditors.LabelControl()
        Me.lblP11 = New DevExpress.XtraEditors.LabelControl()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.ImageService = New DevExpress.Utils.ImageCollection(Me.components)
        Me.gcRExport = New DevExpress.XtraEditors.GroupControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ceRealtime = New DevExpress.XtraEditors.CheckEdit()
        Me.btnRealtimeBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.lblRealtimeNote = New DevExpress.XtraEditors.LabelControl()
        Me.tpAbout = New DevExpress.XtraTab.XtraTabPage()
        Me.grpAbout = New DevExpress.XtraEditors.GroupControl()
        Me.pnlKeys = New DevExpress.XtraEditors.GroupControl()
        Me.gcLicense = New DevExpress.XtraGrid.GridControl()
        Me.gvLicense = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PanelControl7 = New DevExpress.XtraEditors.PanelControl()
        Me.tpEmailAlerts = New DevExpress.XtraTab.XtraTabPage()
        Me.tpAuditTrail = New DevExpress.XtraTab.XtraTabPage()
        Me.pnlAudit = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.dtpTrailto = New DevExpress.XtraEditors.DateEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtpTrailFrom = New DevExpress.XtraEditors.DateEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelControl8 = New DevExpress.XtraEditors.PanelControl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDocsLocation = New DevExpress.XtraEditors.TextEdit()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnAuditBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAuditQuery = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlAuditNote = New DevExpress.XtraEditors.PanelControl()
        Me.lblATNote = New DevExpress.XtraEditors.LabelControl()
        Me.lblBrstatus = New DevExpress.XtraEditors.LabelControl()
        Me.lblRbstatus = New DevExpress.XtraEditors.LabelControl()
        Me.PanelControl4 = New DevExpress.XtraEditors.PanelControl()
        Me.txtEmailCheckFreq = New DevExpress.XtraEditors.TextEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.chkEnableEmailAlerts = New DevExpress.XtraEditors.CheckEdit()
        Me.grpServerEmail = New DevExpress.XtraEditors.GroupControl()
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl()
        Me.txtTO = New DevExpress.XtraEditors.TextEdit()
        Me.grpClientEmail = New DevExpress.XtraEditors.GroupControl()
        Me.chkClientSideAlert = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAlertSchdBkpFailure = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAlertSchdBkp = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAlertServiceDown = New DevExpress.XtraEditors.CheckEdit()
        Me.txtExpDocCount = New DevExpress.XtraEditors.TextEdit()
        Me.chkAlertExport = New DevExpress.XtraEditors.CheckEdit()
        Me.tpEmailSetup = New DevExpress.XtraTab.XtraTabPage()
        Me.btnApplyEmailAlert = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl19 = New DevExpress.XtraEditors.LabelControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.tpADSetting = New DevExpress.XtraTab.XtraTabPage()
        Me.tpGroups = New DevExpress.XtraTab.XtraTabPage()
        Me.cmdAddGroup = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdEditGroup = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdDeleteGroup = New DevExpress.XtraEditors.SimpleButton()
        Me.gdUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gdGroup = New DevExpress.XtraGrid.GridControl()
        Me.gvGroup = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.gvIndex = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmdAddADUsers = New DevExpress.XtraEditors.SimpleButton()
        Me.gdADUsers = New DevExpress.XtraGrid.GridControl()
        Me.gvADUsers = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.grpEnableAD = New DevExpress.XtraEditors.GroupControl()
        Me.grpADSetting = New DevExpress.XtraEditors.GroupControl()
        Me.lblADDomain = New DevExpress.XtraEditors.LabelControl()
        Me.lblADServerName = New DevExpress.XtraEditors.LabelControl()
        Me.lblADPort = New DevExpress.XtraEditors.LabelControl()
        Me.lblADUser = New DevExpress.XtraEditors.LabelControl()
        Me.lblADPwd = New DevExpress.XtraEditors.LabelControl()
        Me.cmdEditADSetting = New DevExpress.XtraEditors.SimpleButton()
        Me.chkEnableAD = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.tcServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tcUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tcProfileProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDistributor.SuspendLayout()
        Me.tpExport.SuspendLayout()
        Me.pnlExport.SuspendLayout()
        Me.grpMnualExport.SuspendLayout()
        Me.grpScheExport.SuspendLayout()
        Me.pnlExportNote.SuspendLayout()
        Me.grpRetention.SuspendLayout()
        Me.tpReports.SuspendLayout()
        Me.pnlReports.SuspendLayout()
        Me.grpReports.SuspendLayout()
        Me.tcExportTo.SuspendLayout()
        Me.PanelControl5.SuspendLayout()
        Me.pnlRestoreMesssage.SuspendLayout()
        Me.grpThemes.SuspendLayout()
        Me.PopupContainerControlThemes.SuspendLayout()
        Me.grpStartUp.SuspendLayout()
        Me.grpbroadcast.SuspendLayout()
        Me.tpRetention.SuspendLayout()
        Me.pnlDbNote.SuspendLayout()
        Me.pnlLocalDrive.SuspendLayout()
        Me.tpHelp.SuspendLayout()
        Me.grphelp.SuspendLayout()
        Me.tpFulltextSearch.SuspendLayout()
        Me.grpIndexingOption.SuspendLayout()
        Me.grpDocumentType.SuspendLayout()
        Me.grpFullTextHelp.SuspendLayout()
        Me.PanelControl6.SuspendLayout()
        Me.grpExportTo.SuspendLayout()
        Me.PanelControl9.SuspendLayout()
        Me.PanelControl12.SuspendLayout()
        Me.PanelControl15.SuspendLayout()
        Me.grpVersion.SuspendLayout()
        Me.pnlServerManager.SuspendLayout()
        Me.tpService.SuspendLayout()
        Me.tpRepository.SuspendLayout()
        Me.gbxOptimization.SuspendLayout()
        Me.grpOCRLiceseInfo.SuspendLayout()
        Me.grpOther.SuspendLayout()
        Me.gcFilePurge.SuspendLayout()
        Me.tpWatchFolder.SuspendLayout()
        Me.pnlright.SuspendLayout()
        Me.tpOCR.SuspendLayout()
        Me.PanelControl2.SuspendLayout()
        Me.pnlOCR1.SuspendLayout()
        Me.PanelControl3.SuspendLayout()
        Me.pnlP21.SuspendLayout()
        Me.gcSummary.SuspendLayout()
        Me.gcDatabase.SuspendLayout()
        Me.gcDocLoc.SuspendLayout()
        Me.tpBackupRestore.SuspendLayout()
        Me.GroupControl1.SuspendLayout()
        Me.pnlADSetting.SuspendLayout()
        Me.pnlAuditmain.SuspendLayout()
        Me.PanelControl10.SuspendLayout()
        Me.PanelControl1.SuspendLayout()
        Me.chkStartupLogin.SuspendLayout()
        Me.tpRestore.SuspendLayout()
        Me.PanelControl13.SuspendLayout()
        Me.PanelControl14.SuspendLayout()
        Me.pnlOwn.SuspendLayout()
        Me.pnlUser.SuspendLayout()
        Me.pnlRestoremain.SuspendLayout()
        Me.grpRestore.SuspendLayout()
        Me.PanelControl11.SuspendLayout()
        Me.grpSechBackup.SuspendLayout()
        Me.grpManualBackup.SuspendLayout()
        Me.gcExport.SuspendLayout()
        Me.tpUsers.SuspendLayout()
        Me.tpADUsers.SuspendLayout()
        Me.tpAllUsers.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.XtraTabPage3.SuspendLayout()
        Me.tpClient.SuspendLayout()
        Me.gpUser.SuspendLayout()
        Me.tpLicence.SuspendLayout()
        Me.grpLicenceinfo.SuspendLayout()
        Me.tpOthers.SuspendLayout()
        Me.GrpService.SuspendLayout()
        Me.tpProfile.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.gcRExport.SuspendLayout()
        Me.tpAbout.SuspendLayout()
        Me.grpAbout.SuspendLayout()
        Me.pnlKeys.SuspendLayout()
        Me.PanelControl7.SuspendLayout()
        Me.tpEmailAlerts.SuspendLayout()
        Me.tpAuditTrail.SuspendLayout()
        Me.pnlAudit.SuspendLayout()
        Me.PanelControl8.SuspendLayout()
        Me.pnlAuditNote.SuspendLayout()
        Me.PanelControl4.SuspendLayout()
        Me.grpServerEmail.SuspendLayout()
        Me.grpClientEmail.SuspendLayout()
        Me.tpEmailSetup.SuspendLayout()
        Me.tpADSetting.SuspendLayout()
        Me.tpGroups.SuspendLayout()
        Me.grpEnableAD.SuspendLayout()
        Me.grpADSetting.SuspendLayout()
        CType(Me.bmGuard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblServerName, Me.lblServer, Me.peInfo, Me.lblServerlable, Me.pbServerStart, Me.pbServerStop, Me.lblLoggedin, Me.lblusercount, Me.hlDetails, Me.hlnkLogOut})
        Me.GroupControl1.Location = New System.Drawing.Point(10, 8)
        Me.GroupControl1.Size = New System.Drawing.Size(658, 146)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Text = "Server"
        '
        'lblServerName
        '
        Me.lblServerName.Location = New System.Drawing.Point(10, 29)
        Me.lblServerName.Size = New System.Drawing.Size(110, 18)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Text = "Server:"
        Me.lblServerName.AutoSize = False
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(128, 29)
        Me.lblServer.Size = New System.Drawing.Size(40, 18)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Text = ""
        Me.lblServer.AutoSize = True
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'peInfo
        '
        Me.peInfo.Location = New System.Drawing.Point(176, 26)
        Me.peInfo.Size = New System.Drawing.Size(20, 20)
        Me.peInfo.Name = "peInfo"
        '
        'lblServerlable
        '
        Me.lblServerlable.Location = New System.Drawing.Point(10, 57)
        Me.lblServerlable.Size = New System.Drawing.Size(110, 18)
        Me.lblServerlable.Name = "lblServerlable"
        Me.lblServerlable.Text = "File server:"
        Me.lblServerlable.AutoSize = False
        '
        'pbServerStart
        '
        Me.pbServerStart.Location = New System.Drawing.Point(128, 54)
        Me.pbServerStart.Size = New System.Drawing.Size(24, 24)
        Me.pbServerStart.Name = "pbServerStart"
        '
        'pbServerStop
        '
        Me.pbServerStop.Location = New System.Drawing.Point(160, 54)
        Me.pbServerStop.Size = New System.Drawing.Size(24, 24)
        Me.pbServerStop.Name = "pbServerStop"
        '
        'lblLoggedin
        '
        Me.lblLoggedin.Location = New System.Drawing.Point(10, 89)
        Me.lblLoggedin.Size = New System.Drawing.Size(110, 18)
        Me.lblLoggedin.Name = "lblLoggedin"
        Me.lblLoggedin.Text = "Users logged in:"
        Me.lblLoggedin.AutoSize = False
        Me.lblLoggedin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblusercount
        '
        Me.lblusercount.Location = New System.Drawing.Point(128, 89)
        Me.lblusercount.Size = New System.Drawing.Size(40, 18)
        Me.lblusercount.Name = "lblusercount"
        Me.lblusercount.Text = "0"
        Me.lblusercount.AutoSize = False
        Me.lblusercount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'hlDetails
        '
        Me.hlDetails.Location = New System.Drawing.Point(176, 86)
        Me.hlDetails.Size = New System.Drawing.Size(100, 20)
        Me.hlDetails.Name = "hlDetails"
        Me.hlDetails.EditValue = "Details"
        '
        'hlnkLogOut
        '
        Me.hlnkLogOut.Location = New System.Drawing.Point(10, 114)
        Me.hlnkLogOut.Size = New System.Drawing.Size(100, 20)
        Me.hlnkLogOut.Name = "hlnkLogOut"
        Me.hlnkLogOut.EditValue = "Log out"
        '
        'GrpService
        '
        Me.GrpService.Controls.AddRange(New System.Windows.Forms.Control() {Me.gcServices, Me.btnStartAll, Me.btnStopAll, Me.btnRestartAll, Me.lblSqlinstallbyus})
        Me.GrpService.Location = New System.Drawing.Point(10, 162)
        Me.GrpService.Size = New System.Drawing.Size(658, 287)
        Me.GrpService.Name = "GrpService"
        Me.GrpService.Text = "Services"
        '
        'gcServices
        '
        Me.gcServices.Location = New System.Drawing.Point(10, 26)
        Me.gcServices.Size = New System.Drawing.Size(638, 190)
        Me.gcServices.Name = "gcServices"
        Me.gcServices.MainView = Me.gvServices
        Me.gcServices.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvServices})
        Me.gvServices.GridControl = Me.gcServices
        Me.gvServices.Name = "gvServices"
        Me.gvServices.OptionsView.ShowGroupPanel = False
        '
        'btnStartAll
        '
        Me.btnStartAll.Location = New System.Drawing.Point(10, 224)
        Me.btnStartAll.Size = New System.Drawing.Size(90, 25)
        Me.btnStartAll.Name = "btnStartAll"
        Me.btnStartAll.Text = "Start All"
        '
        'btnStopAll
        '
        Me.btnStopAll.Location = New System.Drawing.Point(108, 224)
        Me.btnStopAll.Size = New System.Drawing.Size(90, 25)
        Me.btnStopAll.Name = "btnStopAll"
        Me.btnStopAll.Text = "Stop All"
        '
        'btnRestartAll
        '
        Me.btnRestartAll.Location = New System.Drawing.Point(206, 224)
        Me.btnRestartAll.Size = New System.Drawing.Size(97, 25)
        Me.btnRestartAll.Name = "btnRestartAll"
        Me.btnRestartAll.Text = "Restart All"
        '
        'lblSqlinstallbyus
        '
        Me.lblSqlinstallbyus.Location = New System.Drawing.Point(10, 260)
        Me.lblSqlinstallbyus.Size = New System.Drawing.Size(367, 18)
        Me.lblSqlinstallbyus.Name = "lblSqlinstallbyus"
        Me.lblSqlinstallbyus.Text = "The SQL Server instance was installed by the setup."
        Me.lblSqlinstallbyus.AutoSize = False
        '
        'tpService
        '
        Me.tpService.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupControl1, Me.GrpService})
        Me.tpService.Name = "tpService"
        '
        'pnlDbNote
        '
        Me.pnlDbNote.Controls.Add(Me.lblP114)
        Me.pnlDbNote.Location = New System.Drawing.Point(10, 111)
        Me.pnlDbNote.Size = New System.Drawing.Size(638, 38)
        Me.pnlDbNote.Name = "pnlDbNote"
        Me.pnlDbNote.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblP114
        '
        Me.lblP114.Location = New System.Drawing.Point(10, 11)
        Me.lblP114.Size = New System.Drawing.Size(395, 18)
        Me.lblP114.Name = "lblP114"
        Me.lblP114.Text = "Changing the database connection restarts the services."
        Me.lblP114.AutoSize = False
        '
        'gcDatabase
        '
        Me.gcDatabase.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDataServer_summary, Me.lblDatabaseServer_summary, Me.lblDbInstance, Me.lbldbInstaceName, Me.lblDatabase, Me.lblDatabase_summary, Me.lblP11, Me.txtDatabase, Me.btnDatabse, Me.pnlDbNote})
        Me.gcDatabase.Location = New System.Drawing.Point(10, 8)
        Me.gcDatabase.Size = New System.Drawing.Size(658, 161)
        Me.gcDatabase.Name = "gcDatabase"
        Me.gcDatabase.Text = "Database"
        '
        'lblDataServer_summary
        '
        Me.lblDataServer_summary.Location = New System.Drawing.Point(10, 29)
        Me.lblDataServer_summary.Size = New System.Drawing.Size(130, 18)
        Me.lblDataServer_summary.Name = "lblDataServer_summary"
        Me.lblDataServer_summary.Text = "Database server:"
        Me.lblDataServer_summary.AutoSize = False
        '
        'lblDatabaseServer_summary
        '
        Me.lblDatabaseServer_summary.Location = New System.Drawing.Point(148, 29)
        Me.lblDatabaseServer_summary.Size = New System.Drawing.Size(180, 18)
        Me.lblDatabaseServer_summary.Name = "lblDatabaseServer_summary"
        Me.lblDatabaseServer_summary.Text = ""
        Me.lblDatabaseServer_summary.AutoSize = False
        '
        'lblDbInstance
        '
        Me.lblDbInstance.Location = New System.Drawing.Point(336, 29)
        Me.lblDbInstance.Size = New System.Drawing.Size(70, 18)
        Me.lblDbInstance.Name = "lblDbInstance"
        Me.lblDbInstance.Text = "Instance:"
        Me.lblDbInstance.AutoSize = False
        '
        'lbldbInstaceName
        '
        Me.lbldbInstaceName.Location = New System.Drawing.Point(414, 29)
        Me.lbldbInstaceName.Size = New System.Drawing.Size(180, 18)
        Me.lbldbInstaceName.Name = "lbldbInstaceName"
        Me.lbldbInstaceName.Text = ""
        Me.lbldbInstaceName.AutoSize = False
        '
        'lblDatabase
        '
        Me.lblDatabase.Location = New System.Drawing.Point(10, 55)
        Me.lblDatabase.Size = New System.Drawing.Size(130, 18)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Text = "Database:"
        Me.lblDatabase.AutoSize = False
        '
        'lblDatabase_summary
        '
        Me.lblDatabase_summary.Location = New System.Drawing.Point(148, 55)
        Me.lblDatabase_summary.Size = New System.Drawing.Size(250, 18)
        Me.lblDatabase_summary.Name = "lblDatabase_summary"
        Me.lblDatabase_summary.Text = ""
        Me.lblDatabase_summary.AutoSize = False
        '
        'lblP11
        '
        Me.lblP11.Location = New System.Drawing.Point(10, 81)
        Me.lblP11.Size = New System.Drawing.Size(130, 18)
        Me.lblP11.Name = "lblP11"
        Me.lblP11.Text = "Connection:"
        Me.lblP11.AutoSize = False
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(148, 78)
        Me.txtDatabase.Size = New System.Drawing.Size(300, 20)
        Me.txtDatabase.Name = "txtDatabase"
        '
        'btnDatabse
        '
        Me.btnDatabse.Location = New System.Drawing.Point(456, 78)
        Me.btnDatabse.Size = New System.Drawing.Size(90, 25)
        Me.btnDatabse.Name = "btnDatabse"
        Me.btnDatabse.Text = "Change..."
        '
        'pnlLocalDrive
        '
        Me.pnlLocalDrive.Controls.Add(Me.lblLocalDrive)
        Me.pnlLocalDrive.Location = New System.Drawing.Point(10, 113)
        Me.pnlLocalDrive.Size = New System.Drawing.Size(638, 38)
        Me.pnlLocalDrive.Name = "pnlLocalDrive"
        Me.pnlLocalDrive.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblLocalDrive
        '
        Me.lblLocalDrive.Location = New System.Drawing.Point(10, 11)
        Me.lblLocalDrive.Size = New System.Drawing.Size(360, 18)
        Me.lblLocalDrive.Name = "lblLocalDrive"
        Me.lblLocalDrive.Text = "The repository can only be moved to a local drive."
        Me.lblLocalDrive.AutoSize = False
        '
        'gcDocLoc
        '
        Me.gcDocLoc.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblP12, Me.LabelControl1, Me.txtRepository, Me.cmdRepLocation, Me.lblRP21, Me.txtDocsLocation1, Me.pnlLocalDrive})
        Me.gcDocLoc.Location = New System.Drawing.Point(10, 177)
        Me.gcDocLoc.Size = New System.Drawing.Size(658, 163)
        Me.gcDocLoc.Name = "gcDocLoc"
        Me.gcDocLoc.Text = "Document location"
        '
        'lblP12
        '
        Me.lblP12.Location = New System.Drawing.Point(10, 29)
        Me.lblP12.Size = New System.Drawing.Size(600, 18)
        Me.lblP12.Name = "lblP12"
        Me.lblP12.Text = ""
        Me.lblP12.AutoSize = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(10, 55)
        Me.LabelControl1.Size = New System.Drawing.Size(130, 18)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Text = "Repository:"
        Me.LabelControl1.AutoSize = False
        '
        'txtRepository
        '
        Me.txtRepository.Location = New System.Drawing.Point(148, 52)
        Me.txtRepository.Size = New System.Drawing.Size(300, 20)
        Me.txtRepository.Name = "txtRepository"
        '
        'cmdRepLocation
        '
        Me.cmdRepLocation.Location = New System.Drawing.Point(456, 52)
        Me.cmdRepLocation.Size = New System.Drawing.Size(90, 25)
        Me.cmdRepLocation.Name = "cmdRepLocation"
        Me.cmdRepLocation.Text = "Move..."
        '
        'lblRP21
        '
        Me.lblRP21.Location = New System.Drawing.Point(10, 88)
        Me.lblRP21.Size = New System.Drawing.Size(130, 18)
        Me.lblRP21.Name = "lblRP21"
        Me.lblRP21.Text = "New location:"
        Me.lblRP21.AutoSize = False
        '
        'txtDocsLocation1
        '
        Me.txtDocsLocation1.Location = New System.Drawing.Point(148, 85)
        Me.txtDocsLocation1.Size = New System.Drawing.Size(300, 20)
        Me.txtDocsLocation1.Name = "txtDocsLocation1"
        '
        'gcExport
        '
        Me.gcExport.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblArchive, Me.rbtnArchive, Me.chkExportXML, Me.cmdArchive})
        Me.gcExport.Location = New System.Drawing.Point(10, 348)
        Me.gcExport.Size = New System.Drawing.Size(658, 122)
        Me.gcExport.Name = "gcExport"
        Me.gcExport.Text = "Export"
        '
        'lblArchive
        '
        Me.lblArchive.Location = New System.Drawing.Point(10, 29)
        Me.lblArchive.Size = New System.Drawing.Size(241, 18)
        Me.lblArchive.Name = "lblArchive"
        Me.lblArchive.Text = "Export all documents to a folder."
        Me.lblArchive.AutoSize = False
        Me.lblArchive.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbtnArchive
        '
        Me.rbtnArchive.Location = New System.Drawing.Point(10, 52)
        Me.rbtnArchive.Size = New System.Drawing.Size(300, 25)
        Me.rbtnArchive.Name = "rbtnArchive"
        '
        'chkExportXML
        '
        Me.chkExportXML.Location = New System.Drawing.Point(318, 52)
        Me.chkExportXML.Size = New System.Drawing.Size(149, 20)
        Me.chkExportXML.Name = "chkExportXML"
        Me.chkExportXML.Properties.Caption = "Write profile XML"
        '
        'cmdArchive
        '
        Me.cmdArchive.Location = New System.Drawing.Point(10, 85)
        Me.cmdArchive.Size = New System.Drawing.Size(90, 25)
        Me.cmdArchive.Name = "cmdArchive"
        Me.cmdArchive.Text = "Export..."
        '
        'gbxOptimization
        '
        Me.gbxOptimization.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblOptimization, Me.cmbOptInterval, Me.cbxOptimize, Me.cmdOptimize, Me.lblOptimize})
        Me.gbxOptimization.Location = New System.Drawing.Point(10, 478)
        Me.gbxOptimization.Size = New System.Drawing.Size(658, 89)
        Me.gbxOptimization.Name = "gbxOptimization"
        Me.gbxOptimization.Text = "Database optimisation"
        '
        'lblOptimization
        '
        Me.lblOptimization.Location = New System.Drawing.Point(10, 29)
        Me.lblOptimization.Size = New System.Drawing.Size(130, 18)
        Me.lblOptimization.Name = "lblOptimization"
        Me.lblOptimization.Text = "Optimise every:"
        Me.lblOptimization.AutoSize = False
        Me.lblOptimization.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbOptInterval
        '
        Me.cmbOptInterval.Location = New System.Drawing.Point(148, 26)
        Me.cmbOptInterval.Size = New System.Drawing.Size(120, 20)
        Me.cmbOptInterval.Name = "cmbOptInterval"
        '
        'cbxOptimize
        '
        Me.cbxOptimize.Location = New System.Drawing.Point(276, 26)
        Me.cbxOptimize.Size = New System.Drawing.Size(72, 20)
        Me.cbxOptimize.Name = "cbxOptimize"
        Me.cbxOptimize.Properties.Caption = "Enable"
        '
        'cmdOptimize
        '
        Me.cmdOptimize.Location = New System.Drawing.Point(356, 26)
        Me.cmdOptimize.Size = New System.Drawing.Size(104, 25)
        Me.cmdOptimize.Name = "cmdOptimize"
        Me.cmdOptimize.Text = "Optimise now"
        '
        'lblOptimize
        '
        Me.lblOptimize.Location = New System.Drawing.Point(10, 62)
        Me.lblOptimize.Size = New System.Drawing.Size(262, 18)
        Me.lblOptimize.Name = "lblOptimize"
        Me.lblOptimize.Text = "Optimisation runs in the background."
        Me.lblOptimize.AutoSize = False
        Me.lblOptimize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpRepository
        '
        Me.tpRepository.Controls.AddRange(New System.Windows.Forms.Control() {Me.gcDatabase, Me.gcDocLoc, Me.gcExport, Me.gbxOptimization})
        Me.tpRepository.Name = "tpRepository"
        '
        'grpManualBackup
        '
        Me.grpManualBackup.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelControl2, Me.txtBackupLoc, Me.btnBrowLoc, Me.btnBackup, Me.lblBrstatus})
        Me.grpManualBackup.Location = New System.Drawing.Point(10, 8)
        Me.grpManualBackup.Size = New System.Drawing.Size(638, 96)
        Me.grpManualBackup.Name = "grpManualBackup"
        Me.grpManualBackup.Text = "Manual backup"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(10, 29)
        Me.LabelControl2.Size = New System.Drawing.Size(130, 18)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Text = "Backup location:"
        Me.LabelControl2.AutoSize = False
        '
        'txtBackupLoc
        '
        Me.txtBackupLoc.Location = New System.Drawing.Point(148, 26)
        Me.txtBackupLoc.Size = New System.Drawing.Size(300, 20)
        Me.txtBackupLoc.Name = "txtBackupLoc"
        '
        'btnBrowLoc
        '
        Me.btnBrowLoc.Location = New System.Drawing.Point(456, 26)
        Me.btnBrowLoc.Size = New System.Drawing.Size(90, 25)
        Me.btnBrowLoc.Name = "btnBrowLoc"
        Me.btnBrowLoc.Text = "Browse..."
        '
        'btnBackup
        '
        Me.btnBackup.Location = New System.Drawing.Point(10, 59)
        Me.btnBackup.Size = New System.Drawing.Size(97, 25)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Text = "Back up now"
        '
        'lblBrstatus
        '
        Me.lblBrstatus.Location = New System.Drawing.Point(115, 62)
        Me.lblBrstatus.Size = New System.Drawing.Size(400, 18)
        Me.lblBrstatus.Name = "lblBrstatus"
        Me.lblBrstatus.Text = ""
        Me.lblBrstatus.AutoSize = False
        '
        'grpSechBackup
        '
        Me.grpSechBackup.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelControl3, Me.txtBackupSchLoc, Me.btnBrowSche, Me.lblFullbackup, Me.btnFullbackup, Me.btnCancelMain, Me.lblMainBackup, Me.lblIncbackup, Me.brnIncBackup, Me.btnIncreCancel, Me.lblIncrBackup, Me.lblSetKeep, Me.spnBackupSet, Me.lblInfinite, Me.lblOldBackup, Me.hypLnkBackupWarning})
        Me.grpSechBackup.Location = New System.Drawing.Point(10, 112)
        Me.grpSechBackup.Size = New System.Drawing.Size(638, 211)
        Me.grpSechBackup.Name = "grpSechBackup"
        Me.grpSechBackup.Text = "Scheduled backup"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(10, 29)
        Me.LabelControl3.Size = New System.Drawing.Size(130, 18)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Text = "Backup location:"
        Me.LabelControl3.AutoSize = False
        '
        'txtBackupSchLoc
        '
        Me.txtBackupSchLoc.Location = New System.Drawing.Point(148, 26)
        Me.txtBackupSchLoc.Size = New System.Drawing.Size(300, 20)
        Me.txtBackupSchLoc.Name = "txtBackupSchLoc"
        '
        'btnBrowSche
        '
        Me.btnBrowSche.Location = New System.Drawing.Point(456, 26)
        Me.btnBrowSche.Size = New System.Drawing.Size(90, 25)
        Me.btnBrowSche.Name = "btnBrowSche"
        Me.btnBrowSche.Text = "Browse..."
        '
        'lblFullbackup
        '
        Me.lblFullbackup.Location = New System.Drawing.Point(10, 62)
        Me.lblFullbackup.Size = New System.Drawing.Size(130, 18)
        Me.lblFullbackup.Name = "lblFullbackup"
        Me.lblFullbackup.Text = "Full backup:"
        Me.lblFullbackup.AutoSize = False
        '
        'btnFullbackup
        '
        Me.btnFullbackup.Location = New System.Drawing.Point(148, 59)
        Me.btnFullbackup.Size = New System.Drawing.Size(120, 25)
        Me.btnFullbackup.Name = "btnFullbackup"
        Me.btnFullbackup.Text = "Schedule..."
        '
        'btnCancelMain
        '
        Me.btnCancelMain.Location = New System.Drawing.Point(148, 59)
        Me.btnCancelMain.Size = New System.Drawing.Size(120, 25)
        Me.btnCancelMain.Name = "btnCancelMain"
        Me.btnCancelMain.Text = "Cancel schedule"
        '
        'lblMainBackup
        '
        Me.lblMainBackup.Location = New System.Drawing.Point(276, 62)
        Me.lblMainBackup.Size = New System.Drawing.Size(300, 18)
        Me.lblMainBackup.Name = "lblMainBackup"
        Me.lblMainBackup.Text = ""
        Me.lblMainBackup.AutoSize = False
        '
        'lblIncbackup
        '
        Me.lblIncbackup.Location = New System.Drawing.Point(10, 95)
        Me.lblIncbackup.Size = New System.Drawing.Size(130, 18)
        Me.lblIncbackup.Name = "lblIncbackup"
        Me.lblIncbackup.Text = "Incremental backup:"
        Me.lblIncbackup.AutoSize = False
        '
        'brnIncBackup
        '
        Me.brnIncBackup.Location = New System.Drawing.Point(148, 92)
        Me.brnIncBackup.Size = New System.Drawing.Size(120, 25)
        Me.brnIncBackup.Name = "brnIncBackup"
        Me.brnIncBackup.Text = "Schedule..."
        '
        'btnIncreCancel
        '
        Me.btnIncreCancel.Location = New System.Drawing.Point(148, 92)
        Me.btnIncreCancel.Size = New System.Drawing.Size(120, 25)
        Me.btnIncreCancel.Name = "btnIncreCancel"
        Me.btnIncreCancel.Text = "Cancel schedule"
        '
        'lblIncrBackup
        '
        Me.lblIncrBackup.Location = New System.Drawing.Point(276, 95)
        Me.lblIncrBackup.Size = New System.Drawing.Size(300, 18)
        Me.lblIncrBackup.Name = "lblIncrBackup"
        Me.lblIncrBackup.Text = ""
        Me.lblIncrBackup.AutoSize = False
        '
        'lblSetKeep
        '
        Me.lblSetKeep.Location = New System.Drawing.Point(10, 128)
        Me.lblSetKeep.Size = New System.Drawing.Size(130, 18)
        Me.lblSetKeep.Name = "lblSetKeep"
        Me.lblSetKeep.Text = "Backup sets to keep:"
        Me.lblSetKeep.AutoSize = False
        '
        'spnBackupSet
        '
        Me.spnBackupSet.Location = New System.Drawing.Point(148, 125)
        Me.spnBackupSet.Size = New System.Drawing.Size(80, 20)
        Me.spnBackupSet.Name = "spnBackupSet"
        '
        'lblInfinite
        '
        Me.lblInfinite.Location = New System.Drawing.Point(236, 128)
        Me.lblInfinite.Size = New System.Drawing.Size(108, 18)
        Me.lblInfinite.Name = "lblInfinite"
        Me.lblInfinite.Text = "(0 = keep all)"
        Me.lblInfinite.AutoSize = False
        '
        'lblOldBackup
        '
        Me.lblOldBackup.Location = New System.Drawing.Point(10, 156)
        Me.lblOldBackup.Size = New System.Drawing.Size(346, 18)
        Me.lblOldBackup.Name = "lblOldBackup"
        Me.lblOldBackup.Text = "Older backup sets are deleted after each backup."
        Me.lblOldBackup.AutoSize = False
        '
        'hypLnkBackupWarning
        '
        Me.hypLnkBackupWarning.Location = New System.Drawing.Point(10, 179)
        Me.hypLnkBackupWarning.Size = New System.Drawing.Size(200, 20)
        Me.hypLnkBackupWarning.Name = "hypLnkBackupWarning"
        Me.hypLnkBackupWarning.EditValue = "Backup warning"
        '
        'pnlOwn
        '
        Me.pnlOwn.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpManualBackup, Me.grpSechBackup})
        Me.pnlOwn.Location = New System.Drawing.Point(10, 8)
        Me.pnlOwn.Size = New System.Drawing.Size(658, 335)
        Me.pnlOwn.Name = "pnlOwn"
        Me.pnlOwn.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'pnlUser
        '
        Me.pnlUser.Controls.Add(Me.lblMsg)
        Me.pnlUser.Location = New System.Drawing.Point(10, 8)
        Me.pnlUser.Size = New System.Drawing.Size(658, 38)
        Me.pnlUser.Name = "pnlUser"
        Me.pnlUser.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(10, 11)
        Me.lblMsg.Size = New System.Drawing.Size(423, 18)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Text = "Backups of this database are managed on its own SQL Server."
        Me.lblMsg.AutoSize = False
        '
        'PanelControl13
        '
        Me.PanelControl13.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelControl25, Me.TextEdit3, Me.SimpleButton11, Me.SimpleButton12})
        Me.PanelControl13.Location = New System.Drawing.Point(10, 8)
        Me.PanelControl13.Size = New System.Drawing.Size(314, 45)
        Me.PanelControl13.Name = "PanelControl13"
        Me.PanelControl13.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'LabelControl25
        '
        Me.LabelControl25.Location = New System.Drawing.Point(10, 11)
        Me.LabelControl25.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl25.Name = "LabelControl25"
        Me.LabelControl25.AutoSize = False
        '
        'TextEdit3
        '
        Me.TextEdit3.Location = New System.Drawing.Point(58, 8)
        Me.TextEdit3.Size = New System.Drawing.Size(150, 20)
        Me.TextEdit3.Name = "TextEdit3"
        '
        'SimpleButton11
        '
        Me.SimpleButton11.Location = New System.Drawing.Point(216, 8)
        Me.SimpleButton11.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton11.Name = "SimpleButton11"
        '
        'SimpleButton12
        '
        Me.SimpleButton12.Location = New System.Drawing.Point(314, 8)
        Me.SimpleButton12.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton12.Name = "SimpleButton12"
        '
        'PanelControl14
        '
        Me.PanelControl14.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelControl26, Me.LabelControl27, Me.TextEdit4, Me.SimpleButton13, Me.SimpleButton14, Me.SimpleButton15, Me.SimpleButton16, Me.SimpleButton17, Me.LabelControl28, Me.LabelControl29, Me.LabelControl30, Me.LabelControl31})
        Me.PanelControl14.Location = New System.Drawing.Point(332, 8)
        Me.PanelControl14.Size = New System.Drawing.Size(314, 99)
        Me.PanelControl14.Name = "PanelControl14"
        Me.PanelControl14.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'LabelControl26
        '
        Me.LabelControl26.Location = New System.Drawing.Point(10, 11)
        Me.LabelControl26.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl26.Name = "LabelControl26"
        Me.LabelControl26.AutoSize = False
        '
        'LabelControl27
        '
        Me.LabelControl27.Location = New System.Drawing.Point(58, 11)
        Me.LabelControl27.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl27.Name = "LabelControl27"
        Me.LabelControl27.AutoSize = False
        '
        'TextEdit4
        '
        Me.TextEdit4.Location = New System.Drawing.Point(106, 8)
        Me.TextEdit4.Size = New System.Drawing.Size(150, 20)
        Me.TextEdit4.Name = "TextEdit4"
        '
        'SimpleButton13
        '
        Me.SimpleButton13.Location = New System.Drawing.Point(10, 36)
        Me.SimpleButton13.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton13.Name = "SimpleButton13"
        '
        'SimpleButton14
        '
        Me.SimpleButton14.Location = New System.Drawing.Point(108, 36)
        Me.SimpleButton14.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton14.Name = "SimpleButton14"
        '
        'SimpleButton15
        '
        Me.SimpleButton15.Location = New System.Drawing.Point(206, 36)
        Me.SimpleButton15.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton15.Name = "SimpleButton15"
        '
        'SimpleButton16
        '
        Me.SimpleButton16.Location = New System.Drawing.Point(304, 36)
        Me.SimpleButton16.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton16.Name = "SimpleButton16"
        '
        'SimpleButton17
        '
        Me.SimpleButton17.Location = New System.Drawing.Point(402, 36)
        Me.SimpleButton17.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton17.Name = "SimpleButton17"
        '
        'LabelControl28
        '
        Me.LabelControl28.Location = New System.Drawing.Point(10, 72)
        Me.LabelControl28.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl28.Name = "LabelControl28"
        Me.LabelControl28.AutoSize = False
        '
        'LabelControl29
        '
        Me.LabelControl29.Location = New System.Drawing.Point(58, 72)
        Me.LabelControl29.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl29.Name = "LabelControl29"
        Me.LabelControl29.AutoSize = False
        '
        'LabelControl30
        '
        Me.LabelControl30.Location = New System.Drawing.Point(106, 72)
        Me.LabelControl30.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl30.Name = "LabelControl30"
        Me.LabelControl30.AutoSize = False
        '
        'LabelControl31
        '
        Me.LabelControl31.Location = New System.Drawing.Point(154, 72)
        Me.LabelControl31.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl31.Name = "LabelControl31"
        Me.LabelControl31.AutoSize = False
        '
        'PanelControl11
        '
        Me.PanelControl11.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelControl13, Me.PanelControl14})
        Me.PanelControl11.Location = New System.Drawing.Point(10, 351)
        Me.PanelControl11.Size = New System.Drawing.Size(658, 119)
        Me.PanelControl11.Name = "PanelControl11"
        Me.PanelControl11.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl11.Visible = False
        '
        'tpBackupRestore
        '
        Me.tpBackupRestore.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlOwn, Me.pnlUser, Me.PanelControl11})
        Me.tpBackupRestore.Name = "tpBackupRestore"
        '
        'pnlP21
        '
        Me.pnlP21.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblOCRMode, Me.rgOCRProcess, Me.lblP23, Me.teTo, Me.lblP24, Me.teFrom, Me.LabelControl24, Me.spCPU})
        Me.pnlP21.Location = New System.Drawing.Point(10, 67)
        Me.pnlP21.Size = New System.Drawing.Size(638, 151)
        Me.pnlP21.Name = "pnlP21"
        Me.pnlP21.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblOCRMode
        '
        Me.lblOCRMode.Location = New System.Drawing.Point(10, 11)
        Me.lblOCRMode.Size = New System.Drawing.Size(100, 18)
        Me.lblOCRMode.Name = "lblOCRMode"
        Me.lblOCRMode.Text = "Run mode:"
        Me.lblOCRMode.AutoSize = False
        '
        'rgOCRProcess
        '
        Me.rgOCRProcess.Location = New System.Drawing.Point(118, 8)
        Me.rgOCRProcess.Size = New System.Drawing.Size(300, 75)
        Me.rgOCRProcess.Name = "rgOCRProcess"
        '
        'lblP23
        '
        Me.lblP23.Location = New System.Drawing.Point(10, 94)
        Me.lblP23.Size = New System.Drawing.Size(100, 18)
        Me.lblP23.Name = "lblP23"
        Me.lblP23.Text = "From:"
        Me.lblP23.AutoSize = False
        '
        'teTo
        '
        Me.teTo.Location = New System.Drawing.Point(118, 91)
        Me.teTo.Size = New System.Drawing.Size(90, 20)
        Me.teTo.Name = "teTo"
        '
        'lblP24
        '
        Me.lblP24.Location = New System.Drawing.Point(216, 94)
        Me.lblP24.Size = New System.Drawing.Size(40, 18)
        Me.lblP24.Name = "lblP24"
        Me.lblP24.Text = "To:"
        Me.lblP24.AutoSize = False
        '
        'teFrom
        '
        Me.teFrom.Location = New System.Drawing.Point(264, 91)
        Me.teFrom.Size = New System.Drawing.Size(90, 20)
        Me.teFrom.Name = "teFrom"
        '
        'LabelControl24
        '
        Me.LabelControl24.Location = New System.Drawing.Point(10, 122)
        Me.LabelControl24.Size = New System.Drawing.Size(100, 18)
        Me.LabelControl24.Name = "LabelControl24"
        Me.LabelControl24.Text = "CPU limit (%):"
        Me.LabelControl24.AutoSize = False
        '
        'spCPU
        '
        Me.spCPU.Location = New System.Drawing.Point(118, 119)
        Me.spCPU.Size = New System.Drawing.Size(90, 20)
        Me.spCPU.Name = "spCPU"
        '
        'pnlOCR1
        '
        Me.pnlOCR1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblP21, Me.OCRStatus, Me.lblP22, Me.rgOCRService, Me.pnlP21, Me.ceOCRPDF, Me.ceOCRVer, Me.Note})
        Me.pnlOCR1.Location = New System.Drawing.Point(10, 8)
        Me.pnlOCR1.Size = New System.Drawing.Size(658, 312)
        Me.pnlOCR1.Name = "pnlOCR1"
        Me.pnlOCR1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblP21
        '
        Me.lblP21.Location = New System.Drawing.Point(10, 11)
        Me.lblP21.Size = New System.Drawing.Size(100, 18)
        Me.lblP21.Name = "lblP21"
        Me.lblP21.Text = "OCR status:"
        Me.lblP21.AutoSize = False
        '
        'OCRStatus
        '
        Me.OCRStatus.Location = New System.Drawing.Point(118, 11)
        Me.OCRStatus.Size = New System.Drawing.Size(300, 18)
        Me.OCRStatus.Name = "OCRStatus"
        Me.OCRStatus.Text = ""
        Me.OCRStatus.AutoSize = False
        '
        'lblP22
        '
        Me.lblP22.Location = New System.Drawing.Point(10, 37)
        Me.lblP22.Size = New System.Drawing.Size(100, 18)
        Me.lblP22.Name = "lblP22"
        Me.lblP22.Text = "OCR service:"
        Me.lblP22.AutoSize = False
        '
        'rgOCRService
        '
        Me.rgOCRService.Location = New System.Drawing.Point(118, 34)
        Me.rgOCRService.Size = New System.Drawing.Size(300, 25)
        Me.rgOCRService.Name = "rgOCRService"
        '
        'ceOCRPDF
        '
        Me.ceOCRPDF.Location = New System.Drawing.Point(10, 226)
        Me.ceOCRPDF.Size = New System.Drawing.Size(184, 20)
        Me.ceOCRPDF.Name = "ceOCRPDF"
        Me.ceOCRPDF.Properties.Caption = "OCR imported PDF files"
        '
        'ceOCRVer
        '
        Me.ceOCRVer.Location = New System.Drawing.Point(10, 254)
        Me.ceOCRVer.Size = New System.Drawing.Size(226, 20)
        Me.ceOCRVer.Name = "ceOCRVer"
        Me.ceOCRVer.Properties.Caption = "Delete OCR verification data"
        '
        'Note
        '
        Me.Note.Location = New System.Drawing.Point(10, 285)
        Me.Note.Size = New System.Drawing.Size(381, 18)
        Me.Note.Name = "Note"
        Me.Note.Text = "OCR settings apply to the OCR service on this server."
        Me.Note.AutoSize = False
        '
        'gcSummary
        '
        Me.gcSummary.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblP41, Me.lblFileOCRed, Me.hleFileOCRed, Me.lblP42, Me.lblNotmarkedOCR, Me.hleNotmarkedOCR, Me.lblP43, Me.lblFailedOCR, Me.hleFailedOCR, Me.lblP44, Me.lblPendingOCR, Me.hlePendingOCR, Me.lblP45, Me.lblTextBasedPDF, Me.hleTextBase})
        Me.gcSummary.Location = New System.Drawing.Point(10, 328)
        Me.gcSummary.Size = New System.Drawing.Size(658, 170)
        Me.gcSummary.Name = "gcSummary"
        Me.gcSummary.Text = "OCR summary"
        '
        'lblP41
        '
        Me.lblP41.Location = New System.Drawing.Point(10, 29)
        Me.lblP41.Size = New System.Drawing.Size(160, 18)
        Me.lblP41.Name = "lblP41"
        Me.lblP41.Text = "Files OCRed:"
        Me.lblP41.AutoSize = False
        '
        'lblFileOCRed
        '
        Me.lblFileOCRed.Location = New System.Drawing.Point(178, 29)
        Me.lblFileOCRed.Size = New System.Drawing.Size(60, 18)
        Me.lblFileOCRed.Name = "lblFileOCRed"
        Me.lblFileOCRed.Text = "0"
        Me.lblFileOCRed.AutoSize = False
        '
        'hleFileOCRed
        '
        Me.hleFileOCRed.Location = New System.Drawing.Point(246, 26)
        Me.hleFileOCRed.Size = New System.Drawing.Size(80, 20)
        Me.hleFileOCRed.Name = "hleFileOCRed"
        Me.hleFileOCRed.EditValue = "View"
        '
        'lblP42
        '
        Me.lblP42.Location = New System.Drawing.Point(10, 57)
        Me.lblP42.Size = New System.Drawing.Size(160, 18)
        Me.lblP42.Name = "lblP42"
        Me.lblP42.Text = "Not marked for OCR:"
        Me.lblP42.AutoSize = False
        '
        'lblNotmarkedOCR
        '
        Me.lblNotmarkedOCR.Location = New System.Drawing.Point(178, 57)
        Me.lblNotmarkedOCR.Size = New System.Drawing.Size(60, 18)
        Me.lblNotmarkedOCR.Name = "lblNotmarkedOCR"
        Me.lblNotmarkedOCR.Text = "0"
        Me.lblNotmarkedOCR.AutoSize = False
        '
        'hleNotmarkedOCR
        '
        Me.hleNotmarkedOCR.Location = New System.Drawing.Point(246, 54)
        Me.hleNotmarkedOCR.Size = New System.Drawing.Size(80, 20)
        Me.hleNotmarkedOCR.Name = "hleNotmarkedOCR"
        Me.hleNotmarkedOCR.EditValue = "View"
        '
        'lblP43
        '
        Me.lblP43.Location = New System.Drawing.Point(10, 85)
        Me.lblP43.Size = New System.Drawing.Size(160, 18)
        Me.lblP43.Name = "lblP43"
        Me.lblP43.Text = "Failed OCR:"
        Me.lblP43.AutoSize = False
        '
        'lblFailedOCR
        '
        Me.lblFailedOCR.Location = New System.Drawing.Point(178, 85)
        Me.lblFailedOCR.Size = New System.Drawing.Size(60, 18)
        Me.lblFailedOCR.Name = "lblFailedOCR"
        Me.lblFailedOCR.Text = "0"
        Me.lblFailedOCR.AutoSize = False
        '
        'hleFailedOCR
        '
        Me.hleFailedOCR.Location = New System.Drawing.Point(246, 82)
        Me.hleFailedOCR.Size = New System.Drawing.Size(80, 20)
        Me.hleFailedOCR.Name = "hleFailedOCR"
        Me.hleFailedOCR.EditValue = "View"
        '
        'lblP44
        '
        Me.lblP44.Location = New System.Drawing.Point(10, 113)
        Me.lblP44.Size = New System.Drawing.Size(160, 18)
        Me.lblP44.Name = "lblP44"
        Me.lblP44.Text = "Pending OCR:"
        Me.lblP44.AutoSize = False
        '
        'lblPendingOCR
        '
        Me.lblPendingOCR.Location = New System.Drawing.Point(178, 113)
        Me.lblPendingOCR.Size = New System.Drawing.Size(60, 18)
        Me.lblPendingOCR.Name = "lblPendingOCR"
        Me.lblPendingOCR.Text = "0"
        Me.lblPendingOCR.AutoSize = False
        '
        'hlePendingOCR
        '
        Me.hlePendingOCR.Location = New System.Drawing.Point(246, 110)
        Me.hlePendingOCR.Size = New System.Drawing.Size(80, 20)
        Me.hlePendingOCR.Name = "hlePendingOCR"
        Me.hlePendingOCR.EditValue = "View"
        '
        'lblP45
        '
        Me.lblP45.Location = New System.Drawing.Point(10, 141)
        Me.lblP45.Size = New System.Drawing.Size(160, 18)
        Me.lblP45.Name = "lblP45"
        Me.lblP45.Text = "Text-based PDF:"
        Me.lblP45.AutoSize = False
        '
        'lblTextBasedPDF
        '
        Me.lblTextBasedPDF.Location = New System.Drawing.Point(178, 141)
        Me.lblTextBasedPDF.Size = New System.Drawing.Size(60, 18)
        Me.lblTextBasedPDF.Name = "lblTextBasedPDF"
        Me.lblTextBasedPDF.Text = "0"
        Me.lblTextBasedPDF.AutoSize = False
        '
        'hleTextBase
        '
        Me.hleTextBase.Location = New System.Drawing.Point(246, 138)
        Me.hleTextBase.Size = New System.Drawing.Size(80, 20)
        Me.hleTextBase.Name = "hleTextBase"
        Me.hleTextBase.EditValue = "View"
        '
        'tpOCR
        '
        Me.tpOCR.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlOCR1, Me.gcSummary, Me.PanelControl2, Me.PanelControl3})
        Me.tpOCR.Name = "tpOCR"
        '
        'PanelControl2
        '
        Me.PanelControl2.Location = New System.Drawing.Point(10, 506)
        Me.PanelControl2.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl2.Visible = False
        '
        'PanelControl3
        '
        Me.PanelControl3.Location = New System.Drawing.Point(118, 506)
        Me.PanelControl3.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl3.Visible = False
        '
        'tpUsers
        '
        Me.tpUsers.Controls.Add(Me.tcUsers)
        Me.tpUsers.Name = "tpUsers"
        '
        'tcUsers
        '
        Me.tcUsers.Location = New System.Drawing.Point(10, 8)
        Me.tcUsers.Size = New System.Drawing.Size(658, 400)
        Me.tcUsers.Name = "tcUsers"
        '
        'tpGroups
        '
        Me.tpGroups.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdGroup, Me.cmdAddGroup, Me.cmdEditGroup, Me.cmdDeleteGroup})
        Me.tpGroups.Name = "tpGroups"
        '
        'gdGroup
        '
        Me.gdGroup.Location = New System.Drawing.Point(10, 8)
        Me.gdGroup.Size = New System.Drawing.Size(658, 330)
        Me.gdGroup.Name = "gdGroup"
        Me.gdGroup.MainView = Me.gvGroup
        Me.gdGroup.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvGroup})
        Me.gvGroup.GridControl = Me.gdGroup
        Me.gvGroup.Name = "gvGroup"
        Me.gvGroup.OptionsView.ShowGroupPanel = False
        '
        'cmdAddGroup
        '
        Me.cmdAddGroup.Location = New System.Drawing.Point(10, 346)
        Me.cmdAddGroup.Size = New System.Drawing.Size(90, 25)
        Me.cmdAddGroup.Name = "cmdAddGroup"
        Me.cmdAddGroup.Text = "Add..."
        '
        'cmdEditGroup
        '
        Me.cmdEditGroup.Location = New System.Drawing.Point(108, 346)
        Me.cmdEditGroup.Size = New System.Drawing.Size(90, 25)
        Me.cmdEditGroup.Name = "cmdEditGroup"
        Me.cmdEditGroup.Text = "Edit..."
        '
        'cmdDeleteGroup
        '
        Me.cmdDeleteGroup.Location = New System.Drawing.Point(206, 346)
        Me.cmdDeleteGroup.Size = New System.Drawing.Size(90, 25)
        Me.cmdDeleteGroup.Name = "cmdDeleteGroup"
        Me.cmdDeleteGroup.Text = "Delete"
        '
        'grpEnableAD
        '
        Me.grpEnableAD.Controls.Add(Me.chkEnableAD)
        Me.grpEnableAD.Location = New System.Drawing.Point(10, 8)
        Me.grpEnableAD.Size = New System.Drawing.Size(638, 58)
        Me.grpEnableAD.Name = "grpEnableAD"
        Me.grpEnableAD.Text = "Active Directory"
        '
        'chkEnableAD
        '
        Me.chkEnableAD.Location = New System.Drawing.Point(10, 26)
        Me.chkEnableAD.Size = New System.Drawing.Size(300, 20)
        Me.chkEnableAD.Name = "chkEnableAD"
        Me.chkEnableAD.Properties.Caption = "Enable Active Directory sign-in"
        '
        'grpADSetting
        '
        Me.grpADSetting.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblADDomain, Me.lblADDomaintxt, Me.lblADServerName, Me.lblADServertxt, Me.lblADPort, Me.lblADPorttxt, Me.lblADUser, Me.lblADUsertxt, Me.lblADPwd, Me.lblADpwdtxt, Me.cmdEditADSetting, Me.btnADSetting})
        Me.grpADSetting.Location = New System.Drawing.Point(10, 74)
        Me.grpADSetting.Size = New System.Drawing.Size(638, 193)
        Me.grpADSetting.Name = "grpADSetting"
        Me.grpADSetting.Text = "Active Directory settings"
        '
        'lblADDomain
        '
        Me.lblADDomain.Location = New System.Drawing.Point(10, 29)
        Me.lblADDomain.Size = New System.Drawing.Size(100, 18)
        Me.lblADDomain.Name = "lblADDomain"
        Me.lblADDomain.Text = "Domain:"
        Me.lblADDomain.AutoSize = False
        '
        'lblADDomaintxt
        '
        Me.lblADDomaintxt.Location = New System.Drawing.Point(118, 29)
        Me.lblADDomaintxt.Size = New System.Drawing.Size(300, 18)
        Me.lblADDomaintxt.Name = "lblADDomaintxt"
        Me.lblADDomaintxt.Text = ""
        Me.lblADDomaintxt.AutoSize = False
        '
        'lblADServerName
        '
        Me.lblADServerName.Location = New System.Drawing.Point(10, 55)
        Me.lblADServerName.Size = New System.Drawing.Size(100, 18)
        Me.lblADServerName.Name = "lblADServerName"
        Me.lblADServerName.Text = "Server:"
        Me.lblADServerName.AutoSize = False
        '
        'lblADServertxt
        '
        Me.lblADServertxt.Location = New System.Drawing.Point(118, 55)
        Me.lblADServertxt.Size = New System.Drawing.Size(300, 18)
        Me.lblADServertxt.Name = "lblADServertxt"
        Me.lblADServertxt.Text = ""
        Me.lblADServertxt.AutoSize = False
        '
        'lblADPort
        '
        Me.lblADPort.Location = New System.Drawing.Point(10, 81)
        Me.lblADPort.Size = New System.Drawing.Size(100, 18)
        Me.lblADPort.Name = "lblADPort"
        Me.lblADPort.Text = "Port:"
        Me.lblADPort.AutoSize = False
        '
        'lblADPorttxt
        '
        Me.lblADPorttxt.Location = New System.Drawing.Point(118, 81)
        Me.lblADPorttxt.Size = New System.Drawing.Size(300, 18)
        Me.lblADPorttxt.Name = "lblADPorttxt"
        Me.lblADPorttxt.Text = ""
        Me.lblADPorttxt.AutoSize = False
        '
        'lblADUser
        '
        Me.lblADUser.Location = New System.Drawing.Point(10, 107)
        Me.lblADUser.Size = New System.Drawing.Size(100, 18)
        Me.lblADUser.Name = "lblADUser"
        Me.lblADUser.Text = "User:"
        Me.lblADUser.AutoSize = False
        '
        'lblADUsertxt
        '
        Me.lblADUsertxt.Location = New System.Drawing.Point(118, 107)
        Me.lblADUsertxt.Size = New System.Drawing.Size(300, 18)
        Me.lblADUsertxt.Name = "lblADUsertxt"
        Me.lblADUsertxt.Text = ""
        Me.lblADUsertxt.AutoSize = False
        '
        'lblADPwd
        '
        Me.lblADPwd.Location = New System.Drawing.Point(10, 133)
        Me.lblADPwd.Size = New System.Drawing.Size(100, 18)
        Me.lblADPwd.Name = "lblADPwd"
        Me.lblADPwd.Text = "Password:"
        Me.lblADPwd.AutoSize = False
        '
        'lblADpwdtxt
        '
        Me.lblADpwdtxt.Location = New System.Drawing.Point(118, 133)
        Me.lblADpwdtxt.Size = New System.Drawing.Size(300, 18)
        Me.lblADpwdtxt.Name = "lblADpwdtxt"
        Me.lblADpwdtxt.Text = ""
        Me.lblADpwdtxt.AutoSize = False
        '
        'cmdEditADSetting
        '
        Me.cmdEditADSetting.Location = New System.Drawing.Point(10, 156)
        Me.cmdEditADSetting.Size = New System.Drawing.Size(90, 25)
        Me.cmdEditADSetting.Name = "cmdEditADSetting"
        Me.cmdEditADSetting.Text = "Edit..."
        '
        'btnADSetting
        '
        Me.btnADSetting.Location = New System.Drawing.Point(108, 156)
        Me.btnADSetting.Size = New System.Drawing.Size(97, 25)
        Me.btnADSetting.Name = "btnADSetting"
        Me.btnADSetting.Text = "Settings..."
        '
        'pnlADSetting
        '
        Me.pnlADSetting.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpEnableAD, Me.grpADSetting})
        Me.pnlADSetting.Location = New System.Drawing.Point(10, 8)
        Me.pnlADSetting.Size = New System.Drawing.Size(658, 279)
        Me.pnlADSetting.Name = "pnlADSetting"
        Me.pnlADSetting.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'tpADSetting
        '
        Me.tpADSetting.Controls.Add(Me.pnlADSetting)
        Me.tpADSetting.Name = "tpADSetting"
        '
        'tpProfile
        '
        Me.tpProfile.Controls.Add(Me.tcProfileProperty)
        Me.tpProfile.Name = "tpProfile"
        '
        'tcProfileProperty
        '
        Me.tcProfileProperty.Location = New System.Drawing.Point(10, 8)
        Me.tcProfileProperty.Size = New System.Drawing.Size(658, 430)
        Me.tcProfileProperty.Name = "tcProfileProperty"
        '
        'gpUser
        '
        Me.gpUser.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdUserList, Me.btnDelete})
        Me.gpUser.Location = New System.Drawing.Point(10, 8)
        Me.gpUser.Size = New System.Drawing.Size(658, 401)
        Me.gpUser.Name = "gpUser"
        Me.gpUser.Text = "Connected users"
        '
        'gdUserList
        '
        Me.gdUserList.Location = New System.Drawing.Point(10, 26)
        Me.gdUserList.Size = New System.Drawing.Size(638, 330)
        Me.gdUserList.Name = "gdUserList"
        Me.gdUserList.MainView = Me.gvUserList
        Me.gdUserList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvUserList})
        Me.gvUserList.GridControl = Me.gdUserList
        Me.gvUserList.Name = "gvUserList"
        Me.gvUserList.OptionsView.ShowGroupPanel = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(10, 364)
        Me.btnDelete.Size = New System.Drawing.Size(90, 25)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Text = "Disconnect"
        '
        'tpClient
        '
        Me.tpClient.Controls.Add(Me.gpUser)
        Me.tpClient.Name = "tpClient"
        '
        'pnlright
        '
        Me.pnlright.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdNewWatchFolder, Me.cmdEditWatchFolder, Me.cmdDelWatchFolder})
        Me.pnlright.Location = New System.Drawing.Point(10, 346)
        Me.pnlright.Size = New System.Drawing.Size(658, 45)
        Me.pnlright.Name = "pnlright"
        Me.pnlright.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'cmdNewWatchFolder
        '
        Me.cmdNewWatchFolder.Location = New System.Drawing.Point(10, 8)
        Me.cmdNewWatchFolder.Size = New System.Drawing.Size(90, 25)
        Me.cmdNewWatchFolder.Name = "cmdNewWatchFolder"
        Me.cmdNewWatchFolder.Text = "New..."
        '
        'cmdEditWatchFolder
        '
        Me.cmdEditWatchFolder.Location = New System.Drawing.Point(108, 8)
        Me.cmdEditWatchFolder.Size = New System.Drawing.Size(90, 25)
        Me.cmdEditWatchFolder.Name = "cmdEditWatchFolder"
        Me.cmdEditWatchFolder.Text = "Edit..."
        '
        'cmdDelWatchFolder
        '
        Me.cmdDelWatchFolder.Location = New System.Drawing.Point(206, 8)
        Me.cmdDelWatchFolder.Size = New System.Drawing.Size(90, 25)
        Me.cmdDelWatchFolder.Name = "cmdDelWatchFolder"
        Me.cmdDelWatchFolder.Text = "Delete"
        '
        'tpWatchFolder
        '
        Me.tpWatchFolder.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdSWF, Me.pnlright})
        Me.tpWatchFolder.Name = "tpWatchFolder"
        '
        'gdSWF
        '
        Me.gdSWF.Location = New System.Drawing.Point(10, 8)
        Me.gdSWF.Size = New System.Drawing.Size(658, 330)
        Me.gdSWF.Name = "gdSWF"
        Me.gdSWF.MainView = Me.gvSWF
        Me.gdSWF.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvSWF})
        Me.gvSWF.GridControl = Me.gdSWF
        Me.gvSWF.Name = "gvSWF"
        Me.gvSWF.OptionsView.ShowGroupPanel = False
        '
        'grpRestore
        '
        Me.grpRestore.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRestoreLocation, Me.txtRestoreLocation, Me.btnBrowseLocation, Me.lblRestoreFullBackup, Me.cmbFullRestoreFile, Me.lblRestoreIncrBackup, Me.cmbIncRestoreFile, Me.btnRestore, Me.lblRbstatus})
        Me.grpRestore.Location = New System.Drawing.Point(10, 8)
        Me.grpRestore.Size = New System.Drawing.Size(638, 152)
        Me.grpRestore.Name = "grpRestore"
        Me.grpRestore.Text = "Restore"
        '
        'lblRestoreLocation
        '
        Me.lblRestoreLocation.Location = New System.Drawing.Point(10, 29)
        Me.lblRestoreLocation.Size = New System.Drawing.Size(130, 18)
        Me.lblRestoreLocation.Name = "lblRestoreLocation"
        Me.lblRestoreLocation.Text = "Backup location:"
        Me.lblRestoreLocation.AutoSize = False
        '
        'txtRestoreLocation
        '
        Me.txtRestoreLocation.Location = New System.Drawing.Point(148, 26)
        Me.txtRestoreLocation.Size = New System.Drawing.Size(300, 20)
        Me.txtRestoreLocation.Name = "txtRestoreLocation"
        '
        'btnBrowseLocation
        '
        Me.btnBrowseLocation.Location = New System.Drawing.Point(456, 26)
        Me.btnBrowseLocation.Size = New System.Drawing.Size(90, 25)
        Me.btnBrowseLocation.Name = "btnBrowseLocation"
        Me.btnBrowseLocation.Text = "Browse..."
        '
        'lblRestoreFullBackup
        '
        Me.lblRestoreFullBackup.Location = New System.Drawing.Point(10, 62)
        Me.lblRestoreFullBackup.Size = New System.Drawing.Size(130, 18)
        Me.lblRestoreFullBackup.Name = "lblRestoreFullBackup"
        Me.lblRestoreFullBackup.Text = "Full backup:"
        Me.lblRestoreFullBackup.AutoSize = False
        '
        'cmbFullRestoreFile
        '
        Me.cmbFullRestoreFile.Location = New System.Drawing.Point(148, 59)
        Me.cmbFullRestoreFile.Size = New System.Drawing.Size(300, 20)
        Me.cmbFullRestoreFile.Name = "cmbFullRestoreFile"
        '
        'lblRestoreIncrBackup
        '
        Me.lblRestoreIncrBackup.Location = New System.Drawing.Point(10, 90)
        Me.lblRestoreIncrBackup.Size = New System.Drawing.Size(130, 18)
        Me.lblRestoreIncrBackup.Name = "lblRestoreIncrBackup"
        Me.lblRestoreIncrBackup.Text = "Incremental backup:"
        Me.lblRestoreIncrBackup.AutoSize = False
        '
        'cmbIncRestoreFile
        '
        Me.cmbIncRestoreFile.Location = New System.Drawing.Point(148, 87)
        Me.cmbIncRestoreFile.Size = New System.Drawing.Size(300, 20)
        Me.cmbIncRestoreFile.Name = "cmbIncRestoreFile"
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(10, 115)
        Me.btnRestore.Size = New System.Drawing.Size(90, 25)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Text = "Restore"
        '
        'lblRbstatus
        '
        Me.lblRbstatus.Location = New System.Drawing.Point(108, 118)
        Me.lblRbstatus.Size = New System.Drawing.Size(400, 18)
        Me.lblRbstatus.Name = "lblRbstatus"
        Me.lblRbstatus.Text = ""
        Me.lblRbstatus.AutoSize = False
        '
        'pnlRestoreMesssage
        '
        Me.pnlRestoreMesssage.Controls.Add(Me.lblRestore)
        Me.pnlRestoreMesssage.Location = New System.Drawing.Point(10, 8)
        Me.pnlRestoreMesssage.Size = New System.Drawing.Size(638, 38)
        Me.pnlRestoreMesssage.Name = "pnlRestoreMesssage"
        Me.pnlRestoreMesssage.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblRestore
        '
        Me.lblRestore.Location = New System.Drawing.Point(10, 11)
        Me.lblRestore.Size = New System.Drawing.Size(318, 18)
        Me.lblRestore.Name = "lblRestore"
        Me.lblRestore.Text = "Restore this database on its own SQL Server."
        Me.lblRestore.AutoSize = False
        '
        'pnlRestoremain
        '
        Me.pnlRestoremain.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpRestore, Me.pnlRestoreMesssage})
        Me.pnlRestoremain.Location = New System.Drawing.Point(10, 8)
        Me.pnlRestoremain.Size = New System.Drawing.Size(658, 172)
        Me.pnlRestoremain.Name = "pnlRestoremain"
        Me.pnlRestoremain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'tpRestore
        '
        Me.tpRestore.Controls.Add(Me.pnlRestoremain)
        Me.tpRestore.Name = "tpRestore"
        '
        'pnlAudit
        '
        Me.pnlAudit.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.dtpTrailFrom, Me.Label4, Me.dtpTrailto, Me.Label5, Me.chkUser, Me.LabelControl5, Me.chkAudit, Me.Label6, Me.txtDocsLocation, Me.btnAuditBrowse, Me.Label7, Me.btnAuditQuery})
        Me.pnlAudit.Location = New System.Drawing.Point(10, 8)
        Me.pnlAudit.Size = New System.Drawing.Size(638, 180)
        Me.pnlAudit.Name = "pnlAudit"
        Me.pnlAudit.Text = "Audit trail"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 29)
        Me.Label3.Size = New System.Drawing.Size(80, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "From:"
        Me.Label3.AutoSize = False
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpTrailFrom
        '
        Me.dtpTrailFrom.Location = New System.Drawing.Point(98, 26)
        Me.dtpTrailFrom.Size = New System.Drawing.Size(130, 20)
        Me.dtpTrailFrom.Name = "dtpTrailFrom"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(236, 29)
        Me.Label4.Size = New System.Drawing.Size(40, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "To:"
        Me.Label4.AutoSize = False
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpTrailto
        '
        Me.dtpTrailto.Location = New System.Drawing.Point(284, 26)
        Me.dtpTrailto.Size = New System.Drawing.Size(130, 20)
        Me.dtpTrailto.Name = "dtpTrailto"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 57)
        Me.Label5.Size = New System.Drawing.Size(80, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Users:"
        Me.Label5.AutoSize = False
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUser
        '
        Me.chkUser.Location = New System.Drawing.Point(98, 54)
        Me.chkUser.Size = New System.Drawing.Size(300, 20)
        Me.chkUser.Name = "chkUser"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(10, 85)
        Me.LabelControl5.Size = New System.Drawing.Size(80, 18)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Text = "Events:"
        Me.LabelControl5.AutoSize = False
        '
        'chkAudit
        '
        Me.chkAudit.Location = New System.Drawing.Point(98, 82)
        Me.chkAudit.Size = New System.Drawing.Size(300, 20)
        Me.chkAudit.Name = "chkAudit"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 113)
        Me.Label6.Size = New System.Drawing.Size(80, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Folder:"
        Me.Label6.AutoSize = False
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDocsLocation
        '
        Me.txtDocsLocation.Location = New System.Drawing.Point(98, 110)
        Me.txtDocsLocation.Size = New System.Drawing.Size(300, 20)
        Me.txtDocsLocation.Name = "txtDocsLocation"
        '
        'btnAuditBrowse
        '
        Me.btnAuditBrowse.Location = New System.Drawing.Point(406, 110)
        Me.btnAuditBrowse.Size = New System.Drawing.Size(90, 25)
        Me.btnAuditBrowse.Name = "btnAuditBrowse"
        Me.btnAuditBrowse.Text = "Browse..."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(504, 113)
        Me.Label7.Size = New System.Drawing.Size(157, 18)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "(empty = all folders)"
        Me.Label7.AutoSize = False
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAuditQuery
        '
        Me.btnAuditQuery.Location = New System.Drawing.Point(10, 143)
        Me.btnAuditQuery.Size = New System.Drawing.Size(90, 25)
        Me.btnAuditQuery.Name = "btnAuditQuery"
        Me.btnAuditQuery.Text = "Query"
        '
        'btnAuditPurge
        '
        Me.btnAuditPurge = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAuditPurge.Location = New System.Drawing.Point(108, 143)
        Me.btnAuditPurge.Size = New System.Drawing.Size(90, 25)
        Me.btnAuditPurge.Name = "btnAuditPurge"
        Me.btnAuditPurge.Text = "Purge..."
        Me.pnlAudit.Controls.Add(Me.btnAuditPurge)
        '
        'pnlAuditNote
        '
        Me.pnlAuditNote.Controls.Add(Me.lblATNote)
        Me.pnlAuditNote.Location = New System.Drawing.Point(10, 196)
        Me.pnlAuditNote.Size = New System.Drawing.Size(638, 38)
        Me.pnlAuditNote.Name = "pnlAuditNote"
        Me.pnlAuditNote.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblATNote
        '
        Me.lblATNote.Location = New System.Drawing.Point(10, 11)
        Me.lblATNote.Size = New System.Drawing.Size(600, 18)
        Me.lblATNote.Name = "lblATNote"
        Me.lblATNote.Text = ""
        Me.lblATNote.AutoSize = False
        '
        'pnlAuditmain
        '
        Me.pnlAuditmain.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlAudit, Me.pnlAuditNote, Me.PanelControl8})
        Me.pnlAuditmain.Location = New System.Drawing.Point(10, 8)
        Me.pnlAuditmain.Size = New System.Drawing.Size(658, 274)
        Me.pnlAuditmain.Name = "pnlAuditmain"
        Me.pnlAuditmain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'PanelControl8
        '
        Me.PanelControl8.Location = New System.Drawing.Point(10, 242)
        Me.PanelControl8.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl8.Name = "PanelControl8"
        Me.PanelControl8.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl8.Visible = False
        '
        'tpAuditTrail
        '
        Me.tpAuditTrail.Controls.Add(Me.pnlAuditmain)
        Me.tpAuditTrail.Name = "tpAuditTrail"
        '
        'PanelControl4
        '
        Me.PanelControl4.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkEnableEmailAlerts, Me.LabelControl6, Me.txtEmailCheckFreq, Me.LabelControl19})
        Me.PanelControl4.Location = New System.Drawing.Point(10, 8)
        Me.PanelControl4.Size = New System.Drawing.Size(658, 66)
        Me.PanelControl4.Name = "PanelControl4"
        Me.PanelControl4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'chkEnableEmailAlerts
        '
        Me.chkEnableEmailAlerts.Location = New System.Drawing.Point(10, 8)
        Me.chkEnableEmailAlerts.Size = New System.Drawing.Size(200, 20)
        Me.chkEnableEmailAlerts.Name = "chkEnableEmailAlerts"
        Me.chkEnableEmailAlerts.Properties.Caption = "Enable e-mail alerts"
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(218, 11)
        Me.LabelControl6.Size = New System.Drawing.Size(164, 18)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Text = "Check every (minutes):"
        Me.LabelControl6.AutoSize = False
        '
        'txtEmailCheckFreq
        '
        Me.txtEmailCheckFreq.Location = New System.Drawing.Point(390, 8)
        Me.txtEmailCheckFreq.Size = New System.Drawing.Size(60, 20)
        Me.txtEmailCheckFreq.Name = "txtEmailCheckFreq"
        '
        'LabelControl19
        '
        Me.LabelControl19.Location = New System.Drawing.Point(10, 39)
        Me.LabelControl19.Size = New System.Drawing.Size(269, 18)
        Me.LabelControl19.Name = "LabelControl19"
        Me.LabelControl19.Text = "Alerts are sent by the alert service."
        Me.LabelControl19.AutoSize = False
        '
        'grpServerEmail
        '
        Me.grpServerEmail.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelControl12, Me.txtTO, Me.chkAlertServiceDown, Me.chkAlertSchdBkp, Me.chkAlertSchdBkpFailure, Me.chkAlertExport, Me.txtExpDocCount, Me.btnApplyEmailAlert})
        Me.grpServerEmail.Location = New System.Drawing.Point(10, 82)
        Me.grpServerEmail.Size = New System.Drawing.Size(658, 203)
        Me.grpServerEmail.Name = "grpServerEmail"
        Me.grpServerEmail.Text = "Server alerts"
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(10, 29)
        Me.LabelControl12.Size = New System.Drawing.Size(80, 18)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Text = "Send to:"
        Me.LabelControl12.AutoSize = False
        '
        'txtTO
        '
        Me.txtTO.Location = New System.Drawing.Point(98, 26)
        Me.txtTO.Size = New System.Drawing.Size(400, 20)
        Me.txtTO.Name = "txtTO"
        '
        'chkAlertServiceDown
        '
        Me.chkAlertServiceDown.Location = New System.Drawing.Point(10, 54)
        Me.chkAlertServiceDown.Size = New System.Drawing.Size(300, 20)
        Me.chkAlertServiceDown.Name = "chkAlertServiceDown"
        Me.chkAlertServiceDown.Properties.Caption = "A service stops"
        '
        'chkAlertSchdBkp
        '
        Me.chkAlertSchdBkp.Location = New System.Drawing.Point(10, 82)
        Me.chkAlertSchdBkp.Size = New System.Drawing.Size(300, 20)
        Me.chkAlertSchdBkp.Name = "chkAlertSchdBkp"
        Me.chkAlertSchdBkp.Properties.Caption = "A scheduled backup completes"
        '
        'chkAlertSchdBkpFailure
        '
        Me.chkAlertSchdBkpFailure.Location = New System.Drawing.Point(10, 110)
        Me.chkAlertSchdBkpFailure.Size = New System.Drawing.Size(300, 20)
        Me.chkAlertSchdBkpFailure.Name = "chkAlertSchdBkpFailure"
        Me.chkAlertSchdBkpFailure.Properties.Caption = "A scheduled backup fails"
        '
        'chkAlertExport
        '
        Me.chkAlertExport.Location = New System.Drawing.Point(10, 138)
        Me.chkAlertExport.Size = New System.Drawing.Size(250, 20)
        Me.chkAlertExport.Name = "chkAlertExport"
        Me.chkAlertExport.Properties.Caption = "Documents exported, more than:"
        '
        'txtExpDocCount
        '
        Me.txtExpDocCount.Location = New System.Drawing.Point(268, 138)
        Me.txtExpDocCount.Size = New System.Drawing.Size(60, 20)
        Me.txtExpDocCount.Name = "txtExpDocCount"
        '
        'btnApplyEmailAlert
        '
        Me.btnApplyEmailAlert.Location = New System.Drawing.Point(10, 166)
        Me.btnApplyEmailAlert.Size = New System.Drawing.Size(90, 25)
        Me.btnApplyEmailAlert.Name = "btnApplyEmailAlert"
        Me.btnApplyEmailAlert.Text = "Apply"
        '
        'grpClientEmail
        '
        Me.grpClientEmail.Controls.Add(Me.chkClientSideAlert)
        Me.grpClientEmail.Location = New System.Drawing.Point(10, 293)
        Me.grpClientEmail.Size = New System.Drawing.Size(658, 58)
        Me.grpClientEmail.Name = "grpClientEmail"
        Me.grpClientEmail.Text = "Client alerts"
        '
        'chkClientSideAlert
        '
        Me.chkClientSideAlert.Location = New System.Drawing.Point(10, 26)
        Me.chkClientSideAlert.Size = New System.Drawing.Size(300, 20)
        Me.chkClientSideAlert.Name = "chkClientSideAlert"
        Me.chkClientSideAlert.Properties.Caption = "Enable client-side alerts"
        '
        'grpbroadcast
        '
        Me.grpbroadcast.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblBroadcast, Me.btnBroadcast})
        Me.grpbroadcast.Location = New System.Drawing.Point(10, 359)
        Me.grpbroadcast.Size = New System.Drawing.Size(658, 63)
        Me.grpbroadcast.Name = "grpbroadcast"
        Me.grpbroadcast.Text = "Broadcast"
        '
        'lblBroadcast
        '
        Me.lblBroadcast.Location = New System.Drawing.Point(10, 29)
        Me.lblBroadcast.Size = New System.Drawing.Size(206, 18)
        Me.lblBroadcast.Name = "lblBroadcast"
        Me.lblBroadcast.Text = "Send an e-mail to all users."
        Me.lblBroadcast.AutoSize = False
        '
        'btnBroadcast
        '
        Me.btnBroadcast.Location = New System.Drawing.Point(224, 26)
        Me.btnBroadcast.Size = New System.Drawing.Size(104, 25)
        Me.btnBroadcast.Name = "btnBroadcast"
        Me.btnBroadcast.Text = "Broadcast..."
        '
        'tpEmailAlerts
        '
        Me.tpEmailAlerts.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelControl4, Me.grpServerEmail, Me.grpClientEmail, Me.grpbroadcast})
        Me.tpEmailAlerts.Name = "tpEmailAlerts"
        '
        'PanelControl10
        '
        Me.PanelControl10.Controls.AddRange(New System.Windows.Forms.Control() {Me.blbEmailsetup, Me.lblSenderName, Me.txtSenderName, Me.lblsenderEmail, Me.txtSender, Me.LabelControl18, Me.txtSMTPName, Me.lblEmailPort, Me.txtPortNo, Me.LabelControl17, Me.txtSMTPUserName, Me.LabelControl16, Me.txtSMTPPwd, Me.chkEnabledSSL, Me.btnSaveSMTP, Me.btnTest, Me.LabelControl14})
        Me.PanelControl10.Location = New System.Drawing.Point(10, 8)
        Me.PanelControl10.Size = New System.Drawing.Size(658, 293)
        Me.PanelControl10.Name = "PanelControl10"
        Me.PanelControl10.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'blbEmailsetup
        '
        Me.blbEmailsetup.Location = New System.Drawing.Point(10, 11)
        Me.blbEmailsetup.Size = New System.Drawing.Size(101, 18)
        Me.blbEmailsetup.Name = "blbEmailsetup"
        Me.blbEmailsetup.Text = "SMTP settings"
        Me.blbEmailsetup.AutoSize = False
        '
        'lblSenderName
        '
        Me.lblSenderName.Location = New System.Drawing.Point(10, 37)
        Me.lblSenderName.Size = New System.Drawing.Size(110, 18)
        Me.lblSenderName.Name = "lblSenderName"
        Me.lblSenderName.Text = "Sender name:"
        Me.lblSenderName.AutoSize = False
        '
        'txtSenderName
        '
        Me.txtSenderName.Location = New System.Drawing.Point(128, 34)
        Me.txtSenderName.Size = New System.Drawing.Size(300, 20)
        Me.txtSenderName.Name = "txtSenderName"
        '
        'lblsenderEmail
        '
        Me.lblsenderEmail.Location = New System.Drawing.Point(10, 65)
        Me.lblsenderEmail.Size = New System.Drawing.Size(110, 18)
        Me.lblsenderEmail.Name = "lblsenderEmail"
        Me.lblsenderEmail.Text = "Sender e-mail:"
        Me.lblsenderEmail.AutoSize = False
        '
        'txtSender
        '
        Me.txtSender.Location = New System.Drawing.Point(128, 62)
        Me.txtSender.Size = New System.Drawing.Size(300, 20)
        Me.txtSender.Name = "txtSender"
        '
        'LabelControl18
        '
        Me.LabelControl18.Location = New System.Drawing.Point(10, 93)
        Me.LabelControl18.Size = New System.Drawing.Size(110, 18)
        Me.LabelControl18.Name = "LabelControl18"
        Me.LabelControl18.Text = "SMTP server:"
        Me.LabelControl18.AutoSize = False
        '
        'txtSMTPName
        '
        Me.txtSMTPName.Location = New System.Drawing.Point(128, 90)
        Me.txtSMTPName.Size = New System.Drawing.Size(300, 20)
        Me.txtSMTPName.Name = "txtSMTPName"
        '
        'lblEmailPort
        '
        Me.lblEmailPort.Location = New System.Drawing.Point(10, 121)
        Me.lblEmailPort.Size = New System.Drawing.Size(110, 18)
        Me.lblEmailPort.Name = "lblEmailPort"
        Me.lblEmailPort.Text = "Port:"
        Me.lblEmailPort.AutoSize = False
        '
        'txtPortNo
        '
        Me.txtPortNo.Location = New System.Drawing.Point(128, 118)
        Me.txtPortNo.Size = New System.Drawing.Size(80, 20)
        Me.txtPortNo.Name = "txtPortNo"
        '
        'LabelControl17
        '
        Me.LabelControl17.Location = New System.Drawing.Point(10, 149)
        Me.LabelControl17.Size = New System.Drawing.Size(110, 18)
        Me.LabelControl17.Name = "LabelControl17"
        Me.LabelControl17.Text = "User name:"
        Me.LabelControl17.AutoSize = False
        '
        'txtSMTPUserName
        '
        Me.txtSMTPUserName.Location = New System.Drawing.Point(128, 146)
        Me.txtSMTPUserName.Size = New System.Drawing.Size(300, 20)
        Me.txtSMTPUserName.Name = "txtSMTPUserName"
        '
        'LabelControl16
        '
        Me.LabelControl16.Location = New System.Drawing.Point(10, 177)
        Me.LabelControl16.Size = New System.Drawing.Size(110, 18)
        Me.LabelControl16.Name = "LabelControl16"
        Me.LabelControl16.Text = "Password:"
        Me.LabelControl16.AutoSize = False
        '
        'txtSMTPPwd
        '
        Me.txtSMTPPwd.Location = New System.Drawing.Point(128, 174)
        Me.txtSMTPPwd.Size = New System.Drawing.Size(300, 20)
        Me.txtSMTPPwd.Name = "txtSMTPPwd"
        '
        'chkEnabledSSL
        '
        Me.chkEnabledSSL.Location = New System.Drawing.Point(10, 202)
        Me.chkEnabledSSL.Size = New System.Drawing.Size(79, 20)
        Me.chkEnabledSSL.Name = "chkEnabledSSL"
        Me.chkEnabledSSL.Properties.Caption = "Use SSL"
        '
        'btnSaveSMTP
        '
        Me.btnSaveSMTP.Location = New System.Drawing.Point(10, 230)
        Me.btnSaveSMTP.Size = New System.Drawing.Size(90, 25)
        Me.btnSaveSMTP.Name = "btnSaveSMTP"
        Me.btnSaveSMTP.Text = "Edit"
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(108, 230)
        Me.btnTest.Size = New System.Drawing.Size(120, 25)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Text = "Send test mail..."
        '
        'LabelControl14
        '
        Me.LabelControl14.Location = New System.Drawing.Point(10, 266)
        Me.LabelControl14.Size = New System.Drawing.Size(199, 18)
        Me.LabelControl14.Name = "LabelControl14"
        Me.LabelControl14.Text = "Used for all e-mail alerts."
        Me.LabelControl14.AutoSize = False
        '
        'tpEmailSetup
        '
        Me.tpEmailSetup.Controls.Add(Me.PanelControl10)
        Me.tpEmailSetup.Name = "tpEmailSetup"
        '
        'grpIndexingOption
        '
        Me.grpIndexingOption.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFSService, Me.lblStatusFS, Me.lblFTEnable, Me.lblEnableDisable, Me.cmdEnableDisable, Me.lblRebuild, Me.cmdRebuild, Me.lnkIndexingTrouble})
        Me.grpIndexingOption.Location = New System.Drawing.Point(10, 8)
        Me.grpIndexingOption.Size = New System.Drawing.Size(658, 150)
        Me.grpIndexingOption.Name = "grpIndexingOption"
        Me.grpIndexingOption.Text = "Indexing"
        '
        'lblFSService
        '
        Me.lblFSService.Location = New System.Drawing.Point(10, 29)
        Me.lblFSService.Size = New System.Drawing.Size(130, 18)
        Me.lblFSService.Name = "lblFSService"
        Me.lblFSService.Text = "Full-text service:"
        Me.lblFSService.AutoSize = False
        Me.lblFSService.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStatusFS
        '
        Me.lblStatusFS.Location = New System.Drawing.Point(148, 29)
        Me.lblStatusFS.Size = New System.Drawing.Size(200, 18)
        Me.lblStatusFS.Name = "lblStatusFS"
        Me.lblStatusFS.Text = ""
        Me.lblStatusFS.AutoSize = False
        Me.lblStatusFS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFTEnable
        '
        Me.lblFTEnable.Location = New System.Drawing.Point(10, 55)
        Me.lblFTEnable.Size = New System.Drawing.Size(130, 18)
        Me.lblFTEnable.Name = "lblFTEnable"
        Me.lblFTEnable.Text = "Change tracking:"
        Me.lblFTEnable.AutoSize = False
        Me.lblFTEnable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEnableDisable
        '
        Me.lblEnableDisable.Location = New System.Drawing.Point(148, 55)
        Me.lblEnableDisable.Size = New System.Drawing.Size(200, 18)
        Me.lblEnableDisable.Name = "lblEnableDisable"
        Me.lblEnableDisable.Text = ""
        Me.lblEnableDisable.AutoSize = False
        Me.lblEnableDisable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdEnableDisable
        '
        Me.cmdEnableDisable.Location = New System.Drawing.Point(356, 52)
        Me.cmdEnableDisable.Size = New System.Drawing.Size(110, 25)
        Me.cmdEnableDisable.Name = "cmdEnableDisable"
        Me.cmdEnableDisable.Text = "Enable/Disable"
        '
        'lblRebuild
        '
        Me.lblRebuild.Location = New System.Drawing.Point(10, 88)
        Me.lblRebuild.Size = New System.Drawing.Size(340, 18)
        Me.lblRebuild.Name = "lblRebuild"
        Me.lblRebuild.Text = "Rebuild the full-text catalog."
        Me.lblRebuild.AutoSize = False
        Me.lblRebuild.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdRebuild
        '
        Me.cmdRebuild.Location = New System.Drawing.Point(358, 85)
        Me.cmdRebuild.Size = New System.Drawing.Size(110, 25)
        Me.cmdRebuild.Name = "cmdRebuild"
        Me.cmdRebuild.Text = "Rebuild"
        '
        'lnkIndexingTrouble
        '
        Me.lnkIndexingTrouble.Location = New System.Drawing.Point(10, 118)
        Me.lnkIndexingTrouble.Size = New System.Drawing.Size(200, 20)
        Me.lnkIndexingTrouble.Name = "lnkIndexingTrouble"
        Me.lnkIndexingTrouble.EditValue = "Indexing troubleshooting"
        '
        'grpDocumentType
        '
        Me.grpDocumentType.Controls.Add(Me.gdDocType)
        Me.grpDocumentType.Location = New System.Drawing.Point(10, 166)
        Me.grpDocumentType.Size = New System.Drawing.Size(658, 198)
        Me.grpDocumentType.Name = "grpDocumentType"
        Me.grpDocumentType.Text = "Document types"
        '
        'gdDocType
        '
        Me.gdDocType.Location = New System.Drawing.Point(10, 26)
        Me.gdDocType.Size = New System.Drawing.Size(638, 160)
        Me.gdDocType.Name = "gdDocType"
        Me.gdDocType.MainView = Me.gvDocType
        Me.gdDocType.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvDocType})
        Me.gvDocType.GridControl = Me.gdDocType
        Me.gvDocType.Name = "gvDocType"
        Me.gvDocType.OptionsView.ShowGroupPanel = False
        '
        'grpFullTextHelp
        '
        Me.grpFullTextHelp.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblInstalliFilter, Me.lblSteps, Me.cmdReload, Me.lblReload, Me.Label9})
        Me.grpFullTextHelp.Location = New System.Drawing.Point(10, 372)
        Me.grpFullTextHelp.Size = New System.Drawing.Size(658, 115)
        Me.grpFullTextHelp.Name = "grpFullTextHelp"
        Me.grpFullTextHelp.Text = "Document filters"
        '
        'lblInstalliFilter
        '
        Me.lblInstalliFilter.Location = New System.Drawing.Point(10, 29)
        Me.lblInstalliFilter.Size = New System.Drawing.Size(346, 18)
        Me.lblInstalliFilter.Name = "lblInstalliFilter"
        Me.lblInstalliFilter.Text = "Install an iFilter to index more document types,"
        Me.lblInstalliFilter.AutoSize = False
        Me.lblInstalliFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSteps
        '
        Me.lblSteps.Location = New System.Drawing.Point(10, 55)
        Me.lblSteps.Size = New System.Drawing.Size(340, 18)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.Text = "then reload the filters."
        Me.lblSteps.AutoSize = False
        Me.lblSteps.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdReload
        '
        Me.cmdReload.Location = New System.Drawing.Point(358, 52)
        Me.cmdReload.Size = New System.Drawing.Size(110, 25)
        Me.cmdReload.Name = "cmdReload"
        Me.cmdReload.Text = "Reload"
        '
        'lblReload
        '
        Me.lblReload.Location = New System.Drawing.Point(10, 88)
        Me.lblReload.Size = New System.Drawing.Size(206, 18)
        Me.lblReload.Name = "lblReload"
        Me.lblReload.Text = "Reload the document filters."
        Me.lblReload.AutoSize = False
        Me.lblReload.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(224, 88)
        Me.Label9.Size = New System.Drawing.Size(40, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = ""
        Me.Label9.AutoSize = False
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpFulltextSearch
        '
        Me.tpFulltextSearch.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpIndexingOption, Me.grpDocumentType, Me.grpFullTextHelp})
        Me.tpFulltextSearch.Name = "tpFulltextSearch"
        '
        'grpRetention
        '
        Me.grpRetention.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRetention, Me.cmdRetentionOpen})
        Me.grpRetention.Location = New System.Drawing.Point(10, 8)
        Me.grpRetention.Size = New System.Drawing.Size(658, 63)
        Me.grpRetention.Name = "grpRetention"
        Me.grpRetention.Text = "Records retention"
        '
        'lblRetention
        '
        Me.lblRetention.Location = New System.Drawing.Point(10, 29)
        Me.lblRetention.Size = New System.Drawing.Size(248, 18)
        Me.lblRetention.Name = "lblRetention"
        Me.lblRetention.Text = "Open the records-retention module."
        Me.lblRetention.AutoSize = False
        Me.lblRetention.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdRetentionOpen
        '
        Me.cmdRetentionOpen.Location = New System.Drawing.Point(266, 26)
        Me.cmdRetentionOpen.Size = New System.Drawing.Size(90, 25)
        Me.cmdRetentionOpen.Name = "cmdRetentionOpen"
        Me.cmdRetentionOpen.Text = "Open..."
        '
        'tpRetention
        '
        Me.tpRetention.Controls.Add(Me.grpRetention)
        Me.tpRetention.Name = "tpRetention"
        '
        'grpMnualExport
        '
        Me.grpMnualExport.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblExpLocation, Me.txtExportLocation, Me.cmdExportLocation, Me.chkExport, Me.cmdExport})
        Me.grpMnualExport.Location = New System.Drawing.Point(10, 34)
        Me.grpMnualExport.Size = New System.Drawing.Size(638, 124)
        Me.grpMnualExport.Name = "grpMnualExport"
        Me.grpMnualExport.Text = "Manual export"
        '
        'lblExpLocation
        '
        Me.lblExpLocation.Location = New System.Drawing.Point(10, 29)
        Me.lblExpLocation.Size = New System.Drawing.Size(80, 18)
        Me.lblExpLocation.Name = "lblExpLocation"
        Me.lblExpLocation.Text = "Location:"
        Me.lblExpLocation.AutoSize = False
        '
        'txtExportLocation
        '
        Me.txtExportLocation.Location = New System.Drawing.Point(98, 26)
        Me.txtExportLocation.Size = New System.Drawing.Size(300, 20)
        Me.txtExportLocation.Name = "txtExportLocation"
        '
        'cmdExportLocation
        '
        Me.cmdExportLocation.Location = New System.Drawing.Point(406, 26)
        Me.cmdExportLocation.Size = New System.Drawing.Size(90, 25)
        Me.cmdExportLocation.Name = "cmdExportLocation"
        Me.cmdExportLocation.Text = "Browse..."
        '
        'chkExport
        '
        Me.chkExport.Location = New System.Drawing.Point(10, 59)
        Me.chkExport.Size = New System.Drawing.Size(149, 20)
        Me.chkExport.Name = "chkExport"
        Me.chkExport.Properties.Caption = "Write profile XML"
        '
        'cmdExport
        '
        Me.cmdExport.Location = New System.Drawing.Point(10, 87)
        Me.cmdExport.Size = New System.Drawing.Size(90, 25)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Text = "Export"
        '
        'pnlExportNote
        '
        Me.pnlExportNote.Controls.Add(Me.lblExpNote)
        Me.pnlExportNote.Location = New System.Drawing.Point(10, 118)
        Me.pnlExportNote.Size = New System.Drawing.Size(618, 38)
        Me.pnlExportNote.Name = "pnlExportNote"
        Me.pnlExportNote.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblExpNote
        '
        Me.lblExpNote.Location = New System.Drawing.Point(10, 11)
        Me.lblExpNote.Size = New System.Drawing.Size(465, 18)
        Me.lblExpNote.Name = "lblExpNote"
        Me.lblExpNote.Text = "The scheduled export runs under the account given when it is set."
        Me.lblExpNote.AutoSize = False
        '
        'grpScheExport
        '
        Me.grpScheExport.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblScheExpLocation, Me.txtScheExport, Me.cmdScheExpLocation, Me.lblExportSchedule, Me.lblScheExports, Me.cmdSetExpSchedule, Me.cmdDeleteExpSchedule, Me.pnlExportNote})
        Me.grpScheExport.Location = New System.Drawing.Point(10, 166)
        Me.grpScheExport.Size = New System.Drawing.Size(638, 168)
        Me.grpScheExport.Name = "grpScheExport"
        Me.grpScheExport.Text = "Scheduled export"
        '
        'lblScheExpLocation
        '
        Me.lblScheExpLocation.Location = New System.Drawing.Point(10, 29)
        Me.lblScheExpLocation.Size = New System.Drawing.Size(80, 18)
        Me.lblScheExpLocation.Name = "lblScheExpLocation"
        Me.lblScheExpLocation.Text = "Location:"
        Me.lblScheExpLocation.AutoSize = False
        '
        'txtScheExport
        '
        Me.txtScheExport.Location = New System.Drawing.Point(98, 26)
        Me.txtScheExport.Size = New System.Drawing.Size(300, 20)
        Me.txtScheExport.Name = "txtScheExport"
        '
        'cmdScheExpLocation
        '
        Me.cmdScheExpLocation.Location = New System.Drawing.Point(406, 26)
        Me.cmdScheExpLocation.Size = New System.Drawing.Size(90, 25)
        Me.cmdScheExpLocation.Name = "cmdScheExpLocation"
        Me.cmdScheExpLocation.Text = "Browse..."
        '
        'lblExportSchedule
        '
        Me.lblExportSchedule.Location = New System.Drawing.Point(10, 62)
        Me.lblExportSchedule.Size = New System.Drawing.Size(80, 18)
        Me.lblExportSchedule.Name = "lblExportSchedule"
        Me.lblExportSchedule.Text = "Schedule:"
        Me.lblExportSchedule.AutoSize = False
        '
        'lblScheExports
        '
        Me.lblScheExports.Location = New System.Drawing.Point(98, 62)
        Me.lblScheExports.Size = New System.Drawing.Size(300, 18)
        Me.lblScheExports.Name = "lblScheExports"
        Me.lblScheExports.Text = ""
        Me.lblScheExports.AutoSize = False
        '
        'cmdSetExpSchedule
        '
        Me.cmdSetExpSchedule.Location = New System.Drawing.Point(10, 85)
        Me.cmdSetExpSchedule.Size = New System.Drawing.Size(120, 25)
        Me.cmdSetExpSchedule.Name = "cmdSetExpSchedule"
        Me.cmdSetExpSchedule.Text = "Set schedule..."
        '
        'cmdDeleteExpSchedule
        '
        Me.cmdDeleteExpSchedule.Location = New System.Drawing.Point(138, 85)
        Me.cmdDeleteExpSchedule.Size = New System.Drawing.Size(120, 25)
        Me.cmdDeleteExpSchedule.Name = "cmdDeleteExpSchedule"
        Me.cmdDeleteExpSchedule.Text = "Delete schedule"
        '
        'gcRExport
        '
        Me.gcRExport.Controls.AddRange(New System.Windows.Forms.Control() {Me.ceRealtime, Me.Label1, Me.TextEdit1, Me.btnRealtimeBrowse, Me.lblRealtimeNote})
        Me.gcRExport.Location = New System.Drawing.Point(10, 342)
        Me.gcRExport.Size = New System.Drawing.Size(638, 117)
        Me.gcRExport.Name = "gcRExport"
        Me.gcRExport.Text = "Realtime export"
        '
        'ceRealtime
        '
        Me.ceRealtime.Location = New System.Drawing.Point(10, 26)
        Me.ceRealtime.Size = New System.Drawing.Size(135, 20)
        Me.ceRealtime.Name = "ceRealtime"
        Me.ceRealtime.Properties.Caption = "Realtime export"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 57)
        Me.Label1.Size = New System.Drawing.Size(80, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Location:"
        Me.Label1.AutoSize = False
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextEdit1
        '
        Me.TextEdit1.Location = New System.Drawing.Point(98, 54)
        Me.TextEdit1.Size = New System.Drawing.Size(300, 20)
        Me.TextEdit1.Name = "TextEdit1"
        '
        'btnRealtimeBrowse
        '
        Me.btnRealtimeBrowse.Location = New System.Drawing.Point(406, 54)
        Me.btnRealtimeBrowse.Size = New System.Drawing.Size(90, 25)
        Me.btnRealtimeBrowse.Name = "btnRealtimeBrowse"
        Me.btnRealtimeBrowse.Text = "Browse..."
        '
        'lblRealtimeNote
        '
        Me.lblRealtimeNote.Location = New System.Drawing.Point(10, 90)
        Me.lblRealtimeNote.Size = New System.Drawing.Size(40, 18)
        Me.lblRealtimeNote.Name = "lblRealtimeNote"
        Me.lblRealtimeNote.Text = ""
        Me.lblRealtimeNote.AutoSize = False
        '
        'pnlExport
        '
        Me.pnlExport.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblExport, Me.grpMnualExport, Me.grpScheExport, Me.gcRExport})
        Me.pnlExport.Location = New System.Drawing.Point(10, 8)
        Me.pnlExport.Size = New System.Drawing.Size(658, 471)
        Me.pnlExport.Name = "pnlExport"
        Me.pnlExport.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblExport
        '
        Me.lblExport.Location = New System.Drawing.Point(10, 11)
        Me.lblExport.Size = New System.Drawing.Size(185, 18)
        Me.lblExport.Name = "lblExport"
        Me.lblExport.Text = "Export documents to disk."
        Me.lblExport.AutoSize = False
        Me.lblExport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpExport
        '
        Me.tpExport.Controls.Add(Me.pnlExport)
        Me.tpExport.Name = "tpExport"
        '
        'grpReports
        '
        Me.grpReports.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblExtReport, Me.btnExtReport, Me.lblCabinetReport, Me.btnCabinetReport, Me.lblOCRSummary, Me.btnOCRReport, Me.lblOwnWiseReport, Me.cmdOwnerReport, Me.lblCheckedoutByUserReport, Me.btnCheckedoutReport, Me.chkCheckedOutOwner, Me.lblAssignProfile, Me.btnAssignedProfileReport, Me.chkAssignProfile, Me.lblVersions, Me.btnVersionReport, Me.spnVersion, Me.lblCheckoutFileList, Me.btnCheckoutFileReport})
        Me.grpReports.Location = New System.Drawing.Point(10, 8)
        Me.grpReports.Size = New System.Drawing.Size(638, 294)
        Me.grpReports.Name = "grpReports"
        Me.grpReports.Text = "Reports"
        '
        'lblExtReport
        '
        Me.lblExtReport.Location = New System.Drawing.Point(10, 29)
        Me.lblExtReport.Size = New System.Drawing.Size(230, 18)
        Me.lblExtReport.Name = "lblExtReport"
        Me.lblExtReport.Text = "Files by extension"
        Me.lblExtReport.AutoSize = False
        '
        'btnExtReport
        '
        Me.btnExtReport.Location = New System.Drawing.Point(248, 26)
        Me.btnExtReport.Size = New System.Drawing.Size(70, 25)
        Me.btnExtReport.Name = "btnExtReport"
        Me.btnExtReport.Text = "Show"
        '
        'lblCabinetReport
        '
        Me.lblCabinetReport.Location = New System.Drawing.Point(10, 62)
        Me.lblCabinetReport.Size = New System.Drawing.Size(230, 18)
        Me.lblCabinetReport.Name = "lblCabinetReport"
        Me.lblCabinetReport.Text = "Cabinets"
        Me.lblCabinetReport.AutoSize = False
        '
        'btnCabinetReport
        '
        Me.btnCabinetReport.Location = New System.Drawing.Point(248, 59)
        Me.btnCabinetReport.Size = New System.Drawing.Size(70, 25)
        Me.btnCabinetReport.Name = "btnCabinetReport"
        Me.btnCabinetReport.Text = "Show"
        '
        'lblOCRSummary
        '
        Me.lblOCRSummary.Location = New System.Drawing.Point(10, 95)
        Me.lblOCRSummary.Size = New System.Drawing.Size(230, 18)
        Me.lblOCRSummary.Name = "lblOCRSummary"
        Me.lblOCRSummary.Text = "OCR summary"
        Me.lblOCRSummary.AutoSize = False
        '
        'btnOCRReport
        '
        Me.btnOCRReport.Location = New System.Drawing.Point(248, 92)
        Me.btnOCRReport.Size = New System.Drawing.Size(70, 25)
        Me.btnOCRReport.Name = "btnOCRReport"
        Me.btnOCRReport.Text = "Show"
        '
        'lblOwnWiseReport
        '
        Me.lblOwnWiseReport.Location = New System.Drawing.Point(10, 128)
        Me.lblOwnWiseReport.Size = New System.Drawing.Size(230, 18)
        Me.lblOwnWiseReport.Name = "lblOwnWiseReport"
        Me.lblOwnWiseReport.Text = "Files by owner"
        Me.lblOwnWiseReport.AutoSize = False
        '
        'cmdOwnerReport
        '
        Me.cmdOwnerReport.Location = New System.Drawing.Point(248, 125)
        Me.cmdOwnerReport.Size = New System.Drawing.Size(70, 25)
        Me.cmdOwnerReport.Name = "cmdOwnerReport"
        Me.cmdOwnerReport.Text = "Show"
        '
        'lblCheckedoutByUserReport
        '
        Me.lblCheckedoutByUserReport.Location = New System.Drawing.Point(10, 161)
        Me.lblCheckedoutByUserReport.Size = New System.Drawing.Size(230, 18)
        Me.lblCheckedoutByUserReport.Name = "lblCheckedoutByUserReport"
        Me.lblCheckedoutByUserReport.Text = "Checked out by user"
        Me.lblCheckedoutByUserReport.AutoSize = False
        '
        'btnCheckedoutReport
        '
        Me.btnCheckedoutReport.Location = New System.Drawing.Point(248, 158)
        Me.btnCheckedoutReport.Size = New System.Drawing.Size(70, 25)
        Me.btnCheckedoutReport.Name = "btnCheckedoutReport"
        Me.btnCheckedoutReport.Text = "Show"
        '
        'chkCheckedOutOwner
        '
        Me.chkCheckedOutOwner.Location = New System.Drawing.Point(326, 158)
        Me.chkCheckedOutOwner.Size = New System.Drawing.Size(250, 20)
        Me.chkCheckedOutOwner.Name = "chkCheckedOutOwner"
        '
        'lblAssignProfile
        '
        Me.lblAssignProfile.Location = New System.Drawing.Point(10, 194)
        Me.lblAssignProfile.Size = New System.Drawing.Size(230, 18)
        Me.lblAssignProfile.Name = "lblAssignProfile"
        Me.lblAssignProfile.Text = "Files by profile"
        Me.lblAssignProfile.AutoSize = False
        '
        'btnAssignedProfileReport
        '
        Me.btnAssignedProfileReport.Location = New System.Drawing.Point(248, 191)
        Me.btnAssignedProfileReport.Size = New System.Drawing.Size(70, 25)
        Me.btnAssignedProfileReport.Name = "btnAssignedProfileReport"
        Me.btnAssignedProfileReport.Text = "Show"
        '
        'chkAssignProfile
        '
        Me.chkAssignProfile.Location = New System.Drawing.Point(326, 191)
        Me.chkAssignProfile.Size = New System.Drawing.Size(250, 20)
        Me.chkAssignProfile.Name = "chkAssignProfile"
        '
        'lblVersions
        '
        Me.lblVersions.Location = New System.Drawing.Point(10, 227)
        Me.lblVersions.Size = New System.Drawing.Size(230, 18)
        Me.lblVersions.Name = "lblVersions"
        Me.lblVersions.Text = "Files with at least versions:"
        Me.lblVersions.AutoSize = False
        '
        'btnVersionReport
        '
        Me.btnVersionReport.Location = New System.Drawing.Point(248, 224)
        Me.btnVersionReport.Size = New System.Drawing.Size(70, 25)
        Me.btnVersionReport.Name = "btnVersionReport"
        Me.btnVersionReport.Text = "Show"
        '
        'spnVersion
        '
        Me.spnVersion.Location = New System.Drawing.Point(326, 224)
        Me.spnVersion.Size = New System.Drawing.Size(80, 20)
        Me.spnVersion.Name = "spnVersion"
        '
        'lblCheckoutFileList
        '
        Me.lblCheckoutFileList.Location = New System.Drawing.Point(10, 260)
        Me.lblCheckoutFileList.Size = New System.Drawing.Size(230, 18)
        Me.lblCheckoutFileList.Name = "lblCheckoutFileList"
        Me.lblCheckoutFileList.Text = "Checked-out files by owner"
        Me.lblCheckoutFileList.AutoSize = False
        '
        'btnCheckoutFileReport
        '
        Me.btnCheckoutFileReport.Location = New System.Drawing.Point(248, 257)
        Me.btnCheckoutFileReport.Size = New System.Drawing.Size(70, 25)
        Me.btnCheckoutFileReport.Name = "btnCheckoutFileReport"
        Me.btnCheckoutFileReport.Text = "Show"
        '
        'pnlReports
        '
        Me.pnlReports.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpReports, Me.lblList, Me.lblCount, Me.grdReport, Me.LabelControl7})
        Me.pnlReports.Location = New System.Drawing.Point(10, 8)
        Me.pnlReports.Size = New System.Drawing.Size(658, 524)
        Me.pnlReports.Name = "pnlReports"
        Me.pnlReports.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblList
        '
        Me.lblList.Location = New System.Drawing.Point(10, 313)
        Me.lblList.Size = New System.Drawing.Size(300, 18)
        Me.lblList.Name = "lblList"
        Me.lblList.Text = ""
        Me.lblList.AutoSize = False
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(318, 313)
        Me.lblCount.Size = New System.Drawing.Size(200, 18)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Text = ""
        Me.lblCount.AutoSize = False
        '
        'grdReport
        '
        Me.grdReport.Location = New System.Drawing.Point(10, 336)
        Me.grdReport.Size = New System.Drawing.Size(638, 150)
        Me.grdReport.Name = "grdReport"
        Me.grdReport.MainView = Me.gvReport
        Me.grdReport.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvReport})
        Me.gvReport.GridControl = Me.grdReport
        Me.gvReport.Name = "gvReport"
        Me.gvReport.OptionsView.ShowGroupPanel = False
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(10, 497)
        Me.LabelControl7.Size = New System.Drawing.Size(40, 18)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Text = ""
        Me.LabelControl7.AutoSize = False
        '
        'tpReports
        '
        Me.tpReports.Controls.Add(Me.pnlReports)
        Me.tpReports.Name = "tpReports"
        '
        'grpThemes
        '
        Me.grpThemes.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTheme, Me.popUpConThemes})
        Me.grpThemes.Location = New System.Drawing.Point(10, 26)
        Me.grpThemes.Size = New System.Drawing.Size(638, 58)
        Me.grpThemes.Name = "grpThemes"
        Me.grpThemes.Text = "Theme"
        '
        'lblTheme
        '
        Me.lblTheme.Location = New System.Drawing.Point(10, 29)
        Me.lblTheme.Size = New System.Drawing.Size(60, 18)
        Me.lblTheme.Name = "lblTheme"
        Me.lblTheme.Text = "Skin:"
        Me.lblTheme.AutoSize = False
        '
        'popUpConThemes
        '
        Me.popUpConThemes.Location = New System.Drawing.Point(78, 26)
        Me.popUpConThemes.Size = New System.Drawing.Size(250, 20)
        Me.popUpConThemes.Name = "popUpConThemes"
        '
        'chkStartupLogin
        '
        Me.chkStartupLogin.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkStartup, Me.CheckEdit1})
        Me.chkStartupLogin.Location = New System.Drawing.Point(10, 26)
        Me.chkStartupLogin.Size = New System.Drawing.Size(618, 40)
        Me.chkStartupLogin.Name = "chkStartupLogin"
        Me.chkStartupLogin.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'chkStartup
        '
        Me.chkStartup.Location = New System.Drawing.Point(10, 8)
        Me.chkStartup.Size = New System.Drawing.Size(250, 20)
        Me.chkStartup.Name = "chkStartup"
        Me.chkStartup.Properties.Caption = "Start with Windows"
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Location = New System.Drawing.Point(268, 8)
        Me.CheckEdit1.Size = New System.Drawing.Size(30, 20)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.Caption = ""
        Me.CheckEdit1.Visible = False
        '
        'grpStartUp
        '
        Me.grpStartUp.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkStartupLogin, Me.Label2, Me.rdoExit})
        Me.grpStartUp.Location = New System.Drawing.Point(10, 92)
        Me.grpStartUp.Size = New System.Drawing.Size(638, 111)
        Me.grpStartUp.Name = "grpStartUp"
        Me.grpStartUp.Text = "Start-up"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 77)
        Me.Label2.Size = New System.Drawing.Size(80, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "On close:"
        Me.Label2.AutoSize = False
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdoExit
        '
        Me.rdoExit.Location = New System.Drawing.Point(98, 74)
        Me.rdoExit.Size = New System.Drawing.Size(300, 25)
        Me.rdoExit.Name = "rdoExit"
        '
        'grpVersion
        '
        Me.grpVersion.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblVersion, Me.txtVersion, Me.LabelControl8, Me.RadioGroup1, Me.LabelControl9, Me.Label8})
        Me.grpVersion.Location = New System.Drawing.Point(10, 211)
        Me.grpVersion.Size = New System.Drawing.Size(638, 117)
        Me.grpVersion.Name = "grpVersion"
        Me.grpVersion.Text = "Version retention"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(10, 29)
        Me.lblVersion.Size = New System.Drawing.Size(120, 18)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Text = "Versions to keep:"
        Me.lblVersion.AutoSize = False
        '
        'txtVersion
        '
        Me.txtVersion.Location = New System.Drawing.Point(138, 26)
        Me.txtVersion.Size = New System.Drawing.Size(60, 20)
        Me.txtVersion.Name = "txtVersion"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(206, 29)
        Me.LabelControl8.Size = New System.Drawing.Size(108, 18)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Text = "(0 = keep all)"
        Me.LabelControl8.AutoSize = False
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Location = New System.Drawing.Point(10, 54)
        Me.RadioGroup1.Size = New System.Drawing.Size(300, 25)
        Me.RadioGroup1.Name = "RadioGroup1"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(10, 90)
        Me.LabelControl9.Size = New System.Drawing.Size(395, 18)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Text = "Older versions are deleted when a new version is saved."
        Me.LabelControl9.AutoSize = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(413, 90)
        Me.Label8.Size = New System.Drawing.Size(40, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = ""
        Me.Label8.AutoSize = False
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gcFilePurge
        '
        Me.gcFilePurge.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFilePurge, Me.btnFilePurge})
        Me.gcFilePurge.Location = New System.Drawing.Point(10, 336)
        Me.gcFilePurge.Size = New System.Drawing.Size(638, 63)
        Me.gcFilePurge.Name = "gcFilePurge"
        Me.gcFilePurge.Text = "File purge"
        '
        'lblFilePurge
        '
        Me.lblFilePurge.Location = New System.Drawing.Point(10, 29)
        Me.lblFilePurge.Size = New System.Drawing.Size(290, 18)
        Me.lblFilePurge.Name = "lblFilePurge"
        Me.lblFilePurge.Text = "Purge deleted files from the repository."
        Me.lblFilePurge.AutoSize = False
        Me.lblFilePurge.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFilePurge
        '
        Me.btnFilePurge.Location = New System.Drawing.Point(308, 26)
        Me.btnFilePurge.Size = New System.Drawing.Size(90, 25)
        Me.btnFilePurge.Name = "btnFilePurge"
        Me.btnFilePurge.Text = "Purge..."
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Services, Me.SimpleButton4, Me.SimpleButton5, Me.SimpleButton1, Me.SimpleButton6, Me.SimpleButton7, Me.SimpleButton8, Me.SimpleButton9, Me.SimpleButton10})
        Me.PanelControl1.Location = New System.Drawing.Point(10, 407)
        Me.PanelControl1.Size = New System.Drawing.Size(638, 78)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Visible = False
        '
        'Services
        '
        Me.Services.Location = New System.Drawing.Point(10, 8)
        Me.Services.Size = New System.Drawing.Size(150, 25)
        Me.Services.Name = "Services"
        Me.Services.Text = "Install test service"
        '
        'SimpleButton4
        '
        Me.SimpleButton4.Location = New System.Drawing.Point(168, 8)
        Me.SimpleButton4.Size = New System.Drawing.Size(150, 25)
        Me.SimpleButton4.Name = "SimpleButton4"
        Me.SimpleButton4.Text = "Uninstall test service"
        '
        'SimpleButton5
        '
        Me.SimpleButton5.Location = New System.Drawing.Point(326, 8)
        Me.SimpleButton5.Size = New System.Drawing.Size(150, 25)
        Me.SimpleButton5.Name = "SimpleButton5"
        Me.SimpleButton5.Text = "Service recovery test"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.Location = New System.Drawing.Point(484, 8)
        Me.SimpleButton1.Size = New System.Drawing.Size(150, 25)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Text = "Test server"
        '
        'SimpleButton6
        '
        Me.SimpleButton6.Location = New System.Drawing.Point(10, 41)
        Me.SimpleButton6.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton6.Name = "SimpleButton6"
        '
        'SimpleButton7
        '
        Me.SimpleButton7.Location = New System.Drawing.Point(108, 41)
        Me.SimpleButton7.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton7.Name = "SimpleButton7"
        '
        'SimpleButton8
        '
        Me.SimpleButton8.Location = New System.Drawing.Point(206, 41)
        Me.SimpleButton8.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton8.Name = "SimpleButton8"
        '
        'SimpleButton9
        '
        Me.SimpleButton9.Location = New System.Drawing.Point(304, 41)
        Me.SimpleButton9.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton9.Name = "SimpleButton9"
        '
        'SimpleButton10
        '
        Me.SimpleButton10.Location = New System.Drawing.Point(402, 41)
        Me.SimpleButton10.Size = New System.Drawing.Size(90, 25)
        Me.SimpleButton10.Name = "SimpleButton10"
        '
        'grpOther
        '
        Me.grpOther.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpThemes, Me.grpStartUp, Me.grpVersion, Me.gcFilePurge, Me.PanelControl1})
        Me.grpOther.Location = New System.Drawing.Point(10, 8)
        Me.grpOther.Size = New System.Drawing.Size(658, 497)
        Me.grpOther.Name = "grpOther"
        Me.grpOther.Text = "Others"
        '
        'tpOthers
        '
        Me.tpOthers.Controls.Add(Me.grpOther)
        Me.tpOthers.Name = "tpOthers"
        '
        'grpLicenceinfo
        '
        Me.grpLicenceinfo.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbllicenseTo, Me.lblLicense, Me.lblLicenseKey, Me.lblkey, Me.lblTotalUser, Me.lblUser, Me.lblInUse, Me.lblUserLogin, Me.lblDays, Me.lblDaysRemaing, Me.cmdActivate, Me.hplnkPurchase})
        Me.grpLicenceinfo.Location = New System.Drawing.Point(10, 8)
        Me.grpLicenceinfo.Size = New System.Drawing.Size(658, 193)
        Me.grpLicenceinfo.Name = "grpLicenceinfo"
        Me.grpLicenceinfo.Text = "Licence"
        '
        'lbllicenseTo
        '
        Me.lbllicenseTo.Location = New System.Drawing.Point(10, 29)
        Me.lbllicenseTo.Size = New System.Drawing.Size(110, 18)
        Me.lbllicenseTo.Name = "lbllicenseTo"
        Me.lbllicenseTo.Text = "Licensed to:"
        Me.lbllicenseTo.AutoSize = False
        Me.lbllicenseTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLicense
        '
        Me.lblLicense.Location = New System.Drawing.Point(128, 29)
        Me.lblLicense.Size = New System.Drawing.Size(400, 18)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Text = ""
        Me.lblLicense.AutoSize = False
        Me.lblLicense.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.Location = New System.Drawing.Point(10, 55)
        Me.lblLicenseKey.Size = New System.Drawing.Size(110, 18)
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.Text = "Key:"
        Me.lblLicenseKey.AutoSize = False
        Me.lblLicenseKey.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblkey
        '
        Me.lblkey.Location = New System.Drawing.Point(128, 55)
        Me.lblkey.Size = New System.Drawing.Size(400, 18)
        Me.lblkey.Name = "lblkey"
        Me.lblkey.Text = ""
        Me.lblkey.AutoSize = False
        Me.lblkey.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotalUser
        '
        Me.lblTotalUser.Location = New System.Drawing.Point(10, 81)
        Me.lblTotalUser.Size = New System.Drawing.Size(110, 18)
        Me.lblTotalUser.Name = "lblTotalUser"
        Me.lblTotalUser.Text = "Users licensed:"
        Me.lblTotalUser.AutoSize = False
        Me.lblTotalUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUser
        '
        Me.lblUser.Location = New System.Drawing.Point(128, 81)
        Me.lblUser.Size = New System.Drawing.Size(100, 18)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Text = ""
        Me.lblUser.AutoSize = False
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInUse
        '
        Me.lblInUse.Location = New System.Drawing.Point(10, 107)
        Me.lblInUse.Size = New System.Drawing.Size(110, 18)
        Me.lblInUse.Name = "lblInUse"
        Me.lblInUse.Text = "Users in use:"
        Me.lblInUse.AutoSize = False
        Me.lblInUse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserLogin
        '
        Me.lblUserLogin.Location = New System.Drawing.Point(128, 107)
        Me.lblUserLogin.Size = New System.Drawing.Size(100, 18)
        Me.lblUserLogin.Name = "lblUserLogin"
        Me.lblUserLogin.Text = ""
        Me.lblUserLogin.AutoSize = False
        Me.lblUserLogin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDays
        '
        Me.lblDays.Location = New System.Drawing.Point(10, 133)
        Me.lblDays.Size = New System.Drawing.Size(40, 18)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Text = ""
        Me.lblDays.AutoSize = False
        Me.lblDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDaysRemaing
        '
        Me.lblDaysRemaing.Location = New System.Drawing.Point(58, 133)
        Me.lblDaysRemaing.Size = New System.Drawing.Size(150, 18)
        Me.lblDaysRemaing.Name = "lblDaysRemaing"
        Me.lblDaysRemaing.Text = "days remaining"
        Me.lblDaysRemaing.AutoSize = False
        Me.lblDaysRemaing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdActivate
        '
        Me.cmdActivate.Location = New System.Drawing.Point(10, 156)
        Me.cmdActivate.Size = New System.Drawing.Size(150, 25)
        Me.cmdActivate.Name = "cmdActivate"
        Me.cmdActivate.Text = "Activate / add key..."
        '
        'hplnkPurchase
        '
        Me.hplnkPurchase.Location = New System.Drawing.Point(168, 156)
        Me.hplnkPurchase.Size = New System.Drawing.Size(150, 20)
        Me.hplnkPurchase.Name = "hplnkPurchase"
        Me.hplnkPurchase.EditValue = "Purchase"
        '
        'pnlKeys
        '
        Me.pnlKeys.Controls.Add(Me.gcLicense)
        Me.pnlKeys.Location = New System.Drawing.Point(10, 209)
        Me.pnlKeys.Size = New System.Drawing.Size(658, 168)
        Me.pnlKeys.Name = "pnlKeys"
        Me.pnlKeys.Text = "Keys"
        '
        'gcLicense
        '
        Me.gcLicense.Location = New System.Drawing.Point(10, 26)
        Me.gcLicense.Size = New System.Drawing.Size(638, 130)
        Me.gcLicense.Name = "gcLicense"
        Me.gcLicense.MainView = Me.gvLicense
        Me.gcLicense.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvLicense})
        Me.gvLicense.GridControl = Me.gcLicense
        Me.gvLicense.Name = "gvLicense"
        Me.gvLicense.OptionsView.ShowGroupPanel = False
        '
        'grpOCRLiceseInfo
        '
        Me.grpOCRLiceseInfo.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblOCRLicenseKey, Me.lblOCRPageRemaning, Me.lblOCRKey_Page, Me.cmdOCRActivate, Me.hplnkOCRPurchase})
        Me.grpOCRLiceseInfo.Location = New System.Drawing.Point(10, 385)
        Me.grpOCRLiceseInfo.Size = New System.Drawing.Size(658, 89)
        Me.grpOCRLiceseInfo.Name = "grpOCRLiceseInfo"
        Me.grpOCRLiceseInfo.Text = "OCR licence"
        '
        'lblOCRLicenseKey
        '
        Me.lblOCRLicenseKey.Location = New System.Drawing.Point(10, 29)
        Me.lblOCRLicenseKey.Size = New System.Drawing.Size(110, 18)
        Me.lblOCRLicenseKey.Name = "lblOCRLicenseKey"
        Me.lblOCRLicenseKey.Text = "OCR key:"
        Me.lblOCRLicenseKey.AutoSize = False
        Me.lblOCRLicenseKey.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOCRPageRemaning
        '
        Me.lblOCRPageRemaning.Location = New System.Drawing.Point(10, 29)
        Me.lblOCRPageRemaning.Size = New System.Drawing.Size(110, 18)
        Me.lblOCRPageRemaning.Name = "lblOCRPageRemaning"
        Me.lblOCRPageRemaning.Text = "Pages remaining:"
        Me.lblOCRPageRemaning.AutoSize = False
        Me.lblOCRPageRemaning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOCRKey_Page
        '
        Me.lblOCRKey_Page.Location = New System.Drawing.Point(128, 29)
        Me.lblOCRKey_Page.Size = New System.Drawing.Size(400, 18)
        Me.lblOCRKey_Page.Name = "lblOCRKey_Page"
        Me.lblOCRKey_Page.Text = ""
        Me.lblOCRKey_Page.AutoSize = False
        Me.lblOCRKey_Page.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdOCRActivate
        '
        Me.cmdOCRActivate.Location = New System.Drawing.Point(10, 52)
        Me.cmdOCRActivate.Size = New System.Drawing.Size(150, 25)
        Me.cmdOCRActivate.Name = "cmdOCRActivate"
        Me.cmdOCRActivate.Text = "Activate OCR..."
        '
        'hplnkOCRPurchase
        '
        Me.hplnkOCRPurchase.Location = New System.Drawing.Point(168, 52)
        Me.hplnkOCRPurchase.Size = New System.Drawing.Size(150, 20)
        Me.hplnkOCRPurchase.Name = "hplnkOCRPurchase"
        Me.hplnkOCRPurchase.EditValue = "Purchase OCR"
        '
        'tpLicence
        '
        Me.tpLicence.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpLicenceinfo, Me.pnlKeys, Me.grpOCRLiceseInfo})
        Me.tpLicence.Name = "tpLicence"
        '
        'grphelp
        '
        Me.grphelp.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictOnline, Me.lnkOnlineHelp, Me.lblOnlineHelp, Me.PictClientHelp, Me.lnkClientConn, Me.lblClientHelp, Me.PictFulltext, Me.lnkFullText, Me.lblFulltexhelp, Me.PictSupport, Me.lnkOpenSupportticket, Me.lblSupport, Me.PictResources, Me.lnkOthersRes, Me.lblResourcesHelp, Me.PictWhatsnew, Me.lnkWhatsnew, Me.lblwhatsnew})
        Me.grphelp.Location = New System.Drawing.Point(10, 8)
        Me.grphelp.Size = New System.Drawing.Size(658, 270)
        Me.grphelp.Name = "grphelp"
        Me.grphelp.Text = "Help"
        '
        'PictOnline
        '
        Me.PictOnline.Location = New System.Drawing.Point(10, 26)
        Me.PictOnline.Size = New System.Drawing.Size(32, 32)
        Me.PictOnline.Name = "PictOnline"
        '
        'lnkOnlineHelp
        '
        Me.lnkOnlineHelp.Location = New System.Drawing.Point(50, 26)
        Me.lnkOnlineHelp.Size = New System.Drawing.Size(180, 20)
        Me.lnkOnlineHelp.Name = "lnkOnlineHelp"
        Me.lnkOnlineHelp.EditValue = "Online help"
        '
        'lblOnlineHelp
        '
        Me.lblOnlineHelp.Location = New System.Drawing.Point(238, 29)
        Me.lblOnlineHelp.Size = New System.Drawing.Size(199, 18)
        Me.lblOnlineHelp.Name = "lblOnlineHelp"
        Me.lblOnlineHelp.Text = "The manual for this server."
        Me.lblOnlineHelp.AutoSize = False
        '
        'PictClientHelp
        '
        Me.PictClientHelp.Location = New System.Drawing.Point(10, 66)
        Me.PictClientHelp.Size = New System.Drawing.Size(32, 32)
        Me.PictClientHelp.Name = "PictClientHelp"
        '
        'lnkClientConn
        '
        Me.lnkClientConn.Location = New System.Drawing.Point(50, 66)
        Me.lnkClientConn.Size = New System.Drawing.Size(180, 20)
        Me.lnkClientConn.Name = "lnkClientConn"
        Me.lnkClientConn.EditValue = "Client connection"
        '
        'lblClientHelp
        '
        Me.lblClientHelp.Location = New System.Drawing.Point(238, 69)
        Me.lblClientHelp.Size = New System.Drawing.Size(332, 18)
        Me.lblClientHelp.Name = "lblClientHelp"
        Me.lblClientHelp.Text = "Connecting the client programs to this server."
        Me.lblClientHelp.AutoSize = False
        '
        'PictFulltext
        '
        Me.PictFulltext.Location = New System.Drawing.Point(10, 106)
        Me.PictFulltext.Size = New System.Drawing.Size(32, 32)
        Me.PictFulltext.Name = "PictFulltext"
        '
        'lnkFullText
        '
        Me.lnkFullText.Location = New System.Drawing.Point(50, 106)
        Me.lnkFullText.Size = New System.Drawing.Size(180, 20)
        Me.lnkFullText.Name = "lnkFullText"
        Me.lnkFullText.EditValue = "Full-text search"
        '
        'lblFulltexhelp
        '
        Me.lblFulltexhelp.Location = New System.Drawing.Point(238, 109)
        Me.lblFulltexhelp.Size = New System.Drawing.Size(206, 18)
        Me.lblFulltexhelp.Name = "lblFulltexhelp"
        Me.lblFulltexhelp.Text = "Setting up full-text search."
        Me.lblFulltexhelp.AutoSize = False
        '
        'PictSupport
        '
        Me.PictSupport.Location = New System.Drawing.Point(10, 146)
        Me.PictSupport.Size = New System.Drawing.Size(32, 32)
        Me.PictSupport.Name = "PictSupport"
        '
        'lnkOpenSupportticket
        '
        Me.lnkOpenSupportticket.Location = New System.Drawing.Point(50, 146)
        Me.lnkOpenSupportticket.Size = New System.Drawing.Size(180, 20)
        Me.lnkOpenSupportticket.Name = "lnkOpenSupportticket"
        Me.lnkOpenSupportticket.EditValue = "Open a support ticket"
        '
        'lblSupport
        '
        Me.lblSupport.Location = New System.Drawing.Point(238, 149)
        Me.lblSupport.Size = New System.Drawing.Size(157, 18)
        Me.lblSupport.Name = "lblSupport"
        Me.lblSupport.Text = "Ask the support team."
        Me.lblSupport.AutoSize = False
        '
        'PictResources
        '
        Me.PictResources.Location = New System.Drawing.Point(10, 186)
        Me.PictResources.Size = New System.Drawing.Size(32, 32)
        Me.PictResources.Name = "PictResources"
        '
        'lnkOthersRes
        '
        Me.lnkOthersRes.Location = New System.Drawing.Point(50, 186)
        Me.lnkOthersRes.Size = New System.Drawing.Size(180, 20)
        Me.lnkOthersRes.Name = "lnkOthersRes"
        Me.lnkOthersRes.EditValue = "Other resources"
        '
        'lblResourcesHelp
        '
        Me.lblResourcesHelp.Location = New System.Drawing.Point(238, 189)
        Me.lblResourcesHelp.Size = New System.Drawing.Size(171, 18)
        Me.lblResourcesHelp.Name = "lblResourcesHelp"
        Me.lblResourcesHelp.Text = "Articles and downloads."
        Me.lblResourcesHelp.AutoSize = False
        '
        'PictWhatsnew
        '
        Me.PictWhatsnew.Location = New System.Drawing.Point(10, 226)
        Me.PictWhatsnew.Size = New System.Drawing.Size(32, 32)
        Me.PictWhatsnew.Name = "PictWhatsnew"
        '
        'lnkWhatsnew
        '
        Me.lnkWhatsnew.Location = New System.Drawing.Point(50, 226)
        Me.lnkWhatsnew.Size = New System.Drawing.Size(180, 20)
        Me.lnkWhatsnew.Name = "lnkWhatsnew"
        Me.lnkWhatsnew.EditValue = "What's new"
        '
        'lblwhatsnew
        '
        Me.lblwhatsnew.Location = New System.Drawing.Point(238, 229)
        Me.lblwhatsnew.Size = New System.Drawing.Size(178, 18)
        Me.lblwhatsnew.Name = "lblwhatsnew"
        Me.lblwhatsnew.Text = "Changes in this version."
        Me.lblwhatsnew.AutoSize = False
        '
        'tpHelp
        '
        Me.tpHelp.Controls.Add(Me.grphelp)
        Me.tpHelp.Name = "tpHelp"
        '
        'grpAbout
        '
        Me.grpAbout.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictureEdit1, Me.lblAbout})
        Me.grpAbout.Location = New System.Drawing.Point(10, 8)
        Me.grpAbout.Size = New System.Drawing.Size(658, 102)
        Me.grpAbout.Name = "grpAbout"
        Me.grpAbout.Text = "About"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Location = New System.Drawing.Point(10, 26)
        Me.PictureEdit1.Size = New System.Drawing.Size(64, 64)
        Me.PictureEdit1.Name = "PictureEdit1"
        '
        'lblAbout
        '
        Me.lblAbout.Location = New System.Drawing.Point(82, 29)
        Me.lblAbout.Size = New System.Drawing.Size(500, 18)
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Text = ""
        Me.lblAbout.AutoSize = False
        '
        'pnlDistributor
        '
        Me.pnlDistributor.Controls.Add(Me.LabelControl4)
        Me.pnlDistributor.Location = New System.Drawing.Point(10, 118)
        Me.pnlDistributor.Size = New System.Drawing.Size(658, 38)
        Me.pnlDistributor.Name = "pnlDistributor"
        Me.pnlDistributor.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(10, 11)
        Me.LabelControl4.Size = New System.Drawing.Size(87, 18)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Text = "Distributor"
        Me.LabelControl4.AutoSize = False
        '
        'tpAbout
        '
        Me.tpAbout.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpAbout, Me.pnlDistributor, Me.PanelControl6, Me.PanelControl7, Me.PanelControl9, Me.PanelControl12, Me.PanelControl15})
        Me.tpAbout.Name = "tpAbout"
        '
        'PanelControl6
        '
        Me.PanelControl6.Location = New System.Drawing.Point(10, 164)
        Me.PanelControl6.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl6.Name = "PanelControl6"
        Me.PanelControl6.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl6.Visible = False
        '
        'PanelControl7
        '
        Me.PanelControl7.Location = New System.Drawing.Point(118, 164)
        Me.PanelControl7.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl7.Name = "PanelControl7"
        Me.PanelControl7.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl7.Visible = False
        '
        'PanelControl9
        '
        Me.PanelControl9.Location = New System.Drawing.Point(226, 164)
        Me.PanelControl9.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl9.Name = "PanelControl9"
        Me.PanelControl9.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl9.Visible = False
        '
        'PanelControl12
        '
        Me.PanelControl12.Location = New System.Drawing.Point(334, 164)
        Me.PanelControl12.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl12.Name = "PanelControl12"
        Me.PanelControl12.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl12.Visible = False
        '
        'PanelControl15
        '
        Me.PanelControl15.Location = New System.Drawing.Point(442, 164)
        Me.PanelControl15.Size = New System.Drawing.Size(100, 20)
        Me.PanelControl15.Name = "PanelControl15"
        Me.PanelControl15.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl15.Visible = False
        '
        'tpAllUsers
        '
        Me.tpAllUsers.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdUsers, Me.cmdAddUser, Me.cmdEditUser, Me.cmdDeleteUser})
        Me.tpAllUsers.Name = "tpAllUsers"
        Me.tpAllUsers.Text = "Users"
        '
        'gdUsers
        '
        Me.gdUsers.Location = New System.Drawing.Point(10, 8)
        Me.gdUsers.Size = New System.Drawing.Size(634, 300)
        Me.gdUsers.Name = "gdUsers"
        Me.gdUsers.MainView = Me.gvUsers
        Me.gdUsers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvUsers})
        Me.gvUsers.GridControl = Me.gdUsers
        Me.gvUsers.Name = "gvUsers"
        Me.gvUsers.OptionsView.ShowGroupPanel = False
        '
        'cmdAddUser
        '
        Me.cmdAddUser.Location = New System.Drawing.Point(10, 316)
        Me.cmdAddUser.Size = New System.Drawing.Size(90, 25)
        Me.cmdAddUser.Name = "cmdAddUser"
        Me.cmdAddUser.Text = "Add..."
        '
        'cmdEditUser
        '
        Me.cmdEditUser.Location = New System.Drawing.Point(108, 316)
        Me.cmdEditUser.Size = New System.Drawing.Size(90, 25)
        Me.cmdEditUser.Name = "cmdEditUser"
        Me.cmdEditUser.Text = "Edit..."
        '
        'cmdDeleteUser
        '
        Me.cmdDeleteUser.Location = New System.Drawing.Point(206, 316)
        Me.cmdDeleteUser.Size = New System.Drawing.Size(90, 25)
        Me.cmdDeleteUser.Name = "cmdDeleteUser"
        Me.cmdDeleteUser.Text = "Delete"
        '
        'tpADUsers
        '
        Me.tpADUsers.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdADUsers, Me.cmdAddADUsers})
        Me.tpADUsers.Name = "tpADUsers"
        Me.tpADUsers.Text = "AD Users"
        '
        'gdADUsers
        '
        Me.gdADUsers.Location = New System.Drawing.Point(10, 8)
        Me.gdADUsers.Size = New System.Drawing.Size(634, 300)
        Me.gdADUsers.Name = "gdADUsers"
        Me.gdADUsers.MainView = Me.gvADUsers
        Me.gdADUsers.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvADUsers})
        Me.gvADUsers.GridControl = Me.gdADUsers
        Me.gvADUsers.Name = "gvADUsers"
        Me.gvADUsers.OptionsView.ShowGroupPanel = False
        '
        'cmdAddADUsers
        '
        Me.cmdAddADUsers.Location = New System.Drawing.Point(10, 316)
        Me.cmdAddADUsers.Size = New System.Drawing.Size(120, 25)
        Me.cmdAddADUsers.Name = "cmdAddADUsers"
        Me.cmdAddADUsers.Text = "Add AD users..."
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdProfile, Me.cmdAddProf, Me.cmdEditProf, Me.cmdDeleteProf})
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Text = "Profiles"
        '
        'gdProfile
        '
        Me.gdProfile.Location = New System.Drawing.Point(10, 8)
        Me.gdProfile.Size = New System.Drawing.Size(634, 320)
        Me.gdProfile.Name = "gdProfile"
        Me.gdProfile.MainView = Me.gvProfile
        Me.gdProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvProfile})
        Me.gvProfile.GridControl = Me.gdProfile
        Me.gvProfile.Name = "gvProfile"
        Me.gvProfile.OptionsView.ShowGroupPanel = False
        '
        'cmdAddProf
        '
        Me.cmdAddProf.Location = New System.Drawing.Point(10, 336)
        Me.cmdAddProf.Size = New System.Drawing.Size(90, 25)
        Me.cmdAddProf.Name = "cmdAddProf"
        Me.cmdAddProf.Text = "Add..."
        '
        'cmdEditProf
        '
        Me.cmdEditProf.Location = New System.Drawing.Point(108, 336)
        Me.cmdEditProf.Size = New System.Drawing.Size(90, 25)
        Me.cmdEditProf.Name = "cmdEditProf"
        Me.cmdEditProf.Text = "Edit..."
        '
        'cmdDeleteProf
        '
        Me.cmdDeleteProf.Location = New System.Drawing.Point(206, 336)
        Me.cmdDeleteProf.Size = New System.Drawing.Size(90, 25)
        Me.cmdDeleteProf.Name = "cmdDeleteProf"
        Me.cmdDeleteProf.Text = "Delete"
        '
        'XtraTabPage3
        '
        Me.XtraTabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.gdProperty, Me.cmdAddProp, Me.cmdEditProp, Me.cmdDelProp})
        Me.XtraTabPage3.Name = "XtraTabPage3"
        Me.XtraTabPage3.Text = "Indexes"
        '
        'gdProperty
        '
        Me.gdProperty.Location = New System.Drawing.Point(10, 8)
        Me.gdProperty.Size = New System.Drawing.Size(634, 320)
        Me.gdProperty.Name = "gdProperty"
        Me.gdProperty.MainView = Me.gvProperty
        Me.gdProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvProperty})
        Me.gvProperty.GridControl = Me.gdProperty
        Me.gvProperty.Name = "gvProperty"
        Me.gvProperty.OptionsView.ShowGroupPanel = False
        '
        'cmdAddProp
        '
        Me.cmdAddProp.Location = New System.Drawing.Point(10, 336)
        Me.cmdAddProp.Size = New System.Drawing.Size(90, 25)
        Me.cmdAddProp.Name = "cmdAddProp"
        Me.cmdAddProp.Text = "Add..."
        '
        'cmdEditProp
        '
        Me.cmdEditProp.Location = New System.Drawing.Point(108, 336)
        Me.cmdEditProp.Size = New System.Drawing.Size(90, 25)
        Me.cmdEditProp.Name = "cmdEditProp"
        Me.cmdEditProp.Text = "Edit..."
        '
        'cmdDelProp
        '
        Me.cmdDelProp.Location = New System.Drawing.Point(206, 336)
        Me.cmdDelProp.Size = New System.Drawing.Size(90, 25)
        Me.cmdDelProp.Name = "cmdDelProp"
        Me.cmdDelProp.Text = "Delete"
        '
        'PanelControl5
        '
        Me.PanelControl5.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblProfile, Me.cmbProfile, Me.lblExportType, Me.cmbExportType, Me.btnExportTo})
        Me.PanelControl5.Location = New System.Drawing.Point(10, 26)
        Me.PanelControl5.Size = New System.Drawing.Size(614, 45)
        Me.PanelControl5.Name = "PanelControl5"
        Me.PanelControl5.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        '
        'lblProfile
        '
        Me.lblProfile.Location = New System.Drawing.Point(10, 11)
        Me.lblProfile.Size = New System.Drawing.Size(60, 18)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Text = "Profile:"
        Me.lblProfile.AutoSize = False
        '
        'cmbProfile
        '
        Me.cmbProfile.Location = New System.Drawing.Point(78, 8)
        Me.cmbProfile.Size = New System.Drawing.Size(200, 20)
        Me.cmbProfile.Name = "cmbProfile"
        '
        'lblExportType
        '
        Me.lblExportType.Location = New System.Drawing.Point(286, 11)
        Me.lblExportType.Size = New System.Drawing.Size(70, 18)
        Me.lblExportType.Name = "lblExportType"
        Me.lblExportType.Text = "Export as:"
        Me.lblExportType.AutoSize = False
        '
        'cmbExportType
        '
        Me.cmbExportType.Location = New System.Drawing.Point(364, 8)
        Me.cmbExportType.Size = New System.Drawing.Size(100, 20)
        Me.cmbExportType.Name = "cmbExportType"
        '
        'btnExportTo
        '
        Me.btnExportTo.Location = New System.Drawing.Point(472, 8)
        Me.btnExportTo.Size = New System.Drawing.Size(90, 25)
        Me.btnExportTo.Name = "btnExportTo"
        Me.btnExportTo.Text = "Export..."
        '
        'grpExportTo
        '
        Me.grpExportTo.Controls.Add(Me.PanelControl5)
        Me.grpExportTo.Location = New System.Drawing.Point(10, 8)
        Me.grpExportTo.Size = New System.Drawing.Size(634, 83)
        Me.grpExportTo.Name = "grpExportTo"
        Me.grpExportTo.Text = "Export a profile's documents"
        '
        'tcExportTo
        '
        Me.tcExportTo.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpExportTo, Me.grdExport})
        Me.tcExportTo.Name = "tcExportTo"
        Me.tcExportTo.Text = "Export"
        '
        'grdExport
        '
        Me.grdExport.Location = New System.Drawing.Point(10, 99)
        Me.grdExport.Size = New System.Drawing.Size(634, 270)
        Me.grdExport.Name = "grdExport"
        Me.grdExport.MainView = Me.gvExport
        Me.grdExport.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvExport})
        Me.gvExport.GridControl = Me.grdExport
        Me.gvExport.Name = "gvExport"
        Me.gvExport.OptionsView.ShowGroupPanel = False
        '
        'tcServer
        '
        Me.tcServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcServer.Location = New System.Drawing.Point(0, 0)
        Me.tcServer.Name = "tcServer"
        Me.tcServer.ShowTabHeader = DevExpress.Utils.DefaultBoolean.[False]
        Me.tcServer.Size = New System.Drawing.Size(678, 620)
        Me.tcServer.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpService, Me.tpRepository, Me.tpBackupRestore, Me.tpOCR, Me.tpUsers, Me.tpGroups, Me.tpADSetting, Me.tpProfile, Me.tpClient, Me.tpWatchFolder, Me.tpRestore, Me.tpAuditTrail, Me.tpEmailAlerts, Me.tpEmailSetup, Me.tpFulltextSearch, Me.tpRetention, Me.tpExport, Me.tpReports, Me.tpOthers, Me.tpLicence, Me.tpHelp, Me.tpAbout})
        Me.tpService.Name = "tpService"
        Me.tpService.Tag = "SERVICE"
        Me.tpService.Text = "Services"
        Me.tpService.AutoScroll = True
        Me.tpRepository.Name = "tpRepository"
        Me.tpRepository.Tag = "REPOSITORY"
        Me.tpRepository.Text = "Repository"
        Me.tpRepository.AutoScroll = True
        Me.tpBackupRestore.Name = "tpBackupRestore"
        Me.tpBackupRestore.Tag = "BR"
        Me.tpBackupRestore.Text = "Backup"
        Me.tpBackupRestore.AutoScroll = True
        Me.tpOCR.Name = "tpOCR"
        Me.tpOCR.Tag = "OCR"
        Me.tpOCR.Text = "OCR"
        Me.tpOCR.AutoScroll = True
        Me.tpUsers.Name = "tpUsers"
        Me.tpUsers.Tag = "USER"
        Me.tpUsers.Text = "Users"
        Me.tpUsers.AutoScroll = True
        Me.tpGroups.Name = "tpGroups"
        Me.tpGroups.Tag = "GROUPS"
        Me.tpGroups.Text = "Groups"
        Me.tpGroups.AutoScroll = True
        Me.tpADSetting.Name = "tpADSetting"
        Me.tpADSetting.Tag = "AD"
        Me.tpADSetting.Text = "AD Settings"
        Me.tpADSetting.AutoScroll = True
        Me.tpProfile.Name = "tpProfile"
        Me.tpProfile.Tag = "PROFILE"
        Me.tpProfile.Text = "Profiles/Indexes"
        Me.tpProfile.AutoScroll = True
        Me.tpClient.Name = "tpClient"
        Me.tpClient.Tag = "CLIENT"
        Me.tpClient.Text = "Connected Users"
        Me.tpClient.AutoScroll = True
        Me.tpWatchFolder.Name = "tpWatchFolder"
        Me.tpWatchFolder.Tag = "WF"
        Me.tpWatchFolder.Text = "Watch Folders"
        Me.tpWatchFolder.AutoScroll = True
        Me.tpRestore.Name = "tpRestore"
        Me.tpRestore.Tag = "RESTORE"
        Me.tpRestore.Text = "Restore"
        Me.tpRestore.AutoScroll = True
        Me.tpAuditTrail.Name = "tpAuditTrail"
        Me.tpAuditTrail.Tag = "AUDITTRAIL"
        Me.tpAuditTrail.Text = "Audit Trail"
        Me.tpAuditTrail.AutoScroll = True
        Me.tpEmailAlerts.Name = "tpEmailAlerts"
        Me.tpEmailAlerts.Tag = "EMAILALERT"
        Me.tpEmailAlerts.Text = "Email Alerts"
        Me.tpEmailAlerts.AutoScroll = True
        Me.tpEmailSetup.Name = "tpEmailSetup"
        Me.tpEmailSetup.Tag = "EMAILSETUP"
        Me.tpEmailSetup.Text = "Email Setup"
        Me.tpEmailSetup.AutoScroll = True
        Me.tpFulltextSearch.Name = "tpFulltextSearch"
        Me.tpFulltextSearch.Tag = "FS"
        Me.tpFulltextSearch.Text = "Full-Text Search"
        Me.tpFulltextSearch.AutoScroll = True
        Me.tpRetention.Name = "tpRetention"
        Me.tpRetention.Tag = "RT"
        Me.tpRetention.Text = "Retention"
        Me.tpRetention.AutoScroll = True
        Me.tpExport.Name = "tpExport"
        Me.tpExport.Tag = "EX"
        Me.tpExport.Text = "Export"
        Me.tpExport.AutoScroll = True
        Me.tpReports.Name = "tpReports"
        Me.tpReports.Tag = "Reports"
        Me.tpReports.Text = "Reports"
        Me.tpReports.AutoScroll = True
        Me.tpOthers.Name = "tpOthers"
        Me.tpOthers.Tag = "OTHER"
        Me.tpOthers.Text = "Others"
        Me.tpOthers.AutoScroll = True
        Me.tpLicence.Name = "tpLicence"
        Me.tpLicence.Tag = "LICENCE"
        Me.tpLicence.Text = "Licensing"
        Me.tpLicence.AutoScroll = True
        Me.tpHelp.Name = "tpHelp"
        Me.tpHelp.Tag = "HP"
        Me.tpHelp.Text = "Help"
        Me.tpHelp.AutoScroll = True
        Me.tpAbout.Name = "tpAbout"
        Me.tpAbout.Tag = "ABOUT"
        Me.tpAbout.Text = "About"
        Me.tpAbout.AutoScroll = True
        '
        'tcUsers
        '
        Me.tcUsers.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpAllUsers, Me.tpADUsers})
        Me.tpAllUsers.Name = "tpAllUsers"
        Me.tpAllUsers.Tag = "Users"
        Me.tpAllUsers.Text = "Users"
        Me.tpADUsers.Name = "tpADUsers"
        Me.tpADUsers.Tag = "AD Users"
        Me.tpADUsers.Text = "AD Users"
        '
        'tcProfileProperty
        '
        Me.tcProfileProperty.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage3, Me.tcExportTo})
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Text = "Profiles"
        Me.XtraTabPage3.Name = "XtraTabPage3"
        Me.XtraTabPage3.Text = "Indexes"
        Me.tcExportTo.Name = "tcExportTo"
        Me.tcExportTo.Text = "Export"
        Me.lblServer.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txtSMTPPwd.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cmbOptInterval.Properties.Items.AddRange(New Object() {"15 days", "30 days", "45 days"})
        Me.cmbOptInterval.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbExportType.Properties.Items.AddRange(New Object() {"CSV", "PDF", "XLS", "XLSX", "XML"})
        Me.cmbExportType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.chkAssignProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbFullRestoreFile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbIncRestoreFile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.rgOCRService.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Enabled"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Disabled")})
        Me.rgOCRService.Properties.Columns = 2
        Me.rgOCRProcess.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Always"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Between the times below"), New DevExpress.XtraEditors.Controls.RadioGroupItem(2, "While the CPU load is below")})
        Me.rgOCRProcess.Properties.Columns = 1
        Me.rdoExit.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Minimise to tray"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Exit")})
        Me.rdoExit.Properties.Columns = 2
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Keep all versions"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Keep the number above")})
        Me.RadioGroup1.Properties.Columns = 2
        Me.rbtnArchive.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Folders"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Profiles")})
        Me.rbtnArchive.Properties.Columns = 2
        Me.teTo.Properties.Mask.EditMask = "HH:mm"
        Me.teFrom.Properties.Mask.EditMask = "HH:mm"
        Me.spCPU.Properties.MaxValue = New Decimal(New Integer() {100, 0, 0, 0})
        Me.spnBackupSet.Properties.MaxValue = New Decimal(New Integer() {99, 0, 0, 0})
        Me.spnVersion.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnVersion.Properties.MaxValue = New Decimal(New Integer() {999, 0, 0, 0})
        Me.spnVersion.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.btnCancelMain.Visible = False
        Me.btnIncreCancel.Visible = False
        Me.pnlUser.Visible = False
        Me.pnlRestoreMesssage.Visible = False
        Me.lblOCRPageRemaning.Visible = False
        Me.pnlDistributor.Visible = False
        Me.peInfo.Properties.ShowMenu = False
        Me.pbServerStart.Properties.ShowMenu = False
        Me.pbServerStop.Properties.ShowMenu = False
        Me.popUpConThemes.Properties.PopupControl = Me.PopupContainerControlThemes
        Me.PopupContainerControlThemes.Controls.Add(Me.gdThemes)
        Me.PopupContainerControlThemes.Location = New System.Drawing.Point(600, 40)
        Me.PopupContainerControlThemes.Name = "PopupContainerControlThemes"
        Me.PopupContainerControlThemes.Size = New System.Drawing.Size(300, 300)
        Me.gdThemes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gdThemes.Name = "gdThemes"
        Me.gdThemes.MainView = Me.gvThemes
        Me.gdThemes.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvThemes})
        Me.gvThemes.GridControl = Me.gdThemes
        Me.gvThemes.Name = "gvThemes"
        Me.gvThemes.OptionsView.ShowGroupPanel = False
        Me.gvThemes.OptionsView.ShowColumnHeaders = False
        Me.gdProperty.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvIndex})
        Me.gvIndex.GridControl = Me.gdProperty
        Me.gvIndex.Name = "gvIndex"
        Me.gvServices.OptionsView.ShowIndicator = False
        Me.FBDRepLocation.ShowNewFolderButton = True
        '
        'ImageService, imgFolder: placeholder glyphs at the indexes the code reads
        '
        For i As Integer = 0 To 53
            Me.imgFolder.AddImage(frmServerGlyph(If(i = 0 OrElse i = 53, "DV", If(i = 38 OrElse i = 39, ">", If(i = 40 OrElse i = 41, "[]", ""))), If(i = 0, System.Drawing.Color.SteelBlue, If(i = 38, System.Drawing.Color.Green, If(i = 40, System.Drawing.Color.Firebrick, System.Drawing.Color.Gray)))))
        Next
        For i As Integer = 0 To 13
            Me.ImageService.AddImage(frmServerGlyph(If(i = 6 OrElse i = 10, ">", If(i = 7 OrElse i = 12, "[]", If(i = 8, "R", If(i = 13, "...", "")))), If(i = 10, System.Drawing.Color.Green, If(i = 12, System.Drawing.Color.Firebrick, If(i = 8 OrElse i = 13, System.Drawing.Color.SteelBlue, System.Drawing.Color.LightGray)))))
        Next
        Me.imgFolder1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgFolder1.ImageSize = New System.Drawing.Size(16, 16)
        Me.peInfo.EditValue = frmServerGlyph("i", System.Drawing.Color.SteelBlue)
        Me.pbServerStart.EditValue = frmServerGlyph(">", System.Drawing.Color.Green)
        Me.pbServerStop.EditValue = frmServerGlyph("[]", System.Drawing.Color.Firebrick)
        '
        'bmGuard
        '
        Me.bmGuard.DockControls.Add(Me.barDockControlTop)
        Me.bmGuard.DockControls.Add(Me.barDockControlBottom)
        Me.bmGuard.DockControls.Add(Me.barDockControlLeft)
        Me.bmGuard.DockControls.Add(Me.barDockControlRight)
        Me.bmGuard.Form = Me
        Me.bmGuard.Images = Me.imgFolder
        Me.bmGuard.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.popOpen, Me.popServerManager, Me.popStartSer, Me.popStopSer, Me.popRestartSer, Me.popLogOutIn, Me.popHelp, Me.popExit, Me.BarButtonItem1, Me.btnCSV, Me.btnPDF, Me.btnXLS})
        Me.bmGuard.MaxItemId = 12
        Me.popOpen.Caption = "Open"
        Me.popOpen.Id = 0
        Me.popOpen.Name = "popOpen"
        Me.popServerManager.Caption = "Server Manager"
        Me.popServerManager.Id = 1
        Me.popServerManager.Name = "popServerManager"
        Me.popStartSer.Caption = "Start services"
        Me.popStartSer.Id = 2
        Me.popStartSer.Name = "popStartSer"
        Me.popStopSer.Caption = "Stop services"
        Me.popStopSer.Id = 3
        Me.popStopSer.Name = "popStopSer"
        Me.popRestartSer.Caption = "Restart services"
        Me.popRestartSer.Id = 4
        Me.popRestartSer.Name = "popRestartSer"
        Me.popLogOutIn.Caption = "Log out"
        Me.popLogOutIn.Id = 5
        Me.popLogOutIn.Name = "popLogOutIn"
        Me.popHelp.Caption = "Help"
        Me.popHelp.Id = 6
        Me.popHelp.Name = "popHelp"
        Me.popExit.Caption = "Exit"
        Me.popExit.Id = 7
        Me.popExit.Name = "popExit"
        Me.BarButtonItem1.Caption = "BarButtonItem1"
        Me.BarButtonItem1.Id = 8
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.btnCSV.Caption = "CSV"
        Me.btnCSV.Id = 9
        Me.btnCSV.Name = "btnCSV"
        Me.btnPDF.Caption = "PDF"
        Me.btnPDF.Id = 10
        Me.btnPDF.Name = "btnPDF"
        Me.btnXLS.Caption = "XLS"
        Me.btnXLS.Id = 11
        Me.btnXLS.Name = "btnXLS"
        Me.popStartSer.ImageIndex = 38
        Me.popStopSer.ImageIndex = 40
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Manager = Me.bmGuard
        Me.barDockControlTop.Name = "barDockControlTop"
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Manager = Me.bmGuard
        Me.barDockControlBottom.Name = "barDockControlBottom"
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Manager = Me.bmGuard
        Me.barDockControlLeft.Name = "barDockControlLeft"
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Manager = Me.bmGuard
        Me.barDockControlRight.Name = "barDockControlRight"
        '
        'popGuardMenu
        '
        Me.popGuardMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.popOpen), New DevExpress.XtraBars.LinkPersistInfo(Me.popStartSer, True), New DevExpress.XtraBars.LinkPersistInfo(Me.popStopSer), New DevExpress.XtraBars.LinkPersistInfo(Me.popRestartSer), New DevExpress.XtraBars.LinkPersistInfo(Me.popLogOutIn, True), New DevExpress.XtraBars.LinkPersistInfo(Me.popExit, True)})
        Me.popGuardMenu.Manager = Me.bmGuard
        Me.popGuardMenu.Name = "popGuardMenu"
        Me.popupExport.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnCSV), New DevExpress.XtraBars.LinkPersistInfo(Me.btnPDF), New DevExpress.XtraBars.LinkPersistInfo(Me.btnXLS)})
        Me.popupExport.Manager = Me.bmGuard
        Me.popupExport.Name = "popupExport"
        '
        'dvpNotifyIcon
        '
        Me.dvpNotifyIcon.Text = "Server Manager"
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Blue"
        '
        'trvleft
        '
        Me.trvleft.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.objects})
        Me.trvleft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvleft.Name = "trvleft"
        Me.trvleft.OptionsView.ShowColumns = False
        Me.trvleft.OptionsView.ShowIndicator = False
        Me.trvleft.OptionsBehavior.Editable = False
        Me.trvleft.BeginUnboundLoad()
        Me.trvleft.AppendNode(New Object() {"Services"}, -1)
        Me.trvleft.AppendNode(New Object() {"Repository"}, -1)
        Me.trvleft.AppendNode(New Object() {"Settings"}, 1)
        Me.trvleft.AppendNode(New Object() {"Backup"}, 1)
        Me.trvleft.AppendNode(New Object() {"Restore"}, 1)
        Me.trvleft.AppendNode(New Object() {"OCR"}, -1)
        Me.trvleft.AppendNode(New Object() {"Users/Groups"}, -1)
        Me.trvleft.AppendNode(New Object() {"Users"}, 6)
        Me.trvleft.AppendNode(New Object() {"Groups"}, 6)
        Me.trvleft.AppendNode(New Object() {"AD Settings"}, 6)
        Me.trvleft.AppendNode(New Object() {"Profiles/Indexes"}, -1)
        Me.trvleft.AppendNode(New Object() {"Connected Users"}, -1)
        Me.trvleft.AppendNode(New Object() {"Watch Folders"}, -1)
        Me.trvleft.AppendNode(New Object() {"Audit Trail"}, -1)
        Me.trvleft.AppendNode(New Object() {"Alerts"}, -1)
        Me.trvleft.AppendNode(New Object() {"Email Alerts"}, 14)
        Me.trvleft.AppendNode(New Object() {"Email Setup"}, 14)
        Me.trvleft.AppendNode(New Object() {"Full-Text Search"}, -1)
        Me.trvleft.AppendNode(New Object() {"Retention"}, -1)
        Me.trvleft.AppendNode(New Object() {"Export"}, -1)
        Me.trvleft.AppendNode(New Object() {"Reports"}, -1)
        Me.trvleft.AppendNode(New Object() {"Others"}, -1)
        Me.trvleft.AppendNode(New Object() {"Licensing"}, -1)
        Me.trvleft.AppendNode(New Object() {"Help"}, -1)
        Me.trvleft.AppendNode(New Object() {"About"}, -1)
        Me.trvleft.EndUnboundLoad()
        Me.objects.Caption = "Objects"
        Me.objects.FieldName = "Objects"
        Me.objects.Name = "objects"
        Me.objects.Visible = True
        Me.objects.VisibleIndex = 0
        '
        'btnLogout, btnExit
        '
        Me.btnLogout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(180, 28)
        Me.btnLogout.Text = "Log out"
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(180, 28)
        Me.btnExit.Text = "Exit"
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.trvleft)
        Me.pnlLeft.Controls.Add(Me.btnLogout)
        Me.pnlLeft.Controls.Add(Me.btnExit)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(180, 620)
        '
        'pnlServerManager
        '
        Me.pnlServerManager.Controls.Add(Me.tcServer)
        Me.pnlServerManager.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlServerManager.Name = "pnlServerManager"
        '
        'frmServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(870, 620)
        Me.Controls.Add(Me.pnlServerManager)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.PopupContainerControlThemes)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmServer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Manager"
        CType(Me.tcServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tcUsers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tcProfileProperty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bmGuard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDistributor.ResumeLayout(False)
        Me.tpExport.ResumeLayout(False)
        Me.pnlExport.ResumeLayout(False)
        Me.grpMnualExport.ResumeLayout(False)
        Me.grpScheExport.ResumeLayout(False)
        Me.pnlExportNote.ResumeLayout(False)
        Me.grpRetention.ResumeLayout(False)
        Me.tpReports.ResumeLayout(False)
        Me.pnlReports.ResumeLayout(False)
        Me.grpReports.ResumeLayout(False)
        Me.tcExportTo.ResumeLayout(False)
        Me.PanelControl5.ResumeLayout(False)
        Me.pnlRestoreMesssage.ResumeLayout(False)
        Me.grpThemes.ResumeLayout(False)
        Me.PopupContainerControlThemes.ResumeLayout(False)
        Me.grpStartUp.ResumeLayout(False)
        Me.grpbroadcast.ResumeLayout(False)
        Me.tpRetention.ResumeLayout(False)
        Me.pnlDbNote.ResumeLayout(False)
        Me.pnlLocalDrive.ResumeLayout(False)
        Me.tpHelp.ResumeLayout(False)
        Me.grphelp.ResumeLayout(False)
        Me.tpFulltextSearch.ResumeLayout(False)
        Me.grpIndexingOption.ResumeLayout(False)
        Me.grpDocumentType.ResumeLayout(False)
        Me.grpFullTextHelp.ResumeLayout(False)
        Me.PanelControl6.ResumeLayout(False)
        Me.grpExportTo.ResumeLayout(False)
        Me.PanelControl9.ResumeLayout(False)
        Me.PanelControl12.ResumeLayout(False)
        Me.PanelControl15.ResumeLayout(False)
        Me.grpVersion.ResumeLayout(False)
        Me.pnlServerManager.ResumeLayout(False)
        Me.tpService.ResumeLayout(False)
        Me.tpRepository.ResumeLayout(False)
        Me.gbxOptimization.ResumeLayout(False)
        Me.grpOCRLiceseInfo.ResumeLayout(False)
        Me.grpOther.ResumeLayout(False)
        Me.gcFilePurge.ResumeLayout(False)
        Me.tpWatchFolder.ResumeLayout(False)
        Me.pnlright.ResumeLayout(False)
        Me.tpOCR.ResumeLayout(False)
        Me.PanelControl2.ResumeLayout(False)
        Me.pnlOCR1.ResumeLayout(False)
        Me.PanelControl3.ResumeLayout(False)
        Me.pnlP21.ResumeLayout(False)
        Me.gcSummary.ResumeLayout(False)
        Me.gcDatabase.ResumeLayout(False)
        Me.gcDocLoc.ResumeLayout(False)
        Me.tpBackupRestore.ResumeLayout(False)
        Me.GroupControl1.ResumeLayout(False)
        Me.pnlADSetting.ResumeLayout(False)
        Me.pnlAuditmain.ResumeLayout(False)
        Me.PanelControl10.ResumeLayout(False)
        Me.PanelControl1.ResumeLayout(False)
        Me.chkStartupLogin.ResumeLayout(False)
        Me.tpRestore.ResumeLayout(False)
        Me.PanelControl13.ResumeLayout(False)
        Me.PanelControl14.ResumeLayout(False)
        Me.pnlOwn.ResumeLayout(False)
        Me.pnlUser.ResumeLayout(False)
        Me.pnlRestoremain.ResumeLayout(False)
        Me.grpRestore.ResumeLayout(False)
        Me.PanelControl11.ResumeLayout(False)
        Me.grpSechBackup.ResumeLayout(False)
        Me.grpManualBackup.ResumeLayout(False)
        Me.gcExport.ResumeLayout(False)
        Me.tpUsers.ResumeLayout(False)
        Me.tpADUsers.ResumeLayout(False)
        Me.tpAllUsers.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage3.ResumeLayout(False)
        Me.tpClient.ResumeLayout(False)
        Me.gpUser.ResumeLayout(False)
        Me.tpLicence.ResumeLayout(False)
        Me.grpLicenceinfo.ResumeLayout(False)
        Me.tpOthers.ResumeLayout(False)
        Me.GrpService.ResumeLayout(False)
        Me.tpProfile.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.gcRExport.ResumeLayout(False)
        Me.tpAbout.ResumeLayout(False)
        Me.grpAbout.ResumeLayout(False)
        Me.pnlKeys.ResumeLayout(False)
        Me.PanelControl7.ResumeLayout(False)
        Me.tpEmailAlerts.ResumeLayout(False)
        Me.tpAuditTrail.ResumeLayout(False)
        Me.pnlAudit.ResumeLayout(False)
        Me.PanelControl8.ResumeLayout(False)
        Me.pnlAuditNote.ResumeLayout(False)
        Me.PanelControl4.ResumeLayout(False)
        Me.grpServerEmail.ResumeLayout(False)
        Me.grpClientEmail.ResumeLayout(False)
        Me.tpEmailSetup.ResumeLayout(False)
        Me.tpADSetting.ResumeLayout(False)
        Me.tpGroups.ResumeLayout(False)
        Me.grpEnableAD.ResumeLayout(False)
        Me.grpADSetting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>A plain placeholder image (the window's image lists have no image files): a short mark in a colour.</summary>
    Private Shared Function frmServerGlyph(ByVal mark As String, ByVal color As System.Drawing.Color) As System.Drawing.Bitmap
        Dim bmp As New System.Drawing.Bitmap(16, 16)
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp), b As New System.Drawing.SolidBrush(color)
            If mark = ">" Then
                g.FillPolygon(b, New System.Drawing.Point() {New System.Drawing.Point(4, 2), New System.Drawing.Point(13, 8), New System.Drawing.Point(4, 14)})
            ElseIf mark = "[]" Then
                g.FillRectangle(b, 3, 3, 10, 10)
            ElseIf mark <> "" Then
                g.FillEllipse(b, 1, 1, 14, 14)
                Using f As New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Bold)
                    g.DrawString(mark, f, System.Drawing.Brushes.White, 1, 3)
                End Using
            End If
        End Using
        Return bmp
    End Function

End Class
